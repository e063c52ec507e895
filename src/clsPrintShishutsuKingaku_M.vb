''' <summary>
''' Builds a monthly report of spending per payment category, with one column per menu date, for one
''' school, branch and month. subSetCondition must run first, because every later step reads the
''' month range and the code range it stores. fncOvrInitBefore then counts the served days and the
''' categories in range, and sizes the arrays from those counts. subOvrPageFormat widens or
''' lengthens the template to fit them. subOvrDataSet walks the rows, which must be grouped by menu
''' date, and adds each row's taxed amount to a per-category Hashtable. At every date change it
''' saves a snapshot through subSaveKingakuData, then writes the date header, one row per category
''' and a totals row through subOutputData.
''' </summary>
Public Class clsPrintShishutsuKingaku_M
    Inherits clsBasePrint

    ''' <summary>条件</summary>
    Private Structure srtCdtn
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public strDate As String
        ''' <summary>
        ''' Whole-month range in yyyyMMdd form, from day 01 to the month's last day, filled by
        ''' subSetCondition.
        ''' </summary>
        Public srtDate As CdtnSub_RangeDt
        ''' <summary>
        ''' Inclusive range of payment category codes; only codes inside it are printed.
        ''' </summary>
        Public srtShriBunCd As CdtnSub_RangeNo
    End Structure
    ''' <summary>
    ''' Served days in the month from fncGetKonCnt. It decides how many day columns are added beyond
    ''' 22, and it is the divisor for every average.
    ''' </summary>
    Private pri_intOutputDayCnt As Integer
    ''' <summary>
    ''' Number of payment categories inside the code range. It sizes the per-day arrays, the totals
    ''' and the list of category structures, and it sets how many rows are printed.
    ''' </summary>
    Private pri_intOutputCnt As Integer
    ''' <summary>
    ''' Number of entries in pri_intShnKsiCdList that subSaveKingakuData scans each time it saves a
    ''' date.
    ''' </summary>
    Private pri_intShnKsiAllCnt As Integer
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Category codes in the order returned by fncGetSihiBunInfo; that order becomes the printed
    ''' row order.
    ''' </summary>
    Private pri_intShnKsiCdList() As Integer
    ''' <summary>
    ''' Maps a payment category code to its srtShnKsi running total for the current date; it is
    ''' cleared at every date change.
    ''' </summary>
    Private pri_ListShnKsi As New Hashtable

    Private Enum c_list
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 7
        ''' <summary>
        ''' Number of category rows the template holds; subOvrPageFormat inserts one row per
        ''' category beyond this.
        ''' </summary>
        row_max = 32

        ''' <summary>
        ''' Number of day columns the template holds; sum_start 24 equals day_start 2 plus these 22
        ''' columns.
        ''' </summary>
        day_max = 22
    End Enum
    Protected Enum c_list_col
        shri_bun_nm = 1
        day_start = 2
        sum_start = 24
    End Enum

    ''' <summary>
    ''' Day numbers of the dates saved, in the order saved; kept parallel to pri_ListKingaku.
    ''' </summary>
    Private pri_ListKonDate As New ArrayList
    ''' <summary>
    ''' One Decimal array per saved date, indexed like pri_srtListShnKsi, holding each category's
    ''' amount for that date.
    ''' </summary>
    Private pri_ListKingaku As New ArrayList
    ''' <summary>
    ''' Month total per category, built up across all saved dates.
    ''' </summary>
    Private pri_decListKingakuTotal() As Decimal
    ''' <summary>
    ''' Category structures captured on the first save only, used for the row names.
    ''' </summary>
    Private pri_srtListShnKsi() As srtShnKsi

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' 検索条件のセット
    ''' </summary>
    ''' <param name="prm_intSchoolNo">検索条件：学校コード</param>
    ''' <param name="prm_strSchoolNm">検索条件：学校名</param>
    ''' <param name="prm_intEdaNo">検索条件：枝番コード</param>
    ''' <param name="prm_strEdaNm">検索条件：枝番名</param>
    ''' <param name="prm_strDate">検索条件：日付開始</param>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String,
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String,
                               ByVal prm_strDate As String,
                               ByVal prm_intShriBunCdS As Integer, ByVal prm_intShriBunCdE As Integer)
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm

        pri_srtCdtn.strDate = prm_strDate
        ' The month arrives as yyyyMM, so appending "01" gives the first day in the same yyyyMMdd
        ' form as the end date.
        pri_srtCdtn.srtDate.strS = prm_strDate & "01"
        ' The end date is the month's last day, so the range covers exactly one calendar month.
        pri_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))

        pri_srtCdtn.srtShriBunCd.intS = prm_intShriBunCdS
        pri_srtCdtn.srtShriBunCd.intE = prm_intShriBunCdE
    End Sub


    ''' <summary>
    ''' 初期処理前処理
    ''' </summary>
    ''' <remarks>初期処理前処理</remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Dim intDummy As Integer
        Try
            ' Data rows begin at template row 7, below the header rows 5 and 6 that hold the day
            ' numbers and weekdays.
            Call subSetRowStart(CType(c_list.row_start_item, Integer))

            '該当月の提供日数の取得
            pri_intOutputDayCnt = pro_clsPrintFunc.fncGetKonCnt(pri_srtCdtn.srtSchool.intNo,
                                                                pri_srtCdtn.srtEda.intNo,
                                                                pri_srtCdtn.srtDate.strS,
                                                                pri_srtCdtn.srtDate.strE,
                                                                clsEnum.e_kon_kind.jisseki)

            '支払分類の全件数を取得
            pri_intShnKsiAllCnt = pro_clsPrintFunc.fncGetSihiBunInfo(pri_srtCdtn.srtSchool.intNo, pri_ListShnKsi, pri_intShnKsiCdList, intDummy, -1, 9999, -1)

            '出力支払分類数をカウント
            pri_intOutputCnt = pro_clsPrintFunc.funGetSihiBunCount(pri_srtCdtn.srtShriBunCd.intS, pri_srtCdtn.srtShriBunCd.intE)

            ' Arrays are sized from the in-range count, so subSaveKingakuData must find no more
            ' than pri_intOutputCnt codes inside the range, or its indexing runs out of bounds.
            ReDim pri_srtListShnKsi(pri_intOutputCnt - 1)
            ReDim pri_decListKingakuTotal(pri_intOutputCnt - 1)

            Return True
        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this method added to its route and is rethrown. Any other
            ' exception is wrapped, so callers see a single exception type with the call path.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' データテーブルの取得
    ''' </summary>
    ''' <returns>データテーブル</returns>
    ''' <remarks>データテーブルを返す</remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim strWH As String = ""

            ' Limits the rows to the chosen school, branch and month through the shared WHERE
            ' builder.
            strWH = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績食品",
                                                    pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo,
                                                    pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
            ' Keeps rows whose 個付フラグ is 0, and rows whose flag is 1 only when 個付番号 is nonzero.
            strWH &= "AND (T_献立実績食品.個付フラグ = 0 OR (T_献立実績食品.個付フラグ = 1 AND T_献立実績食品.個付番号 <> 0))" & System.Environment.NewLine

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print2_jsk, "", strWH, "", "", "", clsEnum.e_db_kind.main)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' ヘッダーアイテムのセット
    ''' </summary>
    ''' <remarks>ヘッダーの項目をセットする
    ''' </remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim row As Integer

            '***** タイトル *****
            row = 1
            Call subHeadItemSetTitle(8, row, "")

            '***** 条件 *****
            row = 3

            '日付
            Dim strMonth As String
            ' Prints the stored yyyyMM month in Japanese date form.
            strMonth = pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True)
            ' Column 3 gets the branch name and column 22 gets the school name.
            Call subHeadItemSetItem(1, row, strMonth, False)

            '学校名
            Call subHeadItemSetItem(3, row, pri_srtCdtn.srtEda.strNm, False)

            'ロゴ
            Call subHeadItemSetItem(22, row, pri_srtCdtn.srtSchool.strNm, False)
 
            '印刷日時
            Call subHeadItemSetPrintDate(25, row)

            Call subHeadItemSetOuin(20, 1, 0, 0)

            '税率注記
            Call subHeadItemSetItem(1, 40, pro_conTaxComment, False)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' ページフォーマットのカスタマイズ処理
    ''' </summary>
    '''<remarks>データ構成が明細の場合は呼び出し元で必ず実装して下さい</remarks>
    Protected Overrides Sub subOvrPageFormat()
        Try
            Dim i As Integer
            ' Inserts one copied column per served day beyond 22. For example, 25 days insert 3
            ' columns, which matches the total column moving from 24 to 27 in subOutputData.
            If pri_intOutputDayCnt > c_list.day_max Then
                For i = c_list.day_max + 1 To pri_intOutputDayCnt
                    Call subColumnInsertCopied(12, 13)
                Next
            End If

            ' Inserts one copied row per category beyond 32, counted from the data start row.
            If pri_intOutputCnt > c_list.row_max Then
                For i = c_list.row_max + 1 To pri_intOutputCnt
                    Call subRowInsertCopied(1 + fncGetRowStart, 2 + fncGetRowStart)
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks>帳票に出力するデータをセットする</remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim dt As DataTable = prm_dt
            Dim dr As DataRow
            Dim strBreak As String = ""
            Dim srtShnKey As srtShnKey
            Dim decShnKsi As Decimal
            Dim strKonDate As String
            Dim intSihi As Integer
            Dim decTax As Decimal
            Dim intEdit As Integer

            ' Relies on the rows arriving grouped by 献立日. If a date appeared in two separate runs,
            ' it would be saved twice and take two columns.
            For i As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(i)

                strKonDate = dr("献立日").ToString
                ' At a date change the previous date's totals are saved before the Hashtable is
                ' cleared, so no amounts carry over between dates.
                If strKonDate <> strBreak Then
                    If strBreak <> "" Then
                        ' 献立日 is read as yyyyMMdd, so characters 6 and 7 give the day of the
                        ' month.
                        Call subSaveKingakuData(Integer.Parse(strBreak.Substring(6, 2)))
                    End If
                    Call pro_clsPrintFunc.subClearShnKsiValue(pri_ListShnKsi)
                    strBreak = strKonDate
                End If

                srtShnKey = fncCreateShnKey(dr)
                ' The row amount is quantity times unit price, rounded to two places. For example,
                ' 2.5 × 100.12 = 250.30.
                decShnKsi = Decimal.Parse(CStr(dr("納品量"))) * Decimal.Parse(CStr(dr("単価")))
                decShnKsi = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decShnKsi, 2)

                ' Tax is added only for the soto_tax class. It is computed on the already rounded
                ' amount at the row's tax rate and cut to two places.
                decTax = 0
                If dr("課税区分") = clsEnum.e_tax_kbn.soto_tax Then
                    decTax = pro_clsPrintFunc.fncGetTax(CDbl(decShnKsi), clsEnum.e_hasu_mode.kirisute, 2, CType(Integer.Parse(CStr(dr("消費税率区分"))), clsEnum.e_tax_rate_kbn))
                End If
                decShnKsi += decTax

                intSihi = Integer.Parse(CStr(dr("支払分類コード")))
                intEdit = 0
                ' Adds the taxed amount into the Hashtable entry for this row's payment category
                ' code.
                pro_clsPrintFunc.subCalcKingaku(pri_ListShnKsi, srtShnKey, decShnKsi, intSihi, intEdit)

                ' If the progress step reports false, the method returns with no output, and the
                ' last date is not saved.
                If Not fncPrgrsBarCountUp() Then
                    Return
                End If
            Next
            ' The final date has no later date change to trigger its save, so it is saved here. An
            ' empty table saves nothing.
            If strBreak <> "" Then
                Call subSaveKingakuData(Integer.Parse(strBreak.Substring(6, 2)))
            End If

            ' Output runs only after every date is saved, because the header, rows and totals all
            ' read the saved lists.
            Call subOutputData()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Sub subSaveKingakuData(ByVal prm_intKonDay As Integer)
        Try
            ' A new array is made for each date, so the arrays already stored in pri_ListKingaku
            ' stay unchanged.
            Dim decKingaku(pri_intOutputCnt - 1) As Decimal
            Dim intDataS As Integer = 0

            ' Scans every category in code-list order and keeps only codes inside the range.
            ' intDataS therefore gives each kept code the same index on every date.
            For i As Integer = 0 To pri_intShnKsiAllCnt - 1   'データセット
                Dim intShriBunCd As Integer = pri_intShnKsiCdList(i)
                If intShriBunCd >= pri_srtCdtn.srtShriBunCd.intS And intShriBunCd <= pri_srtCdtn.srtShriBunCd.intE Then
                    Dim srtShnKsi As srtShnKsi = pri_ListShnKsi(intShriBunCd)
                    ' The category structures are captured only while no date is saved yet; later
                    ' dates reuse them for names.
                    If pri_ListKingaku.Count = 0 Then
                        pri_srtListShnKsi(intDataS) = srtShnKsi
                    End If
                    decKingaku(intDataS) = srtShnKsi.decTotal
                    ' Month totals build up here, so each date must be saved exactly once.
                    pri_decListKingakuTotal(intDataS) += srtShnKsi.decTotal
                    intDataS += 1
                End If

            Next
            ' Both lists are appended together, so index j in pri_ListKingaku matches index j in
            ' pri_ListKonDate.
            pri_ListKingaku.Add(decKingaku)
            pri_ListKonDate.Add(prm_intKonDay)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データ出力
    ''' </summary>
    '''<remarks></remarks>
    Private Sub subOutputData()
        Try
            Call subSetListHeader()
            ' The total column is 24 plus any days beyond 22. For example, 25 served days place
            ' the total at column 27 and the average at column 28.
            Dim intColSumM As Integer = 24
            If pri_intOutputDayCnt > 22 Then
                intColSumM += pri_intOutputDayCnt - 22
            End If
            Call subSetListData(intColSumM)
            Call subSetListFooter(intColSumM)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Sub subSetListHeader()
        Try
            ' The counter is passed in the argument position that subSetListData uses for the
            ' column. Each date therefore takes the next column from 2, with the day number on row
            ' 5 and the weekday on row 6.
            Dim intRowCnt As Integer = 2
            Dim intCol As Integer

            Dim strDate As String
            For Each intDay As Integer In pri_ListKonDate
                '日にち
                intCol = 5
                Call subDataItemSet(intRowCnt, intCol, intDay, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                '曜日
                intCol = 6
                ' Adds the two-digit day to the stored yyyyMM to rebuild a full yyyyMMdd date for
                ' the weekday lookup.
                strDate = pri_srtCdtn.strDate & intDay.ToString("00")
                Dim dtDate As DateTime = DateTime.ParseExact(strDate, "yyyyMMdd", Nothing)
                Dim strYoubi As String = "(" & pro_clsDate.fncGetYoubiName(dtDate, clsEnum.e_week_fmt.str1) & ")"
                Call subDataItemSet(intRowCnt, intCol, strYoubi, False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                intRowCnt += 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub


    Private Sub subSetListData(ByVal prm_intColSumM As Integer)
        Try
            Dim intCol As Integer

            Dim decTotal As Decimal
            ' Writes one report row per in-range category, in the order the categories were saved.
            For i As Integer = 0 To pri_intOutputCnt - 1
                Dim srtShnKsi As srtShnKsi = pri_srtListShnKsi(i)
                '支払分類名
                intCol = 1
                Call subDataItemSet(intCol, pro_intRowCnt, srtShnKsi.strNm, False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))


                '金額
                intCol = 2
                Dim decKingaku() As Decimal
                Dim decVal As Decimal
                ' Reads every saved array in pri_ListKingaku by position, matching the date
                ' headers written from pri_ListKonDate.
                For j As Integer = 0 To pri_ListKingaku.Count - 1

                    decKingaku = pri_ListKingaku(j)
                    ' Index i picks this category's amount from each date's array, so the columns
                    ' from 2 follow the saved date order.
                    decVal = decKingaku(i)
                    Call subDataItemSet(intCol, pro_intRowCnt, decVal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))
                    intCol += 1

                Next

                ' Total and average go at the computed columns, not right after the last date, so
                ' they line up even when fewer dates than served days have data.
                intCol = prm_intColSumM
                decTotal = pri_decListKingakuTotal(i)
                Call subDataItemSet(intCol, pro_intRowCnt, decTotal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                intCol = prm_intColSumM + 1
                ' The average divides by served days, not by the dates found. For example, 1000
                ' over 20 days gives 50.00. Zero served days raises DivideByZeroException, which
                ' is wrapped like any other error.
                Dim decVal2 As Decimal = decTotal / pri_intOutputDayCnt
                decVal = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decVal2, 2)
                Call subDataItemSet(intCol, pro_intRowCnt, decVal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                ' The shared row counter moves down one per category, so the footer lands right
                ' below the last category.
                pro_intRowCnt += 1
            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Sub subSetListFooter(ByVal prm_intColSumM As Integer)
        Try
            Dim intCol As Integer
            ' The footer uses the row just after the last category row written by subSetListData.
            Dim intRowCnt As Integer = pro_intRowCnt

            Dim decTotalNas As Decimal
            Dim decTotal As Decimal = 0
            Dim decVal As Decimal
            intCol = 1
            Call subDataItemSet(intCol, intRowCnt, "合計", False, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor), CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            Dim decKingaku() As Decimal
            intCol = 2
            ' Each date's column total is the sum of its array across all in-range categories.
            For i As Integer = 0 To pri_ListKingaku.Count - 1
                decTotalNas = 0
                decKingaku = pri_ListKingaku(i)
                For j As Integer = 0 To pri_intOutputCnt - 1
                    decTotalNas += decKingaku(j)
                Next

                Call subDataItemSet(intCol, intRowCnt, decTotalNas, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

                decTotal += decTotalNas
                intCol += 1
            Next

            ' The grand total is the sum of the per-date totals, so it equals the sum of the
            ' category month totals.
            intCol = prm_intColSumM
            Call subDataItemSet(intCol, intRowCnt, decTotal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

            intCol = prm_intColSumM + 1
            ' Like the row averages, the grand average divides by served days and is rounded to
            ' two places.
            Dim decVal1 As Decimal = decTotal / pri_intOutputDayCnt
            decVal = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decVal1, 2)
            ' pro_intRowCnt is unchanged since intRowCnt was taken from it, so the average stays
            ' on the totals row.
            Call subDataItemSet(intCol, pro_intRowCnt, decVal, CType(&H70000000, AdvanceSoftware.VBReport7.xlColor))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

End Class
