''' <summary>
''' 出金集計（月毎支払分類別画面）
''' </summary>
''' <remarks></remarks>
Public Class clsPrintShishutsuKingaku_Y
    Inherits clsBasePrint

    ''' <summary>
    ''' Sheet layout positions. row_start_item is the first category row. row_start_header_m is the
    ''' sheet row for the month labels, and the row after it holds the meal-day counts. row_max is
    ''' how many category rows the template holds before extra rows are inserted.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 7
        row_max = 32
        month_max = 12
    End Enum

    ''' <summary>
    ''' Sheet columns. Column 1 holds the category name and columns 2 to 13 hold up to twelve
    ''' months. The total goes in column 14 (2 + 12), and the per-meal average goes two columns
    ''' further, in column 16.
    ''' </summary>
    Protected Enum c_list_col
        shri_bun_nm = 1
        month_start = 2
        sum_start = 14
    End Enum

    ''' <summary>
    ''' Number of payment categories whose code lies in the requested range. It sets the size of the
    ''' per-category arrays and the number of printed rows.
    ''' </summary>
    Private pri_intOutputCnt As Integer     '出力件数

    ''' <summary>
    ''' Count of all categories returned by fncGetSihiBunInfo. It bounds the scan of
    ''' pri_intShnKsiCdList in subSaveKingakuData.
    ''' </summary>
    Private pri_intShnKsiAllCnt As Integer
    Private pri_srtCdtn As srtCdtn          '検索キー格納用構造体
    Private pri_intShnKsiCdList() As Integer
    ''' <summary>
    ''' Keyed by category code and holding srtShnKsi values whose decTotal is the running amount for
    ''' the month being read. It is cleared at every month change.
    ''' </summary>
    Private pri_ListShnKsi As New Hashtable
    ''' <summary>
    ''' pri_ListKonYM, pri_ListKonCnt and pri_ListKingaku are parallel lists with one entry per
    ''' saved month: the yyyyMM key, the number of distinct menu days, and a Decimal array of
    ''' category amounts. They must be appended together so that one index refers to the same month
    ''' in all three.
    ''' </summary>
    Private pri_ListKonYM As New ArrayList
    Private pri_ListKonCnt As New ArrayList
    Private pri_ListKingaku As New ArrayList
    Private pri_decListKingakuTotal() As Decimal
    ''' <summary>
    ''' Category structures in printed row order, taken from the first saved month. They supply the
    ''' row names.
    ''' </summary>
    Private pri_srtListShnKsi() As srtShnKsi
    ''' <summary>
    ''' yyyyMM keys of the month columns, at most twelve, in date order.
    ''' </summary>
    Private pri_strListYM As New ArrayList


    Private pri_intAllKonCnt As Integer

    Private Structure srtCdtn       '検索キー
        Dim srtSchool As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim srtDate_YM As CdtnSub_RangeDt
        Dim srtDate As CdtnSub_RangeDt

        Dim srtShriBunCd As CdtnSub_RangeNo
    End Structure

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    '
    'Function   :   検索条件設定用(印字用クラスの仕様に合わせる)
    'Arg        :   ADO.NET用検索キー、給食・その他
    '
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer,
                                ByVal prm_strSchoolNm As String,
                                ByVal prm_intEdaNo As Integer,
                                ByVal prm_strEdaNm As String,
                                ByVal prm_strDateS As String,
                                ByVal prm_strDateE As String,
                                ByVal prm_intShriBunCdS As Integer,
                                ByVal prm_intShriBunCdE As Integer)

        '基本情報の作成
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo    '学校
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm    '学校
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo     '枝番
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm     '枝番
        pri_srtCdtn.srtDate_YM.strS = prm_strDateS  '集計期間年月
        pri_srtCdtn.srtDate_YM.strE = prm_strDateE  '集計期間年月
        ' The month range is widened to whole days. For example, a start of "202304" becomes
        ' "20230401" and the end month becomes its last day, so the query covers both complete
        ' months.
        pri_srtCdtn.srtDate.strS = prm_strDateS & "01" '集計期間
        pri_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDateE, clsEnum.e_date_type.text, "yyyyMMdd")  '集計期間
        pri_srtCdtn.srtShriBunCd.intS = prm_intShriBunCdS
        pri_srtCdtn.srtShriBunCd.intE = prm_intShriBunCdE

    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            '[Ver2.1.0.7] 記号項目対応
            Call subSetRowStart(c_list.row_start_item)

            '支払分類
            pri_intShnKsiAllCnt = pro_clsPrintFunc.fncGetSihiBunInfo(pri_srtCdtn.srtSchool.intNo, _
                                                              pri_ListShnKsi, pri_intShnKsiCdList)

            '印字件数を取得
            pri_intOutputCnt = pro_clsPrintFunc.funGetSihiBunCount(pri_srtCdtn.srtShriBunCd.intS, pri_srtCdtn.srtShriBunCd.intE)

            ' Both arrays hold one slot per category in range, indexed by printed row. A count of
            ' zero gives empty arrays.
            ReDim pri_srtListShnKsi(pri_intOutputCnt - 1)  '検索条件にある支払分類分の構造体
            ReDim pri_decListKingakuTotal(pri_intOutputCnt - 1)

            '月配列取得
            Dim dteStart As DateTime = DateTime.ParseExact(pri_srtCdtn.srtDate.strS, "yyyyMMdd", Nothing)
            Dim strYM As String

            ' Builds the column months starting from the first month. The String comparison works
            ' because both values are fixed-width yyyyMM. For example, 202304 to 202309 gives six
            ' keys. A range longer than twelve months only gets columns for its first twelve.
            For intCnt As Integer = 0 To 11
                strYM = dteStart.ToString("yyyyMM")
                If strYM > pri_srtCdtn.srtDate_YM.strE Then
                    Exit For
                End If
                pri_strListYM.Add(strYM)
                dteStart = dteStart.AddMonths(1)
            Next

        Catch oExcept As clsShard.ThrowException
            ' Each method records its class and name on the shared exception type and rethrows it.
            ' Any other exception is wrapped in that type, so callers always receive
            ' clsShard.ThrowException.
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

        Return True

    End Function

    '
    'Function   :   DataTable取得実装部（派生クラスに実装必須）
    'Arg        :
    '
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            Dim strWhere As String = ""

            '共通のWhere部を取得
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績食品", _
                                                                                    pri_srtCdtn.srtSchool.intNo, _
                                                                                    pri_srtCdtn.srtEda.intNo, _
                                                                                    pri_srtCdtn.srtDate.strS, _
                                                                                    pri_srtCdtn.srtDate.strE)
            ' Keeps rows whose 個付フラグ is 0, and rows whose flag is 1 only when 個付番号 is not 0. This
            ' condition is appended to the common filter for school, branch and date range.
            strWhere &= "AND (T_献立実績食品.個付フラグ = 0 OR (T_献立実績食品.個付フラグ = 1 AND T_献立実績食品.個付番号 <> 0))" & System.Environment.NewLine    '[Ver2.0.0.5]

            Return _
                pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print2_jsk, "", strWhere)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try


    End Function

    '
    'Function   :   ヘッダー項目表示
    'Arg        :   
    '
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            '+------------------+
            '印字
            '+------------------+
            Dim intRow As Integer = 1

            'タイトル
            Call subHeadItemSetTitle(4, intRow)

            ' Row 3 carries the period at column 1, the branch name at column 3, the school name
            ' at column 14 and the print date at column 16.
            intRow = 3
            Dim strWork As String
            strWork = fncGetYmdJp(pri_srtCdtn.srtDate_YM, False, False)
            Call subHeadItemSetItem(1, intRow, strWork)

            Call subHeadItemSetItem(3, intRow, pri_srtCdtn.srtEda.strNm)

            ' 12/14追加
            Call subHeadItemSetItem(14, intRow, pri_srtCdtn.srtSchool.strNm)

            '印刷年月日
            Call subHeadItemSetPrintDate(16, intRow)

            '合計回数と合計休番回数の表示
            Call subHeadItemSetOuin(12, 1)

            ' 消費税登録で登録されているコメントを表示　20120805
            Call subHeadItemSetItem(1, 40, pro_conTaxComment)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    '
    'Function   :   行高さ調整等の為呼び出し
    'Arg        :   
    '
    Protected Overrides Sub subOvrPageFormat()
        Try

            ' When all categories fit in the template's 32 rows, the sheet is left as it is.
            If pri_intOutputCnt <= c_list.row_max Then Exit Sub

            Dim intLoopCnt As Integer

            ' Inserts one copied row for each category beyond 32. For example, 35 categories
            ' insert three rows. Each call passes the rows one and two below the start row set in
            ' fncOvrInitBefore.
            For intLoopCnt = c_list.row_max + 1 To pri_intOutputCnt
                Call subRowInsertCopied(1 + fncGetRowStart(), 2 + fncGetRowStart())
            Next

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    '
    'Function   :   DataTable設定実装部（派生クラスに実装必須）
    'Arg        :
    '
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            Dim strJisDateBefore As String = "" '献立日
            Dim strYMBefore As String = ""
            Dim intKonCnt As Integer

            pri_intAllKonCnt = 0

            Dim intLoopCnt As Integer

            ' Rows are grouped by consecutive 献立日 values. Rows of the same day and month must
            ' arrive next to each other for the day counts and monthly totals to come out right.
            For intLoopCnt = 0 To prm_dt.Rows.Count - 1

                Dim dtmRow As DataRow = prm_dt.Rows(intLoopCnt)

                Dim strKon日 As String = dtmRow.Item("献立日").ToString
                ' The first six characters of the menu date are its yyyyMM.
                Dim strYM As String = strKon日.Substring(0, 6)

                ' A new menu day was reached. If the month also changed, the previous month's
                ' totals are saved, then the category amounts and the day count are reset.
                If strKon日 <> strJisDateBefore Then

                    If strYM <> strYMBefore Then

                        If strYMBefore <> "" Then
                            subSaveKingakuData(strYMBefore, intKonCnt)
                        End If

                        Call pro_clsPrintFunc.subClearShnKsiValue(pri_ListShnKsi)
                        intKonCnt = 0

                        strYMBefore = strYM
                    End If

                    ' Counts distinct menu days per month, not rows. For example, rows dated 0401,
                    ' 0401 and 0402 give a count of 2.
                    intKonCnt += 1
                    strJisDateBefore = strKon日
                End If

                '商品毎に処理
                Dim srtShnKey As srtShnKey = fncCreateShnKey(dtmRow)

                '';納品量にエラーが発生する対応）
                Dim decKingaku As Decimal =
                    Decimal.Parse(dtmRow.Item("納品量")) * Decimal.Parse(dtmRow.Item("単価"))

                '[Ver2.0.0.0M] 端数処理追加
                decKingaku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decKingaku, 2)

                'ファイル上の消費税額の金額を使用し消費税分を加算する対応 20120914 from
                Dim decTax As Decimal = 0
                ' Tax is added only for rows whose tax class equals soto_tax. It is computed from
                ' the rounded amount with the kirisute mode at 2 places, using the row's tax-rate
                ' class.
                If dtmRow.Item("課税区分") = clsEnum.e_tax_kbn.soto_tax Then
                    decTax = pro_clsPrintFunc.fncGetTax(decKingaku, clsEnum.e_hasu_mode.kirisute, 2, Integer.Parse(dtmRow.Item("消費税率区分")))    '[Ver2.0.0.0M]
                End If
                decKingaku += decTax
                'ファイル上の消費税額の金額を使用し消費税分を加算する対応 20120914 to

                '金額集計
                Dim intShnKsiCd As Integer = Integer.Parse(dtmRow.Item("支払分類コード"))
                Dim intShnKsiSort As Integer = 0

                '支払分類毎の金額を集計
                Call pro_clsPrintFunc.subCalcKingaku(pri_ListShnKsi, srtShnKey, decKingaku, _
                                                        intShnKsiCd, intShnKsiSort)

                ' When the progress update returns False, the method ends at once. The open month
                ' is then not saved and nothing is written to the list.
                If Not fncPrgrsBarCountUp() Then Exit Sub

            Next

            ' An empty previous date means no rows were read, so no month is saved. The list is
            ' still output, with headers and zero totals.
            If strJisDateBefore <> "" Then
                subSaveKingakuData(strYMBefore, intKonCnt)
            End If
            Call subOutputData()

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>
    ''' The per-meal average of prm_decTotal over all counted meals, rounded to 2 places. Example:
    ''' 10000 over 30 meals gives 333.333..., shown as 333.33. When no meals were counted the
    ''' average is shown as zero.
    ''' </summary>
    Private Function fncGetPerKonHyj(ByVal prm_decTotal As Decimal) As Decimal
        Dim decPerKon As Decimal = 0
        If pri_intAllKonCnt <> 0 Then decPerKon = prm_decTotal / pri_intAllKonCnt
        Return pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decPerKon, 2)
    End Function

    '
    'Function   :   金額データ保存
    'Arg        :   
    '
    Private Sub subSaveKingakuData(ByVal prm_strKonYM As String, ByVal prm_intKonCnt As Integer)

        Try

            ' Holds one amount per category in range, in the same order as the printed rows.
            Dim decKingaku(pri_intOutputCnt - 1) As Decimal '支払分類の集計額
            Dim intCnt As Integer = 0
            ' Only months that have a column count towards the totals.
            Dim blnHasCol As Boolean = pri_strListYM.Contains(prm_strKonYM)

            ' Scans every category in list order and keeps only codes within the requested range.
            ' intCnt becomes the row position, which relies on that number matching
            ' pri_intOutputCnt.
            For intCntSrch As Integer = 0 To pri_intShnKsiAllCnt - 1

                '支払分類
                Dim intShnKsiCd As Integer = pri_intShnKsiCdList(intCntSrch)

                '範囲内にある場合
                If intShnKsiCd >= pri_srtCdtn.srtShriBunCd.intS And intShnKsiCd <= pri_srtCdtn.srtShriBunCd.intE Then

                    ' Looks up the accumulated month values for this code in the Hashtable.
                    Dim srtShnKsi As srtShnKsi = pri_ListShnKsi(intShnKsiCd)

                    ' The category structures are captured only while no month has been saved yet,
                    ' which fixes the row names from the first month.
                    If pri_ListKingaku.Count = 0 Then
                        pri_srtListShnKsi(intCnt) = srtShnKsi '支払分類は献立に関係なく一緒なので１件目で取得
                    End If

                    decKingaku(intCnt) = srtShnKsi.decTotal

                    ' This is the running total per category over the saved months that have a
                    ' column, printed in the total column.
                    If blnHasCol Then
                        pri_decListKingakuTotal(intCnt) += srtShnKsi.decTotal
                    End If

                    intCnt += 1

                End If

            Next

            ' Every saved month is stored, including months beyond the twelve columns. Those
            ' months are kept here but never printed or totalled.
            pri_ListKingaku.Add(decKingaku)
            pri_ListKonYM.Add(prm_strKonYM)
            pri_ListKonCnt.Add(prm_intKonCnt)

            ' This is the sum of meals over all months that have a column and the divisor of
            ' every per-meal average.
            If blnHasCol Then
                pri_intAllKonCnt += prm_intKonCnt
            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    '
    'Function   :   　集計した支払分類のデータを出力
    'Arg        :   
    '
    Private Sub subOutputData()

        Try

            ' The order matters. subSetListData advances pro_intRowCnt past the last category row,
            ' and subSetListFooter writes the total row at that position.
            Call subSetListHeader()
            Call subSetListData()
            Call subSetListFooter()

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    Private Sub subSetListHeader()

        Try

            '月
            Dim intRow As Integer = c_list_col.month_start
            Dim strMonth As String
            Dim intNum As Integer

            For Each strYM As String In pri_strListYM
                intNum = 0
                ' A month column with no saved data shows a count of 0.
                If pri_ListKonYM.Contains(strYM) Then
                    Dim intIndex As Integer = pri_ListKonYM.IndexOf(strYM)
                    intNum = pri_ListKonCnt.Item(intIndex)
                End If

                '月
                Dim intCol As Integer = c_list.row_start_header_m
                ' Parsing the month drops its leading zero. For example, "202304" prints as "4月",
                ' with "(20回)" below it for 20 menu days.
                strMonth = Integer.Parse(strYM.Substring(4, 2)) & "月"
                Call subDataItemSet(intRow, intCol, strMonth)

                intCol = c_list.row_start_header_m + 1
                strMonth = "(" & intNum & "回)"
                Call subDataItemSet(intRow, intCol, strMonth)
                intRow += 1

            Next

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    Private Sub subSetListData()

        Try

            Dim decPerKonHyj As Decimal
            Dim intStartCol As Integer = c_list_col.sum_start

            '表示行単位でループ
            For intRow As Integer = 0 To pri_intOutputCnt - 1

                ' Row intRow of every saved amount array matches this structure, because both were
                ' filled in the same category order.
                Dim srtShnKsi As srtShnKsi = pri_srtListShnKsi(intRow)
                Dim intCol As Integer = c_list_col.shri_bun_nm
                Dim decTT As Decimal

                '支払分類名（列数同じため１列目ついでに設定）
                Call subDataItemSet(intCol, pro_intRowCnt, srtShnKsi.strNm)

                ' Month amounts start at column 2, one column per entry in pri_strListYM. Months
                ' without data leave the cell empty, but the column still advances, so later
                ' months stay aligned with their header.
                intCol = 2

                '月毎の金額
                For Each strYM As String In pri_strListYM

                    If pri_ListKonYM.Contains(strYM) Then

                        Dim intIndex As Integer = pri_ListKonYM.IndexOf(strYM)
                        Dim decKingaku() As Decimal = pri_ListKingaku(intIndex)
                        decTT = decKingaku(intRow)
                        Call subDataItemSet(intCol, pro_intRowCnt, decTT)

                    End If

                    intCol += 1

                Next


                intCol = intStartCol
                '出力
                Dim decKingakuTotal As Decimal = pri_decListKingakuTotal(intRow)

                Call subDataItemSet(intCol, pro_intRowCnt, decKingakuTotal)

                '１食平均
                intCol = intStartCol + 2

                decPerKonHyj = fncGetPerKonHyj(decKingakuTotal)

                Call subDataItemSet(intCol, pro_intRowCnt, decPerKonHyj)

                pro_intRowCnt += 1  '行進める
            Next

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    Private Sub subSetListFooter()

        Try

            ' The total row sits directly below the last category row, because subSetListData has
            ' already advanced pro_intRowCnt.
            Dim intRow As Integer = pro_intRowCnt
            Dim decPerKonHyj As Decimal
            Dim decTotal As Decimal = 0
            Dim intStartCol As Integer = c_list_col.sum_start

            Dim strShriBunNm As String

            strShriBunNm = "合計"

            Dim intCol As Integer = 1

            'タイトル
            Call subDataItemSet(intCol, intRow, strShriBunNm)

            '月毎の金額
            intCol = 2

            For Each strYM As String In pri_strListYM

                If pri_ListKonYM.Contains(strYM) Then
                    Dim intIndex As Integer = pri_ListKonYM.IndexOf(strYM)
                    Dim decKingaku() As Decimal = pri_ListKingaku(intIndex)

                    Dim decSumKin As Decimal = 0

                    ' Sums every category for the month into one footer cell and adds it to the
                    ' grand total.
                    For intCnt As Integer = 0 To pri_intOutputCnt - 1
                        decSumKin += decKingaku(intCnt)
                    Next

                    Call subDataItemSet(intCol, intRow, decSumKin)
                    decTotal += decSumKin
                End If
                intCol += 1
            Next

            '金額計[3]
            intCol = intStartCol
            ' For example, month totals of 1000 and 2000 over 50 menu days give a grand total of
            ' 3000 and a per-meal average of 60.00.
            Call subDataItemSet(intCol, intRow, decTotal)


            '１食平均
            intCol = intStartCol + 2

            decPerKonHyj = fncGetPerKonHyj(decTotal)

            ' pro_intRowCnt still equals intRow here, so the average lands on the total row.
            Call subDataItemSet(intCol, pro_intRowCnt, decPerKonHyj)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

End Class
