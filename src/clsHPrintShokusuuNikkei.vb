' Builds a day-by-day report of counts from s_shs28 rows. Each 献立日 gets its own page. Within a
' page, each 食種 gets a block of lines per 入所者区分 and 献立枝番, with seven 時間区分 columns and a total
' column. subSetCondition must store the facility, date range and 献立 kind first, because the query
' filter, the 実人数 column prefix and the footer rule all read pri_srtCdtn. subOvrDataSet walks the
' sorted rows, folds each group into pri_ListPrintInfo through subSaveShs, and prints a block with
' subOutputData when the date or 食種 changes. Totals roll up from lines to 入所者区分 subtotals, then to
' three closing lines per block, then to the page footer; fncGetOutputCnt predicts each day's line
' count so subPageFormat can size the sheet.
Imports FarPoint.Win.Spread
Imports AdvanceSoftware.VBReport7

Public Class clsHPrintShokusuuNikkei
    Inherits clsBasePrint

    ''' <summary>
    ''' Helper built around this instance; here it is used only to load the 時間区分 names.
    ''' </summary>
    Private pri_clsHPrintFunc As clsHPrintFunc

    ''' <summary>献立区分の最大数</summary>
    Private Const pri_conMaxTimekbnCnt As Integer = 7

    ''' <summary>
    ''' Key of one output line. TgtData keeps these in arrival order because the ShsData Hashtable
    ''' has no order; subOutputData walks this list and rebuilds the "入所者区分_献立枝番" key to fetch each
    ''' line's counts.
    ''' </summary>
    Private Structure srtTgtData

        Dim intNyuushoKbn As Integer
        Dim intEda As Integer

        Public Sub New(ByVal prm_intNyuushoKbn As Integer, ByVal prm_intEda As Integer)
            intNyuushoKbn = prm_intNyuushoKbn
            intEda = prm_intEda
        End Sub

    End Structure

    ''' <summary>
    ''' State of the 食種 block being gathered. subOvrDataSet resets it on each date or 食種 change, and
    ''' subOutputData prints it.
    ''' </summary>
    Private Structure srtPrintInfo

        ''' <summary>食種名</summary>
        Dim strShsNm As String
        ''' <summary>食数データ[Key=入所者区分_献立枝番]</summary>
        Dim ShsData As Collections.Hashtable
        ''' <summary>食数データ出力対象[Key=入所者区分_献立枝番]</summary>
        Dim TgtData As ArrayList

        ''' <summary>選択食以外の食数計</summary>
        Dim lngShsSum_N() As Long

        ''' <summary>選択食の食数計</summary>
        Dim lngShsSum_S() As Long

        ''' <summary>
        ''' Allocates fresh collections and eight-slot sum arrays. subOvrDataSet sets the structure
        ''' to Nothing first, so no field from the previous block survives.
        ''' </summary>
        Public Sub init(ByVal prm_strShsNm As String)

            strShsNm = prm_strShsNm
            ShsData = New Collections.Hashtable
            TgtData = New ArrayList
            ReDim lngShsSum_N(pri_conMaxTimekbnCnt)
            ReDim lngShsSum_S(pri_conMaxTimekbnCnt)

        End Sub

    End Structure

    ''' <summary>
    ''' 抽出条件
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtCdtn

        Dim srtShisetsu As clsBasePrint.CdtnSub_No
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String

    End Structure


    ''' <summary>
    ''' Filled only by subSetCondition; read by the query, the header and the footer rule.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn ' 抽出条件

    Private pri_ListPrintInfo As srtPrintInfo

    ''' <summary>
    ''' Page-wide totals (slot 0 overall, slots 1 to 7 per 時間区分). Re-dimensioned at each new 献立日,
    ''' fed by every block's 総合計 line, and printed by subOutputFooter.
    ''' </summary>
    Private pri_lngShsAllSum() As Long

