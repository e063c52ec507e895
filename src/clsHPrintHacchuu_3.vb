''' <summary>
''' Turns order rows into a printed order sheet for each supplier, with one list row per item and a
''' quantity/unit column pair for each facility. fncOvrInitBefore gives the base class this layout's
''' row and column positions. subOvrDataSet reads the facility table and merges order rows into
''' pri_ListKeyInfo and pri_ListBaseInfo, which share the same keys. It flushes them through
''' subOutputData whenever the supplier code changes and once more at the end. subOutputData prints
''' one page per group of up to five facilities, and subOutputListData writes the list rows for that
''' group, so rows of one supplier need to arrive together.
''' </summary>
Public Class clsHPrintHacchuu_3
    Inherits clsHPrintHacchuu

#Region "列挙体"

    ' ヘッダからの相対値(タイトル行)
    Protected Enum c_header_col
        ''' <summary>
        ''' Title and period share column 7, phone and fax share column 3, and the staff and
        ''' print-date fields share column 23; phone and fax are kept apart by row in subOutputData
        ''' (header rows +4 and +5).
        ''' </summary>
        title = 7     '見出し
        kikan = 7     '期間
        gyousha = 1  '業者名
        tel = 3      '業者TEL
        fax = 3      '業者FAX
        hacchuu_gnm = 7   '発注グループ名
        eiyou_shi = 23     '栄養士
        print_date = 23    '作成日付
        ouin = 20          '供給元印
    End Enum

    ' 一覧
    Private Enum c_list
        row_start_header = 1  'ヘッダ記載開始行
        ''' <summary>
        ''' List rows start at row 9, eight rows below the header start, which leaves row 8 as the
        ''' heading row where subOutputListData writes the facility names.
        ''' </summary>
        row_start_item = 9  '一覧記載開始行
        ''' <summary>
        ''' Row 38 is the last list row, so rows 9 to 38 hold exactly row_item_max (30) lines.
        ''' </summary>
        row_max = 38   '１ページに印刷する最大行
        col_max = 22   '印刷最大列
        row_item_max = 30   '一覧行数
        ''' <summary>
        ''' At most five facilities fit on one page; subOutputData spreads more facilities over
        ''' extra pages, for example 7 facilities give pages of 5 and 2.
        ''' </summary>
        col_item_max = 5   '列数
        ''' <summary>
        ''' Each facility takes two columns, quantity then unit, which matches the stride of 2 in
        ''' subOutputListData's column formula.
        ''' </summary>
        col_span = 2       '列間幅
    End Enum

    ' 一覧項目
    Protected Enum c_list_col
        nouhin_date = 1   '納品日の開始位置
        nouhin_time = 2  ' 時間
        shokuhin_nm = 3   '食品名
        mae_thori = 5    '前処理記号
        kikaku = 6
        sanchi = 7
        naiyou = 8
        suuryou = 9
        suuryou_tani = 10
        shisetsu = 11
        ''' <summary>
        ''' Facilities fill columns 11 to 20 (five facilities of two columns each), so the use date
        ''' follows at column 21.
        ''' </summary>
        shiyou_date = 21   '使用日の開始位置
        shiyou_time = 22
        ''' <summary>
        ''' Remarks close the row at column 23, after the use date and the time class.
        ''' </summary>
        remarks = 23        '備考
    End Enum

#End Region

#Region "定数/構造体宣言"

    ''' <summary>
    ''' Grouping key for list lines. As a dictionary key the structure compares field by field, so
    ''' order rows merge only when every field that was filled in matches. Individual orders also
    ''' fill the menu date, time class, status and serial number, while combined orders leave those
    ''' fields at their defaults.
    ''' </summary>
    Protected Structure srtKeyInfo
        Public strNouhinDate As String
        Public intNouhinTime As Integer
        Public strKondateDate As String
        Public intTimeKubun As Integer
        Public intShokuhinGun As Integer
        Public intShokuhinCode As Integer
        Public strShokuhinEda As String
        Public strShokuhinName As String
        Public strMaeThori As String
        Public strMaeThoriKey As String
        Public intHacchuTani As Integer
        Public strHacchuTani As String
        Public dblHacchuTanka As Double
        Public intSantiCode As Integer
        Public strSantiName As String
        Public intStatus As Integer
        Public intRenban As Integer
        Public strHacchuGroupYear As String
        Public intHacchuGropuNo As Integer
    End Structure

    ''' <summary>
    ''' One facility's cell on a list line: the number and name come from the facility table, and
    ''' the quantity and unit come from the order rows.
    ''' </summary>
    Protected Structure srtShisetsuCol
        Public intShisetsuNo As Integer
        Public strShisetsuNm As String
        Public dblSuuryou As Double
        Public strSuuryouTani As String
    End Structure

