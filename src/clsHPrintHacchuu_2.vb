' Builds an order sheet for each vendor, with one line per merged food order and that line's
' quantities spread across facility columns, five facilities to a page. subOvrDataSet reads the
' order rows and groups them into two dictionaries keyed by srtKeyInfo: one holds each line's
' print data and the other holds its per-facility quantities. When the vendor code changes, it
' calls subOutputData for the finished vendor and starts a new page. subOutputData writes the
' vendor header and calls subOutputListData once for each block of five facilities, so every page
' repeats all lines with a different facility block. fncOvrInitBefore copies the layout constants
' into the base class fields before the base setup runs.
Option Strict On

Public Class clsHPrintHacchuu_2
    Inherits clsHPrintHacchuu

    ''' <summary>
    ''' 発注情報
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtKeyInfo
        ''' <summary>
        ''' Used as a dictionary key, so two rows share a line only when every field here is equal
        ''' under the structure's default field-by-field equality. The bulk-sum branch leaves menu
        ''' date, time division, their sort copies, status and serial at their defaults, so rows
        ''' that differ only there merge.
        ''' </summary>
        Dim strNouhinDate As String
        Dim intNouhinTime As Integer
        Dim strKondateDate As String
        Dim intTimeKubun As Integer
        Dim strKondateDateOrg As String
        Dim intTimeKubunOrg As Integer
        Dim intShokuhinGun As Integer
        Dim intShokuhinCode As Integer
        Dim strShokuhinEda As String
        Dim strShokuhinName As String
        Dim strMaeThori As String
        Dim intHacchuTani As Integer
        Dim strHacchuTani As String
        Dim dblHacchuTanka As Double
        Dim intSantiCode As Integer
        Dim strSantiName As String
        Dim intStatus As Integer
        Dim intRenban As Integer
        Dim strHacchuGroupYear As String
        Dim intHacchuGropuNo As Integer
    End Structure

    ''' <summary>
    ''' 施設列配列
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtShisetsuCol
        ''' <summary>
        ''' One facility's cell pair on a line. Number and short name come from the order group's
        ''' facility list; quantity and unit name come from the order row for that facility.
        ''' </summary>
        Dim intShisetsuNo As Integer
        Dim strShisetsuNm As String
        Dim dblSuuryou As Double
        Dim strSuuryouTani As String

    End Structure

    ''' <summary>
    ''' Maps each line key to its own array of facility cells, in the facility list's order. It is
    ''' cleared on a vendor change, and its enumeration drives the printed lines.
    ''' </summary>
    Protected pri_ListKeyInfo As New Dictionary(Of srtKeyInfo, srtShisetsuCol())  'キー　→　施設数量．数量単位名

    ''' <summary>
    ''' Holds print data for the same keys. It is not cleared on a vendor change, but new-key
    ''' detection uses pri_ListKeyInfo, so the new-key branch overwrites any leftover entry for a
    ''' repeated key.
    ''' </summary>
    Protected pri_ListBaseInfo As New Dictionary(Of srtKeyInfo, srtPrintInfo)  'キー　→　基本情報

    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

    End Sub


#Region "Enum"
    ''' <summary>
    ''' ヘッダー列配置
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_header_col As Integer
        ''' <summary>
        ''' Header columns. tel and fax share column 3 but are written on different rows in
        ''' subOutputData: start row 1 plus 4 and plus 5.
        ''' </summary>
        title = 7
        kikan = 7
        gyousha = 1
        tel = 3
        fax = 3

        hacchuu_gnm = 7
        eiyou_shi = 23
        print_date = 23
        ouin = 20
    End Enum

    ''' <summary>
    ''' リスト用定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list As Integer
        ''' <summary>
        ''' Header starts at row 1 and items at row 9; facility names go on row 8, just above the
        ''' first item row.
        ''' </summary>
        row_start_header = 1
        row_start_item = 9
        row_max = 38
        col_max = 22

        ''' <summary>
        ''' Within subOutputListData, a line whose offset from row 9 is a multiple of 30 gets the
        ''' delivery date and time written again.
        ''' </summary>
        row_item_max = 30   '１ページの行数
        ''' <summary>
        ''' Facilities per page: 12 facilities give 12 \ 5 = 2 full pages plus remainder 2, so 3
        ''' pages.
        ''' </summary>
        col_item_max = 5    '１行の施設数列数
        ''' <summary>
        ''' Each facility takes two columns, quantity then unit, matching the step of 2 used when
        ''' placing facility cells.
        ''' </summary>
        col_span = 2        '１施設の列数
    End Enum

    ''' <summary>
    ''' 明細部列名
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_list_col As Integer
        nouhin_date = 1 '納品日
        nouhin_time = 2 '時刻
        shokuhin_nm = 3 '食品名
        mae_thori = 5   '前調理記号
        kikaku = 6  '規格
        sanchi = 7  '産地
        naiyou = 8  '内容量
        suuryou = 9 '数量
        suuryou_tani = 10   '数量単位
        ''' <summary>
        ''' The facility block starts at column 11, and five facilities at two columns each fill
        ''' columns 11 to 20, so the usage date follows at 21.
        ''' </summary>
        shisetsu = 11   '施設
        shiyou_date = 21    '使用日
        shiyou_time = 22    '使用時刻
        remarks = 23    '備考
    End Enum
#End Region



    ''' <summary>
    ''' クラス開始処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' Each layout constant is copied into the matching protected field of the base class.
            pro_row_start_header = CInt(c_list.row_start_header)
            pro_row_start_item = CInt(c_list.row_start_item)
            pro_row_max = CInt(c_list.row_max)
            pro_col_max = CInt(c_list.col_max)
            pro_row_item_max = CInt(c_list.row_item_max)

            pro_h_col_title = CInt(c_header_col.title)
            pro_h_col_kikan = CInt(c_header_col.kikan)
            pro_h_col_gyousha = CInt(c_header_col.gyousha)
            pro_h_col_tel = CInt(c_header_col.tel)
            pro_h_col_fax = CInt(c_header_col.fax)
            pro_h_col_hacchuu_gnm = CInt(c_header_col.hacchuu_gnm)
            pro_h_col_eiyou_shi = CInt(c_header_col.eiyou_shi)
            pro_h_col_print_date = CInt(c_header_col.print_date)
            pro_h_col_ouin = CInt(c_header_col.ouin)

            ' No offset is applied to the ouin column position.
            pro_h_col_ouin_off_x = 0
            pro_h_col_ouin_off_y = 0

            '詳細部項目列設定
            pro_d_col_nouhin_date = CInt(c_list_col.nouhin_date)
            pro_d_col_nouhin_time = CInt(c_list_col.nouhin_time)
            pro_d_col_shokuhin_nm = CInt(c_list_col.shokuhin_nm)
            pro_d_col_mae_thori = CInt(c_list_col.mae_thori)
            pro_d_col_kikaku = CInt(c_list_col.kikaku)
            pro_d_col_sanchi = CInt(c_list_col.sanchi)
            pro_d_col_naiyou = CInt(c_list_col.naiyou)
            pro_d_col_suuryou = CInt(c_list_col.suuryou)
            pro_d_col_suuryou_tani = CInt(c_list_col.suuryou_tani)
            pro_d_col_shiyou_date = CInt(c_list_col.shiyou_date)
            pro_d_col_shiyou_time = CInt(c_list_col.shiyou_time)
            pro_d_col_remarks = CInt(c_list_col.remarks)

            ' The base setup runs only after the fields above are filled, so it sees this layout
            ' rather than its defaults.
            MyBase.fncOvrInitBefore()

            ' Failures surface as exceptions, not as a False return.
            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException already carries a call route; this method's class and name are
            ' appended and it is rethrown unchanged.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped into a ThrowException whose route starts at this
            ' method, with the original passed along.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Function

    ''' <summary>
    ''' 発注情報設定
    ''' </summary>
    ''' <param name="prm_dt">発注情報データテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try
            ' -1 means no vendor has been seen yet, so the first row does not trigger output of an
            ' empty vendor.
            Dim intOldGyoushaCD As Integer = -1     '前回処理業者コード
            Dim strOldNohinDate As String = ""      '前回処理納品日
            Dim strOldGyoushaNM As String = ""      '前回処理業者名
            Dim strOldGyoushaTel As String = ""     '前回処理業者電話
            Dim strOldGyoushaFax As String = ""     '前回処理業者FAX

            Dim objKeyInfo As srtKeyInfo
            Dim objPrintInfo As New srtPrintInfo

            ' Number of distinct keys (printed lines) for the current vendor, handed on for page
            ' formatting and line drawing.
            Dim lngMeisaiCnt As Long = 0

            Dim listError As New ArrayList

            '施設数取得
            Dim intShisetsuCnt As Integer = 0
            Dim intSums As Integer = 0
            Dim intMeisaiCnt As Integer = 0
            Dim objShisetsuColsOrg As srtShisetsuCol()
            ' Facility list for the order group in pri_srtCdtn; its row order fixes the
            ' left-to-right order of facilities on every page.
            Dim dt As DataTable = pro_clsCom.fncGetHattyuGrpSisetuInfo(pri_srtCdtn.intHacchuuNo)
            Try
                intShisetsuCnt = dt.Rows.Count

                ' ReDim takes the upper bound, so the array has one slot more than there are
                ' facilities; the loops below stop at intShisetsuCnt - 1 and never visit that
                ' slot.
                ReDim objShisetsuColsOrg(intShisetsuCnt)
                For intMeisaiCnt = 0 To intShisetsuCnt - 1
                    objShisetsuColsOrg(intMeisaiCnt).intShisetsuNo = Integer.Parse(CStr(dt.Rows(intMeisaiCnt)("施設番号")))
                    objShisetsuColsOrg(intMeisaiCnt).strShisetsuNm = dt.Rows(intMeisaiCnt)("施設略称").ToString()
                Next

            Finally
                ' The table is only needed to build the template array and is disposed even when
                ' parsing a facility number throws.
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            End Try

            ' Cloning an array of structures copies the element values, so each key gets its own
            ' quantity fields while the template stays empty.
            Dim objShisetsuCols As srtShisetsuCol() = CType(objShisetsuColsOrg.Clone(), srtShisetsuCol())

            ' Rows must arrive grouped by vendor code; a vendor whose rows are interrupted by
            ' another vendor's rows is printed as two separate blocks.
            For i As Integer = 0 To prm_dt.Rows.Count - 1

                Dim dr As DataRow = prm_dt.Rows(i)

                ' Integer.Parse throws on empty or non-numeric values in these columns, and the
                ' outer Catch wraps that error.
                Dim intGyoushaCD As Integer = Integer.Parse(CStr(dr("発注業者コード")))
                ' Category 2 sends the row past all grouping below; such rows add no line and
                ' cause no vendor change, but they still advance the progress bar.
                Dim intHacchuKBN As Integer = Integer.Parse(CStr(dr("発注区分")))
                Dim intIkkatuFlg As Integer = Integer.Parse(CStr(dr("一括合算")))

                Dim strGyoushaNM As String = dr("業者名").ToString
                Dim strGyoushaTel As String = dr("電話番号").ToString
                Dim strGyoushaFax As String = dr("FAX番号").ToString

                '2008/02/02 追加　始まり----------------------------------------
                '最終行以外は業者が替わったら先に現在の基本情報を出力する
                If intHacchuKBN <> 2 Then

                    '業者が代わったとき
                    If intGyoushaCD <> intOldGyoushaCD Then
                        ' On a vendor change after an earlier vendor, the finished vendor is
                        ' printed, a new Sheet1 page is started, and the line count and facility
                        ' dictionary are reset.
                        If intOldGyoushaCD <> -1 Then
                            subOutputData(lngMeisaiCnt, strOldGyoushaNM, strOldGyoushaTel, strOldGyoushaFax, intShisetsuCnt)
                            subNewPage("Sheet1")
                            intOldGyoushaCD = -1
                            strOldNohinDate = ""
                            lngMeisaiCnt = 0
                            intSums = 0
                            pri_ListKeyInfo.Clear()
                            objShisetsuCols = CType(objShisetsuColsOrg.Clone(), srtShisetsuCol())
                        End If
                    End If
                    '2008/02/02 追加　終わり----------------------------------------

                    If intIkkatuFlg = 0 Then

                        '基本部分
                        objKeyInfo = New srtKeyInfo
                        ' Individual branch (bulk flag 0): the key also carries menu date, time
                        ' division, their sort copies, status and serial, so rows differing in any
                        ' of these stay on separate lines.
                        objKeyInfo.strNouhinDate = dr("納品日").ToString
                        objKeyInfo.intNouhinTime = Integer.Parse(CStr(dr("納品時刻")))
                        objKeyInfo.strKondateDateOrg = dr("ソート用献立日").ToString
                        objKeyInfo.intTimeKubunOrg = Integer.Parse(CStr(dr("ソート用時間区分")))
                        objKeyInfo.strKondateDate = dr("献立日").ToString
                        objKeyInfo.intTimeKubun = Integer.Parse(CStr(dr("時間区分")))
                        objKeyInfo.intShokuhinGun = Integer.Parse(CStr(dr("食品群")))
                        objKeyInfo.intShokuhinCode = Integer.Parse(CStr(dr("食品コード")))
                        objKeyInfo.strShokuhinEda = dr("食品枝番").ToString
                        objKeyInfo.strShokuhinName = dr("食品名").ToString
                        objKeyInfo.intHacchuTani = Integer.Parse(CStr(dr("発注量単位")))
                        objKeyInfo.strHacchuTani = dr("発注量単位名").ToString
                        objKeyInfo.dblHacchuTanka = Double.Parse(CStr(dr("発注量単価")))
                        objKeyInfo.intSantiCode = Integer.Parse(CStr(dr("産地コード")))
                        objKeyInfo.strSantiName = dr("産地略称").ToString
                        objKeyInfo.intStatus = Integer.Parse(CStr(dr("ステータス")))
                        objKeyInfo.intRenban = Integer.Parse(CStr(dr("連番")))
                        objKeyInfo.strHacchuGroupYear = dr("発注グループ年").ToString
                        objKeyInfo.intHacchuGropuNo = Integer.Parse(CStr(dr("発注グループ番号")))

                        ' Existing key: the stored facility array is changed in place, since
                        ' arrays are references, and this row's quantity is added to the line's
                        ' print data.
                        If pri_ListKeyInfo.ContainsKey(objKeyInfo) = True Then

                            '既存のキーだったら
                            objShisetsuCols = pri_ListKeyInfo(objKeyInfo)
                            '施設配列から同じ施設が無いか検索
                            For j As Integer = 0 To intShisetsuCnt - 1
                                ' The row's total is assigned, not added, so a later row for the
                                ' same key and facility replaces the cell value while the line
                                ' quantity below is summed. A facility number missing from the
                                ' list updates no cell.
                                If objShisetsuCols(j).intShisetsuNo = Integer.Parse(CStr(dr("施設番号"))) Then
                                    objShisetsuCols(j).dblSuuryou = Double.Parse(CStr(dr("発注量合計")))
                                    objShisetsuCols(j).strSuuryouTani = dr("発注量単位名").ToString
                                    Exit For
                                End If
                            Next
                            intSums += 1
                            '間合計を既存キーの構造体に追加
                            pri_ListKeyInfo(objKeyInfo) = objShisetsuCols

                            '基本情報を既存のキーの構造体に追加
                            objPrintInfo = pri_ListBaseInfo(objKeyInfo)
                            ' The line quantity sums all merged rows: 3.0 and 2.5 from two
                            ' facilities give 5.5.
                            objPrintInfo.dblSuuryou += Double.Parse(CStr(dr("発注量合計")))

                            ' A "*" mark taken from the first row is cleared as soon as any merged
                            ' row has no mark, and it stays cleared; other marks are kept as first
                            ' seen.
                            If objPrintInfo.strMaeThori = "*" AndAlso _
                                dr("前調理記号").ToString.Length = 0 Then
                                objPrintInfo.strMaeThori = ""
                            End If
                            ' Structures are copied when read from the dictionary, so the changed
                            ' copy must be written back or the update is lost.
                            pri_ListBaseInfo(objKeyInfo) = objPrintInfo

                        Else
                            '新規キーだったら
                            objShisetsuCols = CType(objShisetsuColsOrg.Clone(), srtShisetsuCol())
                            ' New key: cells start from a fresh copy of the template, and only
                            ' this row's facility receives a quantity.
                            For j As Integer = 0 To intShisetsuCnt - 1
                                If objShisetsuCols(j).intShisetsuNo = Integer.Parse(CStr(dr("施設番号"))) Then
                                    objShisetsuCols(j).dblSuuryou = Double.Parse(CStr(dr("発注量合計")))
                                    objShisetsuCols(j).strSuuryouTani = dr("発注量単位名").ToString
                                    Exit For
                                End If
                            Next
                            intSums += 1

                            '基本情報
                            objPrintInfo = New srtPrintInfo
                            ' Print data comes from the first row of a key; later rows change only
                            ' the quantity and the strMaeThori mark.
                            objPrintInfo.strNouhinDate = objKeyInfo.strNouhinDate
                            objPrintInfo.strJikoku = CStr(objKeyInfo.intNouhinTime)
                            objPrintInfo.intShokuhinGun = objKeyInfo.intShokuhinGun
                            objPrintInfo.intShokuhinCode = objKeyInfo.intShokuhinCode
                            objPrintInfo.strShokuhinEda = objKeyInfo.strShokuhinEda
                            objPrintInfo.strShokuhinNM = objKeyInfo.strShokuhinName
                            objPrintInfo.strMaeThori = dr("前調理記号").ToString
                            objPrintInfo.strKikaku = dr("規格").ToString
                            objPrintInfo.strSanchi = objKeyInfo.strSantiName
                            objPrintInfo.dblNaiyouRyou = Double.Parse(CStr(dr("内容量")))
                            objPrintInfo.dblSuuryou = Double.Parse(CStr(dr("発注量合計")))
                            objPrintInfo.strSuuryouTani = dr("発注量単位名").ToString
                            objPrintInfo.strKondateDate = dr("献立日").ToString
                            objPrintInfo.intTimeKubun = Integer.Parse(CStr(dr("時間区分")))
                            objPrintInfo.strRemarks = dr("備考").ToString

                            pri_ListBaseInfo(objKeyInfo) = objPrintInfo

                            '間合計
                            pri_ListKeyInfo(objKeyInfo) = objShisetsuCols

                            ' Counted only for new keys, so lngMeisaiCnt equals the number of
                            ' lines printed for this vendor.
                            lngMeisaiCnt += 1L

                        End If
                    Else
                        '一括加算合計の場合
                        '基本部分
                        objKeyInfo = New srtKeyInfo
                        ' Bulk-sum branch: the key omits menu date, time division, status and
                        ' serial. Orders for the same food, delivery, unit, price, origin and
                        ' group therefore merge into one line across menu dates.
                        objKeyInfo.strNouhinDate = dr("納品日").ToString
                        objKeyInfo.intNouhinTime = Integer.Parse(CStr(dr("納品時刻")))
                        objKeyInfo.intShokuhinGun = Integer.Parse(CStr(dr("食品群")))
                        objKeyInfo.intShokuhinCode = Integer.Parse(CStr(dr("食品コード")))
                        objKeyInfo.strShokuhinEda = dr("食品枝番").ToString
                        objKeyInfo.strShokuhinName = dr("食品名").ToString
                        objKeyInfo.intHacchuTani = Integer.Parse(CStr(dr("発注量単位")))
                        objKeyInfo.strHacchuTani = dr("発注量単位名").ToString
                        objKeyInfo.dblHacchuTanka = Double.Parse(CStr(dr("発注量単価")))
                        objKeyInfo.intSantiCode = Integer.Parse(CStr(dr("産地コード")))
                        objKeyInfo.strSantiName = dr("産地略称").ToString
                        objKeyInfo.strHacchuGroupYear = dr("発注グループ年").ToString
                        objKeyInfo.intHacchuGropuNo = Integer.Parse(CStr(dr("発注グループ番号")))

                        If pri_ListKeyInfo.ContainsKey(objKeyInfo) = True Then

                            '既存のキーだったら
                            objShisetsuCols = pri_ListKeyInfo(objKeyInfo)
                            '施設配列から同じ施設が無いか検索
                            For j As Integer = 0 To intShisetsuCnt - 1
                                If objShisetsuCols(j).intShisetsuNo = Integer.Parse(CStr(dr("施設番号"))) Then
                                    objShisetsuCols(j).dblSuuryou = Double.Parse(CStr(dr("発注量合計")))
                                    objShisetsuCols(j).strSuuryouTani = dr("発注量単位名").ToString
                                    Exit For
                                End If
                            Next
                            intSums += 1
                            '間合計を既存キーの構造体に追加
                            pri_ListKeyInfo(objKeyInfo) = objShisetsuCols

                            '基本情報を既存のキーの構造体に追加
                            objPrintInfo = pri_ListBaseInfo(objKeyInfo)
                            ' Quantity summing and the "*" clearing follow the same rules as the
                            ' individual branch.
                            objPrintInfo.dblSuuryou += Double.Parse(CStr(dr("発注量合計")))
                            If objPrintInfo.strMaeThori = "*" AndAlso _
                                dr("前調理記号").ToString.Length = 0 Then
                                objPrintInfo.strMaeThori = ""
                            End If
                            pri_ListBaseInfo(objKeyInfo) = objPrintInfo

                        Else
                            '新規キーだったら
                            objShisetsuCols = CType(objShisetsuColsOrg.Clone(), srtShisetsuCol())
                            For j As Integer = 0 To intShisetsuCnt - 1
                                If objShisetsuCols(j).intShisetsuNo = Integer.Parse(CStr(dr("施設番号"))) Then
                                    objShisetsuCols(j).dblSuuryou = Double.Parse(CStr(dr("発注量合計")))
                                    objShisetsuCols(j).strSuuryouTani = dr("発注量単位名").ToString
                                    Exit For
                                End If
                            Next
                            intSums += 1

                            '基本情報
                            objPrintInfo = New srtPrintInfo
                            objPrintInfo.strNouhinDate = objKeyInfo.strNouhinDate
                            objPrintInfo.strJikoku = CStr(objKeyInfo.intNouhinTime)
                            objPrintInfo.intShokuhinGun = objKeyInfo.intShokuhinGun
                            objPrintInfo.intShokuhinCode = objKeyInfo.intShokuhinCode
                            objPrintInfo.strShokuhinEda = objKeyInfo.strShokuhinEda
                            objPrintInfo.strShokuhinNM = objKeyInfo.strShokuhinName
                            objPrintInfo.strMaeThori = dr("前調理記号").ToString
                            objPrintInfo.strKikaku = dr("規格").ToString
                            objPrintInfo.strSanchi = objKeyInfo.strSantiName
                            objPrintInfo.dblNaiyouRyou = Double.Parse(CStr(dr("内容量")))
                            objPrintInfo.dblSuuryou = Double.Parse(CStr(dr("発注量合計")))
                            objPrintInfo.strSuuryouTani = dr("発注量単位名").ToString
                            ' Menu date and time division are not in this branch's key, so the
                            ' printed values are those of the first merged row.
                            objPrintInfo.strKondateDate = dr("献立日").ToString
                            objPrintInfo.intTimeKubun = Integer.Parse(CStr(dr("時間区分")))
                            objPrintInfo.strRemarks = dr("備考").ToString

                            pri_ListBaseInfo(objKeyInfo) = objPrintInfo

                            '間合計
                            pri_ListKeyInfo(objKeyInfo) = objShisetsuCols

                            lngMeisaiCnt += 1L

                        End If
                    End If
                    ' Stored after the row is processed, so the next row can detect a vendor
                    ' change and the final output uses this vendor's header data.
                    intOldGyoushaCD = intGyoushaCD
                    strOldGyoushaNM = strGyoushaNM
                    strOldGyoushaTel = strGyoushaTel
                    strOldGyoushaFax = strGyoushaFax

                End If

                ' When the progress call returns False the method returns at once, and the vendor
                ' still being collected is not printed.
                If Not fncPrgrsBarCountUp() Then
                    Return
                End If
            Next

            ' Prints the last vendor, which has no later change to trigger it. With no qualifying
            ' rows, this still writes pages with empty vendor fields and no lines, provided
            ' facilities exist.
            subOutputData(lngMeisaiCnt, strOldGyoushaNM, strOldGyoushaTel, strOldGyoushaFax, intShisetsuCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>
    ''' 納品書出力
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">納品書発行件数</param>
    ''' <param name="prm_strGyoushaNm">業者名</param>
    ''' <param name="prm_strGyoushaTel">業者電話番号</param>
    ''' <param name="prm_strGyoushaFax">業者FAX番号</param>
    ''' <param name="prm_intShisetsuCnt">施設数</param>
    ''' <remarks></remarks>
    Private Sub subOutputData(ByVal prm_lngMeisaiCnt As Long, _
                    ByVal prm_strGyoushaNm As String, _
                    ByVal prm_strGyoushaTel As String, _
                    ByVal prm_strGyoushaFax As String, _
                    ByVal prm_intShisetsuCnt As Integer)

        Try
            Dim intSheetCnt As Integer
            Dim intAmari As Integer
            '業者が代わったとき
            intSheetCnt = prm_intShisetsuCnt \ CInt(c_list.col_item_max)
            intAmari = prm_intShisetsuCnt Mod CInt(c_list.col_item_max)

            Dim intPage As Integer = CInt(IIf(intAmari > 0, intSheetCnt + 1, intSheetCnt))

            For i As Integer = 0 To intPage - 1
                ' The first page reuses the page already open, because the caller opens a new one
                ' before each later vendor; only further pages start a new sheet page.
                If i > 0 Then
                    subNewPage("Sheet1")
                End If
                ' Every page is formatted for the same line count because each page repeats all
                ' lines, only with a different facility block.
                subPageFormat(prm_lngMeisaiCnt)

                ' Vendor name, phone and fax go to header rows 4, 5 and 6 (start row 1 plus 3, 4
                ' and 5).
                subDataItemSet(pro_h_col_gyousha, pro_row_start_header + 3, prm_strGyoushaNm)
                subDataItemSet(pro_h_col_tel, pro_row_start_header + 4, prm_strGyoushaTel)
                subDataItemSet(pro_h_col_fax, pro_row_start_header + 5, prm_strGyoushaFax)

                ' The first facility index for the page: 0, 5 and 10 for pages 1, 2 and 3.
                Dim intShisetsuCounter As Integer = CInt(c_list.col_item_max) * i
                subOutputListData(prm_lngMeisaiCnt, intShisetsuCounter, prm_intShisetsuCnt)
                ' Runs after the page's cells are written, with row 8, column 22, 30 lines per
                ' block and the line count.
                subNewPageLine(pro_row_start_item - 1, pro_col_max, pro_row_item_max, CInt(prm_lngMeisaiCnt))
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    ''' <summary>
    ''' 納品書出力（明細部）
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt">納品書発行件数</param>
    ''' <param name="prm_intStart">施設の開始番号</param>
    ''' <param name="prm_intShisetsuCnt">施設数</param>
    ''' <remarks></remarks>
    Private Sub subOutputListData(ByVal prm_lngMeisaiCnt As Long, _
                                  ByVal prm_intStart As Integer, _
                                  ByVal prm_intShisetsuCnt As Integer)

        Try
            ' Lines are written from row 9 downward, one row per key, in the dictionary's
            ' enumeration order. The row number keeps rising past 30 lines; the 30-line rule below
            ' only repeats date and time.
            Dim intNextRow As Integer = pro_row_start_item          '次の行
            Dim intRowCounter As Integer = 0                        '１帳票行数カウンタ
            Dim intSisetsuCounter As Integer = 0                    '施設列カウンタ
            Dim strNouhinDate As String = ""                        '納品日表示文字列
            Dim dblGyoukeiSuuryou As Double = 0.0                   '行合計数量
            Dim strNohinDayPre As String = ""                       '前回納品日
            Dim intNohinTimePre As Integer = 0                      '前回納品時刻

            For Each kvp As KeyValuePair(Of srtKeyInfo, srtShisetsuCol()) In pri_ListKeyInfo

                Dim objKeyInfo As srtKeyInfo = kvp.Key
                Dim objSisetuCol As srtShisetsuCol() = kvp.Value
                ' Every key in pri_ListKeyInfo has an entry here because the new-key branch writes
                ' both dictionaries together.
                Dim objPrintInfo As srtPrintInfo = pri_ListBaseInfo(objKeyInfo)

                '納品日設定
                '納品日、時間は一枚で１度表示するだけ
                If strNohinDayPre <> objKeyInfo.strNouhinDate Then
                    ' The date is shown only when it differs from the previous line's date; the
                    ' first line always shows it because the previous date starts empty.
                    strNouhinDate = fncConvDateFormat(pro_DateFormat.NouhinDate, objKeyInfo.strNouhinDate)
                    subDataItemSet(pro_d_col_nouhin_date, intNextRow, strNouhinDate)
                End If

                '時間が０でない
                If Not objKeyInfo.intNouhinTime = 0 Then

                    '納品日が以前と異なっていたら、納品時刻も必ず出力し
                    '納品日が以前と同じであれば、時刻が異なっていたら出力する
                    If strNohinDayPre <> objKeyInfo.strNouhinDate Then
                        ' A time of 0 is never shown. Any other time is shown when the date
                        ' changed, or when the date is the same but the time changed.
                        subDataItemSet(pro_d_col_nouhin_time, intNextRow, objKeyInfo.intNouhinTime)

                    Else
                        If intNohinTimePre <> objKeyInfo.intNouhinTime Then
                            subDataItemSet(pro_d_col_nouhin_time, intNextRow, objKeyInfo.intNouhinTime)
                        End If
                    End If
                End If

                ' 30行毎に納品日を付ける
                If (intNextRow - pro_row_start_item) Mod CInt(c_list.row_item_max) = 0 Then
                    ' At offsets 0, 30 and 60 from row 9 (rows 9, 39 and 69), the date and any
                    ' nonzero time are written again even if unchanged.
                    strNouhinDate = fncConvDateFormat(pro_DateFormat.NouhinDate, objKeyInfo.strNouhinDate)
                    subDataItemSet(pro_d_col_nouhin_date, intNextRow, strNouhinDate)

                    ' 30行毎に時間があれば時間を付ける
                    If objKeyInfo.intNouhinTime <> 0 Then
                        subDataItemSet(pro_d_col_nouhin_time, intNextRow, objKeyInfo.intNouhinTime)
                    End If
                End If

                '食品名は左側のセルに出力するので常に出力
                subDataItemSet(pro_d_col_shokuhin_nm, intNextRow, objPrintInfo.strShokuhinNM)    '食品名

                '前調理記号
                subDataItemSet(pro_d_col_mae_thori, intNextRow, objPrintInfo.strMaeThori)

                '規格
                subDataItemSet(pro_d_col_kikaku, intNextRow, objPrintInfo.strKikaku)

                '産地
                subDataItemSet(pro_d_col_sanchi, intNextRow, objPrintInfo.strSanchi)

                '単位が１いじょうだったら内容量表示
                If objKeyInfo.intHacchuTani > 1 Then
                    ' The content amount is printed only when the unit code is above 1; for 0 or 1
                    ' the cell stays blank.
                    subDataItemSet(pro_d_col_naiyou, intNextRow, objPrintInfo.dblNaiyouRyou)    '内容量(右寄せ)
                End If

                '数量表示
                subDataItemSet(pro_d_col_suuryou, intNextRow, objPrintInfo.dblSuuryou)    '数量(右寄せ)
                subDataItemSet(pro_d_col_suuryou_tani, intNextRow, objPrintInfo.strSuuryouTani) '数量単位

                '施設別の数量を表示することになるので
                intSisetsuCounter = 0
                dblGyoukeiSuuryou = 0.0

                ' 施設は5施設ずづ表示する 【prm_intStartは施設開始から何番目の施設かを指定する】
                For k As Integer = prm_intStart To prm_intShisetsuCnt - 1

                    If intRowCounter = 0 Then
                        ' Facility short names go to row 8, using the same two-column step as the
                        ' quantities.
                        subDataItemSet(CInt(c_list_col.shisetsu) + intSisetsuCounter * 2, pro_row_start_item - 1, objSisetuCol(k).strShisetsuNm)
                    End If

                    ' A zero quantity, including a facility with no order on this line, leaves
                    ' both of its cells blank.
                    If objSisetuCol(k).dblSuuryou <> 0.0 Then

                        ' The column is 11 plus twice the position on the page: on page 2 (start
                        ' 5), facility index 7 is position 2, giving columns 15 and 16.
                        subDataItemSet(CInt(c_list_col.shisetsu) + intSisetsuCounter * 2, intNextRow, objSisetuCol(k).dblSuuryou)        '数量
                        subDataItemSet(CInt(c_list_col.shisetsu) + intSisetsuCounter * 2 + 1, intNextRow, objSisetuCol(k).strSuuryouTani)  '単位
                        dblGyoukeiSuuryou += objSisetuCol(k).dblSuuryou
                    End If
                    intSisetsuCounter += 1

                    ' Stops after five facilities; on the last page the loop ends earlier at the
                    ' facility count, e.g. after two facilities for a 12-facility list.
                    If intSisetsuCounter > CInt(c_list.col_item_max) - 1 Then
                        Exit For
                    End If
                Next

                '使用日（一番左側の基本情報のみ）
                subDataItemSet(pro_d_col_shiyou_date, intNextRow, fncConvDateFormat(pro_DateFormat.ShiyouDate, objPrintInfo.strKondateDate))
                ' CInt of the integer's own text returns the same value, which fncGetTimeKbnNm
                ' turns into the time division name.
                subDataItemSet(pro_d_col_shiyou_time, intNextRow, fncGetTimeKbnNm(CInt(objPrintInfo.intTimeKubun.ToString)))

                '備考
                subDataItemSet(pro_d_col_remarks, intNextRow, objPrintInfo.strRemarks)

                ' Previous date and time are carried across the whole list for the
                ' show-only-on-change rules above.
                strNohinDayPre = objKeyInfo.strNouhinDate
                intNohinTimePre = objKeyInfo.intNouhinTime
                intNextRow += 1

            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


End Class