#Region "   出力定数"

    ''' <summary>
    ''' ヘッダー部のカラム定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_header_col

        ''' <summary>
        ''' subOvrHeadItemSet passes the literals 3 and 8 for the title and stamp columns, which
        ''' match title and ouin here.
        ''' </summary>
        title = 3
        shisetsu = 1
        date_YMD = 1
        shurui = 3
        print_date = 10

        ouin = 8
        ouin_offx = 1

    End Enum

    ''' <summary>
    ''' リスト部の定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list

        ''' <summary>ヘッダー部の開始行番号</summary>
        row_start_header = 1
        ''' <summary>ヘッダー部の開始行番号=COM_S_の場合</summary>
        row_start_header_m = 5

        ''' <summary>明細部の開始行番号</summary>
        row_start_item = 7
        ''' <summary>フッター部の開始行番号</summary>
        row_start_footer = 69

        ''' <summary>一行に出力できる最大レコード数。改頁チェック用。</summary>
        row_max = 62

    End Enum

    ''' <summary>
    ''' リスト部のカラム定数
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list_col

        ''' <summary>
        ''' subOutputLine writes slots 1 to 7 into columns 3 to 9, counting from timekbn_start, and
        ''' writes slot 0 into the sum column 10. Column 1 holds the 食種 name and column 2 the line
        ''' label.
        ''' </summary>
        shokushu = 1
        nyuusho_kbn = 2
        timekbn_start = 3
        sum = 10

    End Enum

#End Region

    ''' <summary>
    ''' このインスタンスを生成します。
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pri_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

#Region "   Set系メソッド"

    ''' <summary>
    ''' 抽出条件を設定します。
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_strShisetsuNm">施設名</param>
    ''' <param name="prm_strDateS">開始日付</param>
    ''' <param name="prm_strDateE">終了日付</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                                  ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                                  ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String)

        ' Only stores the values; nothing is queried here. The filter and the dates used later all
        ' come from this structure.
        With pri_srtCdtn
            .srtShisetsu.intNo = prm_intShisetsuNo
            .srtShisetsu.strNm = prm_strShisetsuNm
            .srtDate.strS = prm_strDateS
            .srtDate.strE = prm_strDateE
            .intKonKind = prm_intKonKind
            .strKonKindNm = prm_strKonKindNm
        End With

    End Sub

#End Region