#End Region

#Region "変数"

    ''' <summary>
    ''' Per-facility quantities for each list line of the current supplier; it is cleared when the
    ''' supplier changes, and subOutputListData enumerates it to produce the printed rows.
    ''' </summary>
    Protected pri_ListKeyInfo As New Dictionary(Of srtKeyInfo, srtShisetsuCol())
    ''' <summary>
    ''' Descriptive columns and line total for each key of pri_ListKeyInfo; entries are only read
    ''' through keys taken from pri_ListKeyInfo.
    ''' </summary>
    Protected pri_ListBaseInfo As New Dictionary(Of srtKeyInfo, srtPrintInfo)

#End Region

    'コンストラクター
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' 初期処理（前処理）
    ''' </summary>
    ''' <returns>True:初期処理正常終了、False:初期処理異常終了</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Copies this layout's fixed positions into the base class's protected fields, so the base
        ' initialisation that runs afterwards works with these rows and columns.
        Try

            '列数/行数
            pro_row_start_header = c_list.row_start_header
            pro_row_start_item = c_list.row_start_item
            pro_row_max = c_list.row_max
            pro_col_max = c_list.col_max
            pro_row_item_max = c_list.row_item_max

            'タイトル項目の位置
            pro_h_col_title = c_header_col.title
            pro_h_col_kikan = c_header_col.kikan
            pro_h_col_gyousha = c_header_col.gyousha
            pro_h_col_tel = c_header_col.tel
            pro_h_col_fax = c_header_col.fax
            pro_h_col_hacchuu_gnm = c_header_col.hacchuu_gnm
            pro_h_col_eiyou_shi = c_header_col.eiyou_shi
            pro_h_col_print_date = c_header_col.print_date
            pro_h_col_ouin = c_header_col.ouin
            ' The stamp is placed at its column with no extra x or y offset.
            pro_h_col_ouin_off_x = 0
            pro_h_col_ouin_off_y = 0

            '項目位置
            pro_d_col_nouhin_date = c_list_col.nouhin_date
            pro_d_col_nouhin_time = c_list_col.nouhin_time
            pro_d_col_shokuhin_nm = c_list_col.shokuhin_nm
            pro_d_col_mae_thori = c_list_col.mae_thori
            pro_d_col_kikaku = c_list_col.kikaku
            pro_d_col_sanchi = c_list_col.sanchi
            pro_d_col_naiyou = c_list_col.naiyou
            pro_d_col_suuryou = c_list_col.suuryou
            pro_d_col_suuryou_tani = c_list_col.suuryou_tani
            pro_d_col_shiyou_date = c_list_col.shiyou_date
            pro_d_col_shiyou_time = c_list_col.shiyou_time
            pro_d_col_remarks = c_list_col.remarks

            ' The base initialisation runs only after every field is set. Its return value is not
            ' used, so True comes back unless an exception occurs.
            MyBase.fncOvrInitBefore()
            Return True

        Catch ThrowEx As clsShard.ThrowException
            ' A ThrowException that already exists gets this class and method added to its route
            ' and is rethrown unchanged.
            ThrowEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with the original as the inner exception, so callers
            ' only ever see ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 印刷データセット
    ''' </summary>
    ''' <param name="prm_dt">印刷データ</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        '明細数で改ページ行数を出力
        '印刷物は食品群での改ページは無い・・・
        Dim intOldGyoushaCode As Integer   '前レコードの業者コード
        Dim strMaeShokuhinEdaban As String
        Dim strOldGyoushaNm As String
        Dim strOldGyoushaTel As String
        Dim strOldGyoushaFax As String
        Dim tmpBaseInfo As srtPrintInfo
        Dim lngMeisaiCnt As Long
        Dim arlRecord As ArrayList
        Dim intShisetsuCnt As Integer
        Dim intRecordCnt As Integer
        Dim intFor As Integer

        Dim dtrRecord As DataRow
        Dim inti As Integer
        Dim intRenban As Integer
        Dim intHacchuuKbn As Integer
        Dim intIkkatsuGassan As Integer
        Dim strGyoushaNm As String
        Dim strGyoushaTel As String
        Dim strGyoushaFax As String
        Dim arrShisetsu() As srtShisetsuCol
        Dim wkShisetsu() As srtShisetsuCol

        Try

            ' -1 marks that no supplier has been seen yet, so the first included row does not
            ' flush an empty sheet.
            intOldGyoushaCode = -1
            strMaeShokuhinEdaban = ""
            strOldGyoushaNm = ""
            strOldGyoushaTel = ""
            strOldGyoushaFax = ""
            tmpBaseInfo = Nothing
            lngMeisaiCnt = 0
            arlRecord = New ArrayList
            intShisetsuCnt = 0
            intRecordCnt = 0
            intFor = 0

            Dim dt As DataTable
            ' Loads the facility table; its row count fixes the number of facility columns for the
            ' whole run.
            dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_nyusyosya2, "", "", "", "1")
            Using dt

                intShisetsuCnt = dt.Rows.Count
                ' With zero facility rows this makes an empty array, and every per-facility loop
                ' below does nothing.
                ReDim arrShisetsu(intShisetsuCnt - 1)
                For inti = 0 To dt.Rows.Count - 1

                    ' 入所者区分 must parse as an integer; otherwise the parse throws and the method
                    ' ends through the catch below.
                    arrShisetsu(inti).intShisetsuNo = Integer.Parse(CStr(dt.Rows(inti).Item("入所者区分")))
                    arrShisetsu(inti).strShisetsuNm = dt.Rows(inti).Item("入所者区分名").ToString

                Next
            End Using

            ' Clone copies the structure elements, so writing quantities into a clone never
            ' changes arrShisetsu, which keeps names and numbers with zero quantities as a
            ' template.
            wkShisetsu = CType(arrShisetsu.Clone, srtShisetsuCol())

            'ひとまず果物のような食品を検討してみる
            '果物は仕様日時間帯区分は「朝 昼 夜」の3つ。
            '同じ食品名で同じＩＤ情報。
            '板の食品コード（管理表に近い項目）が違うので、呼ばれる品名は同じでも一括合算を行わないとダメ
            '１納品に対し２行出る場合と４行出す場合がある。
            'このケースは一括合算時は施設が４つ
            '個別発注時は朝ドリがあったり夜ドリがあったりで施設が３つの時もあるし２つの時もある。
            '今回この印刷作るうえで問題となるのは、先に来た品名だと欠品部分が空白になる。2つ目以降が来た時に初めて値が入り
            '印刷物としてはでる。
            '課題
            '１．第一レコードで空白だった部分を上書きしなければならない。
            '欠品であれば空行である。
            '１行目が空白だったので２行目以降に母数を追加したいのであれば、１行目に２行目以降の情報を上書くする必要がある
            '出力の関係から１行目、２行目と言っても紙上の行とデータとしての行は違う。データとしての行は一つ

            '業者に紐付くまでに、納品日・時刻があるので優先順位が違ってくる
            '納品日納品時間とグルーピングしないと施設ごとで品名を飛ばせない

            '個別・・・納品日時＞食品コード
            '合算・・・納品日時＞食品名（食品コードでいいのだが）

            '同じ品名でも納品日時が異なる場合別レコードとする。
            For inti = 0 To prm_dt.Rows.Count - 1
                dtrRecord = prm_dt.Rows(inti)
                intRenban = Integer.Parse(CStr(dtrRecord.Item("発注業者コード")))
                intHacchuuKbn = Integer.Parse(CStr(dtrRecord.Item("発注区分")))
                intIkkatsuGassan = Integer.Parse(CStr(dtrRecord.Item("一括合算")))
                strGyoushaNm = dtrRecord.Item("業者名").ToString
                strGyoushaTel = dtrRecord.Item("電話番号").ToString
                strGyoushaFax = dtrRecord.Item("FAX番号").ToString
                ' Rows with order class 2 are left out entirely: they neither switch supplier nor
                ' add to any line, though they still advance the progress bar.
                If intHacchuuKbn <> 2 Then

                    ' A change of supplier code closes the previous supplier's sheet: it is
                    ' printed with the lines collected so far, a new page is opened and the line
                    ' state is reset.
                    If (intRenban <> intOldGyoushaCode) Then
                        If (intOldGyoushaCode <> -1) Then

                            ' Passes the previous row's supplier name, phone and fax, held in the
                            ' strOld variables, because the current row already belongs to the
                            ' next supplier.
                            subOutputData(lngMeisaiCnt, strOldGyoushaNm, strOldGyoushaTel, strOldGyoushaFax, intShisetsuCnt)

                            '初期化
                            subNewPage("Sheet1")
                            intOldGyoushaCode = -1
                            strMaeShokuhinEdaban = ""
                            lngMeisaiCnt = 0
                            intRecordCnt = 0
                            ' Clearing here makes each sheet hold only its own supplier's lines.
                            pri_ListKeyInfo.Clear()
                            ' The fresh clone is the template for the new supplier, so no
                            ' quantities carry over from the last line of the old one.
                            wkShisetsu = CType(arrShisetsu.Clone, srtShisetsuCol())

                        End If
                    End If

                    ' 一括合算 0 means individual ordering, whose key also carries menu date, time
                    ' class, status and serial number. Any other value means combined ordering,
                    ' whose shorter key lets more rows fold into one line.
                    If intIkkatsuGassan = 0 Then

                        Dim tmpKeyInfo As New srtKeyInfo

                        tmpKeyInfo.strNouhinDate = dtrRecord.Item("納品日").ToString
                        tmpKeyInfo.intNouhinTime = Integer.Parse(CStr(dtrRecord.Item("納品時刻")))
                        tmpKeyInfo.strKondateDate = dtrRecord.Item("献立日").ToString
                        tmpKeyInfo.intTimeKubun = Integer.Parse(CStr(dtrRecord.Item("時間区分")))
                        tmpKeyInfo.intShokuhinGun = Integer.Parse(CStr(dtrRecord.Item("食品群")))
                        tmpKeyInfo.intShokuhinCode = Integer.Parse(CStr(dtrRecord.Item("食品コード")))
                        tmpKeyInfo.strShokuhinEda = dtrRecord.Item("食品枝番").ToString
                        tmpKeyInfo.strShokuhinName = dtrRecord.Item("食品名").ToString
                        tmpKeyInfo.strMaeThori = dtrRecord.Item("前調理記号").ToString
                        tmpKeyInfo.strMaeThoriKey = dtrRecord.Item("前調理献立日").ToString & dtrRecord.Item("前調理献立時間").ToString
                        tmpKeyInfo.intHacchuTani = Integer.Parse(CStr(dtrRecord.Item("発注量単位")))
                        tmpKeyInfo.strHacchuTani = dtrRecord.Item("発注量単位名").ToString
                        tmpKeyInfo.dblHacchuTanka = Double.Parse(CStr(dtrRecord.Item("発注量単価")))
                        tmpKeyInfo.intSantiCode = Integer.Parse(CStr(dtrRecord.Item("産地コード")))
                        tmpKeyInfo.strSantiName = dtrRecord.Item("産地略称").ToString
                        tmpKeyInfo.intStatus = Integer.Parse(CStr(dtrRecord.Item("ステータス")))
                        tmpKeyInfo.intRenban = Integer.Parse(CStr(dtrRecord.Item("連番")))
                        tmpKeyInfo.strHacchuGroupYear = dtrRecord.Item("発注グループ年").ToString
                        tmpKeyInfo.intHacchuGropuNo = Integer.Parse(CStr(dtrRecord.Item("発注グループ番号")))

                        ' A matching key means the row belongs to a line already collected, so its
                        ' facility quantities and total are added to that line and no new row is
                        ' made.
                        If pri_ListKeyInfo.ContainsKey(tmpKeyInfo) = True Then

                            ' The array comes from the dictionary by reference, so the additions
                            ' below change the stored line directly; the later write-back stores
                            ' the same array again.
                            wkShisetsu = pri_ListKeyInfo(tmpKeyInfo)
                            For intFor = 0 To intShisetsuCnt - 1

                                ' The quantity column is named 発注量 plus the facility number for
                                ' facilities 2 to 5, and plain 発注量 for any other number; for
                                ' example, facility 3 reads 発注量3 and facility 1 reads 発注量.
                                Dim strShisetsu As String = "発注量"
                                Select Case arrShisetsu(intFor).intShisetsuNo
                                    Case 2, 3, 4, 5
                                        strShisetsu = strShisetsu & arrShisetsu(intFor).intShisetsuNo
                                End Select
                                ' Facility quantities add up every merged row (one row per facility
                                ' of the group), as the line total below does.
                                wkShisetsu(intFor).dblSuuryou = wkShisetsu(intFor).dblSuuryou + Double.Parse(CStr(dtrRecord.Item(strShisetsu)))
                                wkShisetsu(intFor).strSuuryouTani = dtrRecord.Item("発注量単位名").ToString

                            Next intFor

                            ' intRecordCnt counts every order row taken in, merged or new, while
                            ' lngMeisaiCnt counts only distinct lines.
                            intRecordCnt = intRecordCnt + 1

                            pri_ListKeyInfo(tmpKeyInfo) = wkShisetsu
                            ' The print info is read, its total raised and stored again so the
                            ' dictionary holds the new sum; for example, totals of 10 and 5 from
                            ' two merged rows print as 15.
                            tmpBaseInfo = pri_ListBaseInfo(tmpKeyInfo)
                            tmpBaseInfo.dblSuuryou = tmpBaseInfo.dblSuuryou + Double.Parse(CStr(dtrRecord.Item("発注量合計")))
                            pri_ListBaseInfo(tmpKeyInfo) = tmpBaseInfo

                        Else

                            ' A new line starts from its own fresh clone, so its quantities are
                            ' never shared with another line's array.
                            wkShisetsu = CType(arrShisetsu.Clone, srtShisetsuCol())
                            For intFor = 0 To intShisetsuCnt - 1

                                Dim strShisetsu As String = "発注量"
                                Select Case arrShisetsu(intFor).intShisetsuNo
                                    Case 2, 3, 4, 5
                                        strShisetsu = strShisetsu & arrShisetsu(intFor).intShisetsuNo
                                End Select
                                wkShisetsu(intFor).dblSuuryou = Double.Parse(CStr(dtrRecord.Item(strShisetsu)))
                                wkShisetsu(intFor).strSuuryouTani = dtrRecord.Item("発注量単位名").ToString

                            Next intFor

                            intRecordCnt = intRecordCnt + 1

                            ' Starts from an empty value so no field from an earlier line carries
                            ' over.
                            tmpBaseInfo = Nothing

                            tmpBaseInfo.strNouhinDate = tmpKeyInfo.strNouhinDate
                            tmpBaseInfo.strJikoku = CStr(tmpKeyInfo.intNouhinTime)
                            tmpBaseInfo.intShokuhinGun = tmpKeyInfo.intShokuhinGun
                            tmpBaseInfo.intShokuhinCode = tmpKeyInfo.intShokuhinCode
                            tmpBaseInfo.strShokuhinEda = tmpKeyInfo.strShokuhinEda
                            tmpBaseInfo.strShokuhinNM = tmpKeyInfo.strShokuhinName
                            tmpBaseInfo.strMaeThori = tmpKeyInfo.strMaeThori
                            tmpBaseInfo.strKikaku = dtrRecord.Item("規格").ToString
                            tmpBaseInfo.strSanchi = tmpKeyInfo.strSantiName
                            tmpBaseInfo.dblNaiyouRyou = Double.Parse(CStr(dtrRecord.Item("内容量")))
                            tmpBaseInfo.dblSuuryou = Double.Parse(CStr(dtrRecord.Item("発注量合計")))
                            tmpBaseInfo.strSuuryouTani = dtrRecord.Item("発注量単位名").ToString
                            tmpBaseInfo.strKondateDate = dtrRecord.Item("献立日").ToString
                            tmpBaseInfo.intTimeKubun = Integer.Parse(CStr(dtrRecord.Item("時間区分")))

                            tmpBaseInfo.strRemarks = dtrRecord.Item("備考").ToString

                            ' Both dictionaries get the same key, which subOutputListData relies
                            ' on when it looks up the print info for each line.
                            pri_ListBaseInfo(tmpKeyInfo) = tmpBaseInfo

                            pri_ListKeyInfo(tmpKeyInfo) = wkShisetsu

                            ' Only new lines raise the line count that subOutputData passes on for
                            ' page formatting and page lines.
                            lngMeisaiCnt = lngMeisaiCnt + 1

                        End If

                    Else

                        ' Combined key: menu date, time class, status and serial number stay at
                        ' their defaults, so rows for the same item and delivery that differ only
                        ' in those fields share one line.
                        Dim tmpKeyInfo As New srtKeyInfo

                        tmpKeyInfo.strNouhinDate = dtrRecord.Item("納品日").ToString
                        tmpKeyInfo.intNouhinTime = Integer.Parse(CStr(dtrRecord.Item("納品時刻")))
                        tmpKeyInfo.intShokuhinGun = Integer.Parse(CStr(dtrRecord.Item("食品群")))
                        tmpKeyInfo.intShokuhinCode = Integer.Parse(CStr(dtrRecord.Item("食品コード")))
                        tmpKeyInfo.strShokuhinEda = dtrRecord.Item("食品枝番").ToString
                        tmpKeyInfo.strShokuhinName = dtrRecord.Item("食品名").ToString
                        tmpKeyInfo.strMaeThori = dtrRecord.Item("前調理記号").ToString
                        tmpKeyInfo.strMaeThoriKey = dtrRecord.Item("前調理献立日").ToString & dtrRecord.Item("前調理献立時間").ToString
                        tmpKeyInfo.intHacchuTani = Integer.Parse(CStr(dtrRecord.Item("発注量単位")))
                        tmpKeyInfo.strHacchuTani = dtrRecord.Item("発注量単位名").ToString
                        tmpKeyInfo.dblHacchuTanka = Double.Parse(CStr(dtrRecord.Item("発注量単価")))
                        tmpKeyInfo.intSantiCode = Integer.Parse(CStr(dtrRecord.Item("産地コード")))
                        tmpKeyInfo.strSantiName = dtrRecord.Item("産地略称").ToString
                        tmpKeyInfo.strHacchuGroupYear = dtrRecord.Item("発注グループ年").ToString
                        tmpKeyInfo.intHacchuGropuNo = Integer.Parse(CStr(dtrRecord.Item("発注グループ番号")))

                        ' This is the same merge as in the individual branch, with the shorter
                        ' key. The printed use date and time class stay those of the first row
                        ' that created the line.
                        If pri_ListKeyInfo.ContainsKey(tmpKeyInfo) = True Then

                            wkShisetsu = pri_ListKeyInfo(tmpKeyInfo)
                            For intFor = 0 To intShisetsuCnt - 1

                                Dim strShisetsu As String = "発注量"
                                Select Case arrShisetsu(intFor).intShisetsuNo
                                    Case 2, 3, 4, 5
                                        strShisetsu = strShisetsu & arrShisetsu(intFor).intShisetsuNo
                                End Select
                                wkShisetsu(intFor).dblSuuryou = wkShisetsu(intFor).dblSuuryou + Double.Parse(CStr(dtrRecord.Item(strShisetsu)))
                                wkShisetsu(intFor).strSuuryouTani = dtrRecord.Item("発注量単位名").ToString

                            Next intFor

                            intRecordCnt = intRecordCnt + 1

                            pri_ListKeyInfo(tmpKeyInfo) = wkShisetsu
                            tmpBaseInfo = pri_ListBaseInfo(tmpKeyInfo)
                            tmpBaseInfo.dblSuuryou = tmpBaseInfo.dblSuuryou + Double.Parse(CStr(dtrRecord.Item("発注量合計")))
                            pri_ListBaseInfo(tmpKeyInfo) = tmpBaseInfo

                        Else

                            wkShisetsu = CType(arrShisetsu.Clone, srtShisetsuCol())
                            For intFor = 0 To intShisetsuCnt - 1

                                Dim strShisetsu As String = "発注量"
                                Select Case arrShisetsu(intFor).intShisetsuNo
                                    Case 2, 3, 4, 5
                                        strShisetsu = strShisetsu & arrShisetsu(intFor).intShisetsuNo
                                End Select
                                wkShisetsu(intFor).dblSuuryou = Double.Parse(CStr(dtrRecord.Item(strShisetsu)))
                                wkShisetsu(intFor).strSuuryouTani = dtrRecord.Item("発注量単位名").ToString

                            Next intFor

                            intRecordCnt = intRecordCnt + 1

                            tmpBaseInfo = Nothing

                            tmpBaseInfo.strNouhinDate = tmpKeyInfo.strNouhinDate
                            tmpBaseInfo.strJikoku = CStr(tmpKeyInfo.intNouhinTime)
                            tmpBaseInfo.intShokuhinGun = tmpKeyInfo.intShokuhinGun
                            tmpBaseInfo.intShokuhinCode = tmpKeyInfo.intShokuhinCode
                            tmpBaseInfo.strShokuhinEda = tmpKeyInfo.strShokuhinEda
                            tmpBaseInfo.strShokuhinNM = tmpKeyInfo.strShokuhinName
                            tmpBaseInfo.strMaeThori = tmpKeyInfo.strMaeThori
                            tmpBaseInfo.strKikaku = dtrRecord.Item("規格").ToString
                            tmpBaseInfo.strSanchi = tmpKeyInfo.strSantiName
                            tmpBaseInfo.dblNaiyouRyou = Double.Parse(CStr(dtrRecord.Item("内容量")))
                            tmpBaseInfo.dblSuuryou = Double.Parse(CStr(dtrRecord.Item("発注量合計")))
                            tmpBaseInfo.strSuuryouTani = dtrRecord.Item("発注量単位名").ToString
                            tmpBaseInfo.strKondateDate = dtrRecord.Item("献立日").ToString
                            tmpBaseInfo.intTimeKubun = Integer.Parse(CStr(dtrRecord.Item("時間区分")))

                            tmpBaseInfo.strRemarks = dtrRecord.Item("備考").ToString

                            pri_ListBaseInfo(tmpKeyInfo) = tmpBaseInfo

                            pri_ListKeyInfo(tmpKeyInfo) = wkShisetsu

                            lngMeisaiCnt = lngMeisaiCnt + 1

                        End If

                    End If

                    ' The supplier is remembered only after the row is processed, so the next
                    ' change of code prints this supplier with its own name, phone and fax.
                    intOldGyoushaCode = intRenban
                    strOldGyoushaNm = strGyoushaNm
                    strOldGyoushaTel = strGyoushaTel
                    strOldGyoushaFax = strGyoushaFax

                End If
                ' A False from the progress bar stops processing and returns without printing the
                ' supplier still being collected.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next inti

            ' Prints the last supplier, since no later change of code will flush it. It is also
            ' called when no row was taken in, then with empty supplier fields and a line count of
            ' 0.
            subOutputData(lngMeisaiCnt, strOldGyoushaNm, strOldGyoushaTel, strOldGyoushaFax, intShisetsuCnt)

        Catch ThrowEx As clsShard.ThrowException
            ThrowEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 出力
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">明細数</param>
    ''' <param name="prm_strGyoushaNm">業者名</param>
    ''' <param name="prm_strGyoushaTel">業者電話番号</param>
    ''' <param name="prm_strGyoushaFax">業者FAX番号</param>
    ''' <param name="prm_intShisetsuCnt">施設の数</param>
    ''' <remarks></remarks>
    Private Sub subOutputData(ByVal prm_lngMeisaiCnt As Long, _
                              ByVal prm_strGyoushaNm As String, _
                              ByVal prm_strGyoushaTel As String, _
                              ByVal prm_strGyoushaFax As String, _
                              ByVal prm_intShisetsuCnt As Integer)

        Dim intAmari As Integer
        Dim intPageDivided As Integer
        Dim intPageCnt As Integer
        Dim intPageCntReal As Integer
        Dim intKaishi As Integer

        Try

            ' Pages equal the facility count divided by five, rounded up. For example, 12
            ' facilities give 2 remainder 2 and so 3 pages, 10 give exactly 2, and 0 give no page
            ' at all for this supplier.
            intPageDivided = prm_intShisetsuCnt \ c_list.col_item_max
            intAmari = prm_intShisetsuCnt Mod c_list.col_item_max

            intPageCntReal = CInt(IIf(intAmari > 0, intPageDivided + 1, intPageDivided))

            For intPageCnt = 0 To intPageCntReal - 1

                ' The first page uses the page already open, because subOvrDataSet opens one
                ' before each later supplier; only the extra facility pages need a new page here.
                If intPageCnt > 0 Then
                    subNewPage("Sheet1")
                End If

                ' Every facility page repeats the supplier header and the full list of lines; only
                ' the facilities shown in the quantity columns change.
                subPageFormat(prm_lngMeisaiCnt)
                ' Supplier name, phone and fax go to header rows 4, 5 and 6, which are the header
                ' start of 1 plus 3, 4 and 5.
                subDataItemSet(pro_h_col_gyousha, pro_row_start_header + 3, prm_strGyoushaNm)
                subDataItemSet(pro_h_col_tel, pro_row_start_header + 4, prm_strGyoushaTel)
                subDataItemSet(pro_h_col_fax, pro_row_start_header + 5, prm_strGyoushaFax)

                ' Gives the index of the first facility on this page: 0, 5 and 10 for pages 0, 1
                ' and 2.
                intKaishi = c_list.col_item_max * intPageCnt
                subOutputListData(prm_lngMeisaiCnt, intKaishi, prm_intShisetsuCnt)
                ' Passes row 8 (the heading row above the list), the last print column, 30 lines
                ' per page and the line count.
                subNewPageLine(pro_row_start_item - 1, pro_col_max, pro_row_item_max, prm_lngMeisaiCnt, 0)

            Next intPageCnt

        Catch ThrowEx As clsShard.ThrowException
            ThrowEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 出力
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">明細数</param>
    ''' <param name="prm_intStart">配列開始</param>
    ''' <param name="prm_intShisetsuCnt">施設の数</param>
    ''' <remarks></remarks>
    Private Sub subOutputListData(ByVal prm_lngMeisaiCnt As Long, _
                              ByVal prm_intStart As Integer, _
                              ByVal prm_intShisetsuCnt As Integer)

        Dim intRow As Integer
        Dim i As Integer
        Dim intGyou As Integer
        Dim intShisetsu As Integer
        Dim strOldNouhinDate As String
        Dim strNouhinDate As String
        Dim dblTemp As Double
        Dim intJikoku As Integer


        Try

            ' Rows start at 9 and advance by one per line without resetting, so lines past the
            ' thirtieth continue at rows 39, 40 and onward.
            intRow = pro_row_start_item
            intGyou = 0
            intShisetsu = 0
            strOldNouhinDate = ""
            dblTemp = 0
            strNouhinDate = ""
            intJikoku = 0


            ' Each dictionary entry becomes one printed row, and its print info is fetched with
            ' the same key from pri_ListBaseInfo.
            For Each pair As KeyValuePair(Of srtKeyInfo, srtShisetsuCol()) In pri_ListKeyInfo

                Dim tmpKey As srtKeyInfo = pair.Key
                Dim tmpValue() As srtShisetsuCol = pair.Value
                Dim tmpBaseInfo As srtPrintInfo = pri_ListBaseInfo(tmpKey)

                ' The delivery date is printed only when it differs from the previous line's date,
                ' so consecutive lines with one date show it once.
                If strNouhinDate <> tmpKey.strNouhinDate Then
                    strOldNouhinDate = fncConvDateFormat(clsHPrintHacchuu.pro_DateFormat.NouhinDate, tmpKey.strNouhinDate)
                    subDataItemSet(pro_d_col_nouhin_date, intRow, strOldNouhinDate)
                End If

                ' A delivery time of 0 is never printed. Any other time appears when the date
                ' changes or when it differs from the previous line's time.
                If tmpKey.intNouhinTime <> 0 Then
                    If strNouhinDate <> tmpKey.strNouhinDate Then
                        subDataItemSet(pro_d_col_nouhin_time, intRow, tmpKey.intNouhinTime)
                    Else
                        If intJikoku <> tmpKey.intNouhinTime Then
                            subDataItemSet(pro_d_col_nouhin_time, intRow, tmpKey.intNouhinTime)
                        End If
                    End If

                End If

                ' Every thirtieth row from the start (offsets 0, 30 and 60, which are rows 9, 39
                ' and 69) repeats the date and time, so each block of 30 lines begins with them
                ' even when they are unchanged.
                If (intRow - pro_row_start_item) Mod 30 = 0 Then
                    strOldNouhinDate = fncConvDateFormat(clsHPrintHacchuu.pro_DateFormat.NouhinDate, tmpKey.strNouhinDate)
                    subDataItemSet(pro_d_col_nouhin_date, intRow, strOldNouhinDate)
                    If tmpKey.intNouhinTime <> 0 Then
                        subDataItemSet(pro_d_col_nouhin_time, intRow, tmpKey.intNouhinTime)
                    End If
                End If

                subDataItemSet(pro_d_col_shokuhin_nm, intRow, tmpBaseInfo.strShokuhinNM)
                subDataItemSet(pro_d_col_mae_thori, intRow, tmpBaseInfo.strMaeThori)
                subDataItemSet(pro_d_col_kikaku, intRow, tmpBaseInfo.strKikaku)
                subDataItemSet(pro_d_col_sanchi, intRow, tmpBaseInfo.strSanchi)

                'バラ売単位は
                If tmpKey.intHacchuTani > 1 Then
                    ' Content quantity is printed only for order units above 1; units of 0 or 1
                    ' leave the cell blank.
                    subDataItemSet(pro_d_col_naiyou, intRow, tmpBaseInfo.dblNaiyouRyou)
                End If

                subDataItemSet(pro_d_col_suuryou, intRow, tmpBaseInfo.dblSuuryou)
                subDataItemSet(pro_d_col_suuryou_tani, intRow, tmpBaseInfo.strSuuryouTani)

                ' Per-line counters reset here; intShisetsu is the position on the page (0 to 4),
                ' separate from the facility index i.
                intShisetsu = 0
                dblTemp = 0
                For i = prm_intStart To prm_intShisetsuCnt - 1

                    If intGyou = 0 Then
                        ' While intGyou is 0, which nothing here changes, each line writes the
                        ' facility name into heading row 8 at that facility's column, so the
                        ' heading shows this page's facilities.
                        subDataItemSet(11 + intShisetsu * 2, pro_row_start_item - 1, tmpValue(i).strShisetsuNm)
                    End If

                    If tmpValue(i).dblSuuryou <> 0 Then
                        ' Quantity and unit go to column 11 + 2 × position and the column after
                        ' it; for example, position 2 lands in columns 15 and 16. A zero quantity
                        ' leaves both cells blank.
                        subDataItemSet(11 + intShisetsu * 2, intRow, tmpValue(i).dblSuuryou)
                        subDataItemSet(11 + intShisetsu * 2 + 1, intRow, tmpValue(i).strSuuryouTani)
                        dblTemp = dblTemp + tmpValue(i).dblSuuryou
                    End If

                    intShisetsu = intShisetsu + 1

                    ' Stops after the fifth facility on the page; later facilities are printed on
                    ' the next page, which starts at a higher index.
                    If intShisetsu > c_list.col_item_max - 1 Then
                        Exit For
                    End If

                Next i

                ' The use date and time class come from the first row that created the line,
                ' because merged rows never update them.
                subDataItemSet(pro_d_col_shiyou_date, intRow, fncConvDateFormat(clsHPrintHacchuu.pro_DateFormat.ShiyouDate, tmpBaseInfo.strKondateDate))
                subDataItemSet(pro_d_col_shiyou_time, intRow, fncGetTimeKbnNm(tmpBaseInfo.intTimeKubun.ToString))

                subDataItemSet(pro_d_col_remarks, intRow, tmpBaseInfo.strRemarks)

                ' Kept for the next line's date and time comparisons, so repeated values are not
                ' printed again.
                strNouhinDate = tmpKey.strNouhinDate
                intJikoku = tmpKey.intNouhinTime

                intRow = intRow + 1

            Next

        Catch ThrowEx As clsShard.ThrowException
            ThrowEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

End Class