#Region "   改頁処理"

    ''' <summary>
    ''' （上書き）実行前処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Both name tables must be filled before output starts. subHeadItemSet_List and
        ' subOutputData look names up by Integer key, and a missing key yields Nothing.
        Try

            ' リスト開始行を設定します。
            subSetRowStart(pri_conMaxTimekbnCnt)

            ' ヘッダー項目を取得します。
            pri_TimeKbnNmList = pri_clsHPrintFunc.fncGetTimeKbnNmList("時間区分名")
            subGetNyuushoshaNmList()

            Return True

        Catch ue As clsShard.ThrowException
            ' A ThrowException already carries its call route, so only this method is appended
            ' before rethrowing. Any other exception is wrapped once, with this method recorded as
            ' its origin.
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>時間区分名を保持するコレクション</summary>
    Private pri_TimeKbnNmList As New Collections.Hashtable

    ''' <summary>入所者区分名をキャッシュします。</summary>
    Private pri_NyuushoshaNmList As New Collections.Hashtable

    ''' <summary>
    ''' Fills the 入所者区分 → name table from the m_nyusyosya master. Hashtable.Add throws on a repeated
    ''' 区分, and that error ends up wrapped as a ThrowException.
    ''' </summary>
    Private Sub subGetNyuushoshaNmList()

        Try

            Dim intNyuushoshaKbn As Integer
            Dim strNyuushoshaNm As String

            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_nyusyosya)
                For intI As Integer = 0 To dt.Rows.Count - 1

                    intNyuushoshaKbn = Integer.Parse(dt.Rows(intI)("入所者区分"))
                    strNyuushoshaNm = dt.Rows(intI)("入所者区分名").ToString()

                    pri_NyuushoshaNmList.Add(intNyuushoshaKbn, strNyuushoshaNm)

                Next
            End Using

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' （上書き）データを取得します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            Dim strEntryParam As String = ""
            Dim strWhere As String
            Dim strOrderBy As String

            strWhere = fncGetSqlWhere()
            strOrderBy = fncGetSqlOrderBy()
            ' The entry parameter is start date, end date and ORDER BY, joined by tabs.
            ' fncGetOutputCnt builds the same shape with one date in both slots.
            strEntryParam = pri_srtCdtn.srtDate.strS & vbTab & pri_srtCdtn.srtDate.strE

            strEntryParam &= vbTab & strOrderBy
            ' subOvrDataSet depends on this sort, because its group breaks only compare each row
            ' with the row before it.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.s_shs28, "", strWhere, "", strEntryParam)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 取得するデータのための抽出条件を編集します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetSqlWhere() As String

        Dim strRet As String = ""
        Dim strWk As String = ""

        '施設番号一致
        strWk = "M_施設.施設番号 = {0} "
        ' Conditions are tab-separated: the facility number first, then the chosen 献立 kind's
        ' 登録ﾌﾗｸﾞ = 1. The flag column's prefix comes from pro_strKonKind, indexed by the kind.
        strRet = String.Format(strWk, pri_srtCdtn.srtShisetsu.intNo)

        'マスター一致
        Dim stfKonKind As String = pro_strKonKind(CInt(pri_srtCdtn.intKonKind)) & "登録ﾌﾗｸﾞ"
        strRet &= vbTab & stfKonKind & " = 1 "

        Return strRet

    End Function

    ''' <summary>
    ''' 取得するデータの並び順を編集します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetSqlOrderBy() As String

        ' Putting 時間区分 last keeps all rows of one 入所者区分/献立枝番 group adjacent. It also puts 枝番 0
        ' ahead of 選択 numbers, so a plain line is saved before subSaveShs would create its zero
        ' placeholder; otherwise the later Add would hit an existing key.
        Return "ORDER BY 献立日, 表示順, 入所者区分, 献立枝番, 時間区分 "

    End Function

    ''' <summary>
    ''' （上書き）ヘッダー項目を設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            Dim intRow As Integer = 0

            ' 行１
            intRow = 1

            ' Row 1 takes the title and stamp, row 2 the facility name, and row 3 the print date
            ' and 献立 kind name. The report date itself is written per page by subHeadItemSet.
            subHeadItemSetTitle(3, intRow)
            subHeadItemSetOuin_S(8, intRow)

            ' 行２
            intRow = 2
            subHeadItemSetItem(c_header_col.shisetsu, intRow, pri_srtCdtn.srtShisetsu.strNm)

            ' 行３
            intRow = 3
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)
            subHeadItemSetItem(c_header_col.shurui, intRow, pri_srtCdtn.strKonKindNm)

            ' 一覧に表示する食数の列の項目
            subHeadItemSet_List()

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 一覧に表示する食数の列の項目を設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSet_List()

        Try

            Dim intCol As Integer
            Dim strTimeKbnNm As String

            intCol = c_list_col.timekbn_start
            ' Names go on header row 5 across columns 3 to 9, the same columns subOutputLine fills
            ' for 時間区分 1 to 7.
            For intTimeKbn As Integer = 1 To 7

                strTimeKbnNm = pri_TimeKbnNmList(intTimeKbn)

                subHeadItemSetItem(intCol, c_list.row_start_header_m, strTimeKbnNm)

                intCol += 1

            Next

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' （上書き）データ部の設定を行います。
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try

            ' strDate, intShokushu, intNyuushoshaKbn and intEda hold the previous row's keys.
            ' Their initial empty and -1 values mean no row has been read yet, so the first row
            ' triggers no save, output or footer.
            Dim strDate As String = ""


            '-- 一行の情報を記録
            Dim intShokushu As Integer = -1
            Dim intNyuushoshaKbn As Integer = -1
            Dim intEda As Integer = -1

            ' Counts for the current group: slot n holds 時間区分 n and slot 0 their running total.
            ' subSaveShs stores this array and hands back a fresh one through ByRef.
            Dim lngShokusuu(pri_conMaxTimekbnCnt) As Long

            '-- 献立表日付
            Dim strDateWk As String
            '-- 入所者区分と時間区分
            Dim intNyoushoshaKbnWk As Integer
            Dim intTimeKbnWk As Integer
            '-- 食種コード
            Dim intShokushuWk As Integer
            '-- 献立枝番
            Dim intEdaWk As Integer

            '-- 食数出力用
            Dim lngShs_Wk As Long
            Dim strKonkindPrefix As String

            For intRow As Integer = 0 To prm_dt.Rows.Count - 1

                '-- 献立日付で集計をとります。
                Dim row As DataRow = prm_dt.Rows(intRow)

                strDateWk = row.Item("献立日").ToString
                intShokushuWk = Integer.Parse(row("食種区分"))
                intNyoushoshaKbnWk = Integer.Parse(row("入所者区分"))
                intEdaWk = Integer.Parse(row("献立枝番"))

                ' Any key change closes the current group. The order of steps matters: the
                ' finished group is saved into the old block first; the old block is printed
                ' before pri_ListPrintInfo is reset; and on a new date, the footer closes the old
                ' page before the new page is formatted.
                If strDateWk <> strDate _
                   Or intShokushuWk <> intShokushu _
                   Or intNyoushoshaKbnWk <> intNyuushoshaKbn _
                   Or intEdaWk <> intEda Then

                    '-- 前レコードの食数情報を集計に登録
                    If intEda <> -1 Then
                        subSaveShs(lngShokusuu, intNyuushoshaKbn, intEda)
                    End If

                    If strDateWk <> strDate _
                       Or intShokushuWk <> intShokushu Then
                        '献立日付、食種が異なる場合
                        '食数の情報を出力
                        If intShokushu <> -1 Then
                            subOutputData()
                        End If

                        ' Setting the structure to Nothing clears the name and the sums before
                        ' init allocates new tables. The block takes its name from the row that
                        ' opens it.
                        pri_ListPrintInfo = Nothing
                        pri_ListPrintInfo.init(row("食種名").ToString)

                    End If

                    If strDateWk <> strDate Then
                        'ブレイク処理
                        If strDate <> "" Then
                            subOutputFooter()
                            subNewPage(pro_strSheetNm)
                        End If

                        ' Page totals restart with each date. subSetListInit then sizes the sheet
                        ' for that date's line count and writes the date.
                        ReDim pri_lngShsAllSum(pri_conMaxTimekbnCnt)
                        subSetListInit(strDateWk)

                    End If

                End If

                ' 食数詳細
                intTimeKbnWk = Integer.Parse(row("時間区分"))
                ' Only 時間区分 1 to 7 are counted; other values still take part in grouping but add
                ' nothing. The count comes from the kind-prefixed 実人数 column. Example: rows with
                ' 時間区分 1 = 10 and 3 = 5 leave slot 1 at 10, slot 3 at 5 and slot 0 at 15.
                If intTimeKbnWk > 0 And intTimeKbnWk < 8 Then
                    strKonkindPrefix = pro_strKonKind(CInt(pri_srtCdtn.intKonKind))
                    lngShs_Wk = Long.Parse(row.Item(strKonkindPrefix & "実人数"))

                    lngShokusuu(intTimeKbnWk) = lngShs_Wk
                    lngShokusuu(0) += lngShs_Wk

                End If

                strDate = strDateWk
                intShokushu = intShokushuWk
                intNyuushoshaKbn = intNyoushoshaKbnWk
                intEda = intEdaWk

                ' When the progress counter returns False, the method leaves at once, so the
                ' pending group, block and footer are not written.
                If fncPrgrsBarCountUp() = False Then Exit Sub

            Next

            '-- 食数の集計
            If intEda <> -1 Then
                subSaveShs(lngShokusuu, intNyuushoshaKbn, intEda)
            End If
            ' すべての処理が終わった後、出力されていない場合 
            If intShokushu <> -1 Then
                subOutputData()
            End If

            subOutputFooter()

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 一覧の初期設定を行います。
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <remarks></remarks>
    Protected Sub subSetListInit(ByVal prm_strDate As String)

        Try

            ' ページ形式の整形
            subPageFormat(prm_strDate)

            ' ヘッダー項目を設定します。
            subHeadItemSet(prm_strDate)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' ページ形式の整形を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_strDate As String)

        Try

            Dim intRowCnt As Integer
            ' The sheet holds 62 list lines (c_list.row_max). For a larger count,
            ' subRowInsertCopied is called once per extra line; for example, 70 lines give 8
            ' insertions.
            intRowCnt = fncGetOutputCnt(prm_strDate)

            If intRowCnt > 62 Then

                ' 1ページに入らない場合
                For i As Long = 1 To intRowCnt - 62
                    subRowInsertCopied(pro_intRowCnt + 1, pro_intRowCnt + 2)
                Next

            End If

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 出力における行数（レコード数）を返します。
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetOutputCnt(ByVal prm_strDate As String) As Integer

        Try

            Dim strEntryParam As String = ""
            Dim intRet As Integer = 0
            Dim intItemCount As Integer = 0
            ' Sql用文字列設定
            Dim strWhere As String
            Dim strOrderBy As String

            '-- 入所者区分と献立枝番
            Dim intNyoushoshaKbnWk As Integer
            Dim intTimeKbnWk As Integer
            '-- 食種コード
            Dim intShokushuWk As Integer

            strWhere = fncGetSqlWhere()
            strOrderBy = fncGetSqlOrderBy()
            ' Re-runs the main query for a single day (both dates are prm_strDate) to predict how
            ' many lines subOutputData will write for it.
            strEntryParam = prm_strDate & vbTab & prm_strDate

            strEntryParam &= vbTab & strOrderBy
            Using DtRet As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.s_shs28, "", strWhere, "", strEntryParam)

                Dim dr As DataRow
                Dim intShokushuPre As Integer = -1
                Dim intNyoushoshaKbnPre As Integer = -1
                Dim intTimeKbnPre As Integer = -1

                For intI As Integer = 0 To DtRet.Rows.Count - 1

                    dr = DtRet.Rows(intI)
                    intShokushuWk = Integer.Parse(dr("食種区分"))
                    intNyoushoshaKbnWk = Integer.Parse(dr("入所者区分"))
                    ' intTimeKbnWk holds 献立枝番 in this method.
                    intTimeKbnWk = Integer.Parse(dr("献立枝番"))

                    ' This mirrors subOutputData. Each new 食種/入所者区分/献立枝番 adds a line. A new 食種 or
                    ' 入所者区分 also adds its 計 line, plus one more line when it starts at a non-zero
                    ' 枝番, for the zero row that subSaveShs inserts.
                    If intShokushuWk <> intShokushuPre _
                       Or intNyoushoshaKbnWk <> intNyoushoshaKbnPre _
                       Or intTimeKbnWk <> intTimeKbnPre Then


                        '食種、入所者区分、献立枝番が異なる場合
                        intRet += 1

                        '食種、入所者区分が異なる場合
                        If intShokushuWk <> intShokushuPre _
                            Or intNyoushoshaKbnWk <> intNyoushoshaKbnPre Then
                            intRet += 1

                            If intTimeKbnWk <> 0 Then
                                intRet += 1
                            End If
                        End If
                    End If

                    If intShokushuWk <> intShokushuPre Then
                        intItemCount += 1
                    End If

                    intShokushuPre = intShokushuWk
                    intNyoushoshaKbnPre = intNyoushoshaKbnWk
                    intTimeKbnPre = intTimeKbnWk
                Next
            End Using

            ' Each 食種 adds its three closing lines. Example: 区分 1 with 枝番 0 and 1, plus 区分 2 with
            ' 枝番 0, gives 2 + 1 + 2 = 5 lines, plus 3 = 8. The 食種 name shares the first line's
            ' row.
            intRet += intItemCount * 3   ' 改頁を行数に置き換え

            Return intRet

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' ヘッダー項目を設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subHeadItemSet(ByVal prm_strDate As String)

        Try

            Dim intRowDate As Integer = 3
            ' The Japanese-style date goes in row 3, column 1, on each new page.
            Dim strDateJp As String = pro_clsDate.fncGetYmdJp(prm_strDate, True, True)

            ' 年 月 日(曜日)
            subDataItemSet(c_header_col.date_YMD, intRowDate, strDateJp)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 食数の情報を保存します。
    ''' </summary>
    ''' <param name="prm_lngShs"></param>
    ''' <param name="prm_intNyuushoKbn">入所者区分</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <remarks></remarks>
    Protected Sub subSaveShs(ByRef prm_lngShs() As Long, _
                             ByVal prm_intNyuushoKbn As Integer, ByVal prm_intEda As Integer)

        Try

            Dim strNyuushoKbnEda As String = ""

            If prm_intEda > 0 Then
                ' 枝番 > 0
                ' 枝番号０の選択クックサーブ

                Dim intSubEda As Integer = 0
                strNyuushoKbnEda = prm_intNyuushoKbn & "_" & intSubEda

                If pri_ListPrintInfo.ShsData.ContainsKey(strNyuushoKbnEda) = False Then
                    ' 初参照時
                    Dim lngShs(pri_conMaxTimekbnCnt) As Long
                    pri_ListPrintInfo.ShsData.Add(strNyuushoKbnEda, lngShs)
                    pri_ListPrintInfo.TgtData.Add(New srtTgtData(prm_intNyuushoKbn, intSubEda))
                End If

            End If

            ' 通常のクックサーブ
            strNyuushoKbnEda = prm_intNyuushoKbn & "_" & prm_intEda

            ' Hashtable.Add throws if one block receives the same 入所者区分/献立枝番 key twice. The array
            ' itself is stored under the key.
            pri_ListPrintInfo.ShsData.Add(strNyuushoKbnEda, prm_lngShs)
            pri_ListPrintInfo.TgtData.Add(New srtTgtData(prm_intNyuushoKbn, prm_intEda))

            ' Only slots 1 to 7 are summed, and each one also feeds slot 0. So a sum's slot 0
            ' equals the total of slots 1 to 7, independent of prm_lngShs(0).
            For intI As Integer = 1 To pri_conMaxTimekbnCnt

                ' 食数計
                If prm_intEda = 0 Then
                    ' 枝番０（選択食以外）
                    pri_ListPrintInfo.lngShsSum_N(intI) += prm_lngShs(intI)
                    pri_ListPrintInfo.lngShsSum_N(0) += prm_lngShs(intI)

                Else
                    ' 選択
                    pri_ListPrintInfo.lngShsSum_S(intI) += prm_lngShs(intI)
                    pri_ListPrintInfo.lngShsSum_S(0) += prm_lngShs(intI)

                End If

            Next

            ' 初期化
            ReDim prm_lngShs(pri_conMaxTimekbnCnt)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データを出力する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subOutputData()

        Try

            Dim intShokushuKbnWk As Integer
            Dim intEdaWk As Integer
            Dim strInfoKey As String

            Dim strShsNm As String

            Dim lngShs() As Long

            ' Local row cursor: subOutputLine advances it through ByRef, and it is copied back to
            ' pro_intRowCnt at the end.
            Dim intRow As Integer = pro_intRowCnt

            Dim intNyuushoKbn As Integer = -1

            Dim lngUnyo() As Long
            Dim lngShsSum() As Long

            ' An empty block prints nothing and leaves the row count unchanged.
            If pri_ListPrintInfo.TgtData.Count = 0 Then
                Exit Sub
            End If

            ReDim lngUnyo(pri_conMaxTimekbnCnt)
            ReDim lngShsSum(pri_conMaxTimekbnCnt)

            ' 食種名
            strShsNm = pri_ListPrintInfo.strShsNm
            subDataItemSet(c_list_col.shokushu, intRow, strShsNm)

            ' 明細
            For intTgtRow As Integer = 1 To pri_ListPrintInfo.TgtData.Count

                ' intShokushuKbnWk receives the 入所者区分 here.
                With CType(pri_ListPrintInfo.TgtData(intTgtRow - 1), srtTgtData)

                    intShokushuKbnWk = .intNyuushoKbn
                    intEdaWk = .intEda
                    strInfoKey = intShokushuKbnWk & "_" & intEdaWk

                End With

                ' lngUnyo gathers the current 入所者区分's lines through subOutputLine's sum argument.
                ' On a change, it is printed as the 計 line and then re-dimensioned to zero. The
                ' borders use intRow - 1 because subOutputLine has already moved past the line it
                ' wrote.
                If intShokushuKbnWk <> intNyuushoKbn Then

                    '入所者区分が異なる
                    If intNyuushoKbn <> -1 Then
                        strShsNm = pri_NyuushoshaNmList(intNyuushoKbn) & "計"
                        subOutputLine(intRow, strShsNm, lngUnyo)

                        subSetLineTop(c_list_col.nyuusho_kbn, c_list_col.sum, intRow - 1, BorderStyle.Thin, , True)
                        subSetLineBottom(c_list_col.nyuusho_kbn, c_list_col.sum, intRow - 1, BorderStyle.Thin, , True)
                    End If

                    ReDim lngUnyo(pri_conMaxTimekbnCnt)

                End If

                ' 枝番 0 lines carry the 入所者区分 name; 選択 lines are labelled with their branch number.
                If intEdaWk = 0 Then
                    strShsNm = pri_NyuushoshaNmList(intShokushuKbnWk)

                Else
                    strShsNm = "　選択" & intEdaWk

                End If

                lngShs = pri_ListPrintInfo.ShsData(strInfoKey)

                subOutputLine(intRow, strShsNm, lngShs, lngUnyo)

                intNyuushoKbn = intShokushuKbnWk

            Next

            '入所者区分が異なる
            If intNyuushoKbn <> -1 Then
                strShsNm = pri_NyuushoshaNmList(intNyuushoKbn) & "計"
                subOutputLine(intRow, strShsNm, lngUnyo)

                subSetLineTop(c_list_col.nyuusho_kbn, c_list_col.sum, intRow - 1, BorderStyle.Thin, , True)
                subSetLineBottom(c_list_col.nyuusho_kbn, c_list_col.sum, intRow - 1, BorderStyle.Thin, , True)

            End If

            ' 通常食合計 and 選択食合計 both add into lngShsSum, which then prints as 総合計; printing 総合計 adds
            ' it into pri_lngShsAllSum for the footer. Example: 通常 slot 1 = 12 and 選択 slot 1 = 3
            ' give 総合計 slot 1 = 15.
            strShsNm = "　　通常食合計"
            subOutputLine(intRow, strShsNm, pri_ListPrintInfo.lngShsSum_N, lngShsSum)
            strShsNm = "　　選択食合計"
            subOutputLine(intRow, strShsNm, pri_ListPrintInfo.lngShsSum_S, lngShsSum)

            strShsNm = "　　総　合　計"
            subOutputLine(intRow, strShsNm, lngShsSum, pri_lngShsAllSum)

            subSetLineTop(c_list_col.shokushu, c_list_col.sum, intRow, BorderStyle.Thin, , False)

            ' 行数の更新
            pro_intRowCnt += intRow - pro_intRowCnt

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 明細を出力する
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <param name="prm_strHeader"></param>
    ''' <param name="prm_lngShs"></param>
    ''' <remarks></remarks>
    Private Sub subOutputLine(ByRef prm_intRow As Integer, ByVal prm_strHeader As String, _
                                ByVal prm_lngShs() As Long, _
                                Optional ByRef prm_lngShsSum() As Long = Nothing)

        Try

            Dim intCol As Integer
            Dim lngShsSumWk() As Long
            Dim intShokuuCol As Integer

            ' An empty header leaves column 2 untouched; the footer total line uses this.
            If prm_strHeader <> "" Then
                intCol = c_list_col.nyuusho_kbn
                subDataItemSet(intCol, prm_intRow, prm_strHeader)
            End If

            ' Slot 0 goes to sum column 10 and slot n to column 2 + n, so 時間区分 1 lands in column 3
            ' and 7 in column 9. Both arrays therefore need bounds 0 to 7.
            For intI As Integer = 0 To 7

                If intI > 0 Then
                    intCol = c_list_col.timekbn_start + intI - 1
                Else
                    intCol = c_list_col.sum
                End If

                ' 食数
                subDataItemSet(intCol, prm_intRow, CDbl(prm_lngShs(intI)))

                If Not IsNothing(prm_lngShsSum) Then
                    ' 縦計
                    lngShsSumWk = prm_lngShsSum
                    intShokuuCol = intI
                    lngShsSumWk(intShokuuCol) += prm_lngShs(intI)
                End If

            Next

            ' Moves the caller's row to the next line.
            prm_intRow += 1

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' フッターを出力します。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subOutputFooter()

        Try

            Dim intRow As Integer = 0

            ' The footer row is 69 (c_list.row_start_footer) unless the list has already passed
            ' it; then the next free row is used.
            If pro_intRowCnt > 69 Then
                intRow = pro_intRowCnt
            Else
                intRow = 69
            End If

            ' 一覧部 - 合計
            subOutputLine(intRow, "", pri_lngShsAllSum)

            Dim intSsu As clsEnum.e_kijun_shokusuu = pro_clsCom.fncGetSisetuKijunSsu(pri_srtCdtn.srtShisetsu.intNo)
            ' The comment is written only when the facility's standard counting basis is by 食種. It
            ' lands at intRow after subOutputLine advanced it, which is the row below the totals.
            If intSsu = clsEnum.e_kijun_shokusuu.shokusyu Then
                ' 一覧部 - 了解食数
                subDataItemSet(1, intRow, pro_conRyoShokusuuComment)
            End If

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

End Class
