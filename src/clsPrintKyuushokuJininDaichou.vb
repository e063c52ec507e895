''' <summary>
''' Builds a one-month sheet of per-grade daily meal headcounts for one facility and branch.
''' subSetCondition stores the month, facility, branch and planned-or-actual kind, and
''' fncOvrInitBefore loads the facility's grade list. fncOvrGetDataTable fetches one row per menu
''' day, and subOvrDataSet writes the grade names, then one column per day, then the monthly totals.
''' Per-grade counts come from fncGetShsInfo, which sums class entries by grade number and adds the
''' facility total and two milk counts under keys 0, -1 and -2. Each method appends its type and
''' method name to a clsShard.ThrowException passing through it, or wraps any other exception in
''' one.
''' </summary>
Public Class clsPrintKyuushokuJininDaichou
    Inherits clsBasePrint
    ''' <summary>
    ''' Sheet rows of the layout; grade lines start at row_start_item, which matches the literal 7
    ''' used in subSetListData and subSetListDataSum.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 7
        row_start_footer_m = 20
        row_start_footer = 22
    End Enum
    ''' <summary>
    ''' Grade names go in column 1 and day columns start at 2, so a 31-day month fills up to column
    ''' 32, just left of the total column 33.
    ''' </summary>
    Protected Enum c_list_col As Integer
        gakunen = 1
        shs_start = 2
        sum = 33
    End Enum
    ''' <summary>
    ''' Upper limit on how many grade rows subSetListDataSum writes into the total column.
    ''' </summary>
    Private Const pri_conGakunenMax As Integer = 13

    Private pri_intKonDayCnt As Integer = 0 '献立日数
    Private pri_srtCdtn As srtCdtn
    Private Structure srtCdtn
        Dim srtSchool As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim strDate As String
        Dim srtDate As CdtnSub_RangeDt
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
    End Structure
    ''' <summary>
    ''' Parallel lists filled by subGetGakunennInfo: the nth number and the nth name belong to the
    ''' same grade, and list order sets the row order on the sheet.
    ''' </summary>
    Private pri_ListGakunenNo As New ArrayList
    Private pri_ListGakunenNm As New ArrayList
    ''' <summary>
    ''' Bound 15 gives slots 0 to 15: slot 0 holds the facility total, 1 to 13 the grades by list
    ''' position, 14 milk_only and 15 milk_not. Totals for the whole month build up here.
    ''' </summary>
    Private pri_ListShsSum(pri_conGakunenMax + 2) As Long
    ''' <summary>
    ''' Same layout as pri_ListShsSum, but cleared before each menu day, so it holds only the
    ''' current day's counts.
    ''' </summary>
    Private pri_ListShsDay(pri_conGakunenMax + 2) As Long

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub
    ''' <summary>
    ''' prm_strDate is a year-month; appending "01" gives the first day, and fncGetMonthLastDay
    ''' gives the last day as yyyyMMdd. These two bound the data query. Must be called before
    ''' printing, because every query and header reads pri_srtCdtn.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDate As String, _
                               ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String)
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.strDate = prm_strDate
        pri_srtCdtn.srtDate.strS = prm_strDate & "01"
        pri_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd")
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' Row 7 as the start makes the grade names written by subSetListRowHeader line up with
            ' the counts that subSetListData writes from the hard-coded row 7.
            subSetRowStart(c_list.row_start_item)

            subGetGakunennInfo()
            Return True
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Private Sub subGetGakunennInfo()
        Try
            Dim strWhere As String = ""

            strWhere = "施設番号 = {0} " & Environment.NewLine
            strWhere = String.Format(strWhere, _
                                     pri_srtCdtn.srtSchool.intNo)

            ' The grade/class master is filtered by facility number only, so every grade of the
            ' facility is listed whatever the branch.
            Using dtRslt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gakunen_cls, "", strWhere)
                ' With no grades the sheet has no rows, so a message is shown and UserException
                ' ends the print.
                If dtRslt.Rows.Count = 0 Then
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pro_form.Text, _
                                                  "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, _
                                                  "学年クラスマスタ", False)
                    Throw New UserException("")
                End If

                ' Only consecutive duplicates are collapsed: rows with grades 1,1,2,2,3 give
                ' [1,2,3], so this relies on rows arriving grouped by grade number. Starting at -1
                ' means the first row is always added unless its grade number is -1.
                Dim intGakunenNoPrv As Integer = -1
                For intRow As Integer = 0 To dtRslt.Rows.Count - 1
                    With dtRslt.Rows(intRow)
                        Dim intGakunenNo As Integer = Integer.Parse(CStr(.Item("学年番号")))
                        If intGakunenNoPrv <> intGakunenNo Then
                            ' Appends to the class-level lists; nothing here clears them first.
                            pri_ListGakunenNo.Add(intGakunenNo)
                            pri_ListGakunenNm.Add(.Item("学年名").ToString)
                            intGakunenNoPrv = intGakunenNo
                        End If
                    End With
                Next
            End Using
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim intPrCd As clsEnum.e_data_kind
            Dim strTbl As String = ""
            Dim strWhere As String = ""
            ' Only jisseki selects the actual-menu table and print kind; every other kind uses the
            ' planned-menu ones.
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                intPrCd = clsEnum.e_data_kind.p_Print4_jsk
                strTbl = "T_献立実績"
            Else
                intPrCd = clsEnum.e_data_kind.p_Print4_yti
                strTbl = "T_献立予定"
            End If

            ' Limits rows to this facility, this branch and the month's first-to-last-day range.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere(strTbl, _
                                                       pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, _
                                                       pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
            Return pro_clsDb.fncGetTblData(intPrCd, "", strWhere)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intXRow As Integer = 1
            ' Title at column 11, row 1; the month in Japanese date form goes on row 2.
            subHeadItemSetTitle(11, intXRow)

            intXRow = 2
            subHeadItemSetItem(1, intXRow, pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True))

            intXRow = 3
            subHeadItemSetItem(1, intXRow, pri_srtCdtn.strKonKindNm)
            ' Row 3 holds the kind name in column 1, the branch in column 3, the facility in
            ' column 30 and the print date in column 33.
            subHeadItemSetItem(3, intXRow, pri_srtCdtn.srtEda.strNm)
            subHeadItemSetItem(30, intXRow, pri_srtCdtn.srtSchool.strNm)

            subHeadItemSetPrintDate(33, intXRow)

            subHeadItemSetOuin(26, 1, 4)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            ' Order matters: the footer prints the day count and totals that subSetListData_Eda
            ' fills in.
            subSetListRowHeader()

            subSetListData_Eda(prm_dt)

            subSetListRowFooter()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub subSetListData_Eda(ByVal prm_dt As DataTable)
        Try
            ' Each menu-day row moves one column right from column 2, so 20 rows fill columns 2 to
            ' 21.
            Dim intCol As Integer = 2
            Dim strKonDate As String
            For intRow As Integer = 0 To prm_dt.Rows.Count - 1
                Dim srtData As DataRow = prm_dt.Rows(intRow)
                strKonDate = srtData.Item("献立日").ToString
                For intIdx As Integer = 0 To pri_ListShsDay.Length - 1
                    pri_ListShsDay(intIdx) = 0
                Next

                subSetListHeader(intCol, strKonDate)
                subSetListData(intCol, strKonDate, pri_srtCdtn.srtEda.intNo)

                intCol = intCol + 1

                ' On a false return the loop stops early and pri_intKonDayCnt is not set. The
                ' footer still runs afterwards with the totals of the days written so far.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next
            ' One data row is one menu day, so the row count is the day count printed by the
            ' footer.
            pri_intKonDayCnt = prm_dt.Rows.Count
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub subSetListRowHeader()
        Try
            Dim intCol As Integer = 1
            ' Names go down column 1 from the row start set in fncOvrInitBefore, one row per grade
            ' in list order.
            Dim intRow As Integer = fncGetRowStart()
            For Each strTxt As String In pri_ListGakunenNm
                subDataItemSet(intCol, intRow, strTxt)
                intRow = intRow + 1
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub subSetListHeader(ByVal prm_intCol As Integer, ByVal prm_strKonDate As String)
        Try
            ' Characters 7-8 of the yyyyMMdd string give the day: a date ending in "09" gives 9.
            ' ParseExact throws unless the string is exactly yyyyMMdd, and the catch below then
            ' wraps it.
            Dim intDay As Integer = Integer.Parse(prm_strKonDate.Substring(6, 2))
            Dim dtDay As Date = Date.ParseExact(prm_strKonDate, "yyyyMMdd", Nothing)
            Dim strWeek As String = pro_clsDate.fncGetYoubiName(dtDay, clsEnum.e_week_fmt.kakko)

            ' The day number goes on row 5 and the bracketed weekday name on row 6 of this day's
            ' column.
            Dim intRow As Integer = c_list.row_start_header_m
            subDataItemSet(prm_intCol, intRow, intDay)

            intRow = 6
            subDataItemSet(prm_intCol, intRow, strWeek)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub subSetListData(ByVal prm_intCol As Integer, ByVal prm_strKonDate As String, ByVal prm_intEdaNo As Integer)
        Try
            Dim shsData As Hashtable = fncGetShsInfo(prm_strKonDate, prm_intEdaNo)

            ' intCol is passed in the row position, so the nth grade in the list lands on row 6+n.
            Dim intCol As Integer = 7
            Dim intColIdx As Integer = 1
            For Each intGakunen As Integer In pri_ListGakunenNo
                Dim intData As Integer = 0
                ' A grade with no entries that day prints 0 and adds 0 to the totals.
                If shsData.ContainsKey(intGakunen) Then
                    intData = Integer.Parse(CStr(shsData(intGakunen)))
                End If
                subDataItemSet(prm_intCol, intCol, intData)
                intCol = intCol + 1

                ' The total slot follows list position, not grade number: with grades [1,3], grade
                ' 3 adds into slot 2.
                subShsSumAdd(intColIdx, intData)
                intColIdx = intColIdx + 1
            Next

            intCol = 20
            ' Keys 0, -1 and -2 are always added by fncGetShsInfo, so they are read without
            ' ContainsKey. Rows 20, 22 and 23 use total slots 0, 14 and 15, matching
            ' subSetListDataSum.
            Dim shsDataV As Integer = Integer.Parse(CStr(shsData(0)))
            subDataItemSet(prm_intCol, intCol, shsDataV)
            subShsSumAdd(0, shsDataV)

            intCol = 22
            shsDataV = Integer.Parse(CStr(shsData(-1)))
            subDataItemSet(prm_intCol, intCol, shsDataV)
            subShsSumAdd(14, shsDataV)

            intCol = 23
            shsDataV = Integer.Parse(CStr(shsData(-2)))
            subDataItemSet(prm_intCol, intCol, shsDataV)
            subShsSumAdd(15, shsDataV)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub subShsSumAdd(ByVal prm_intIdx As Integer, ByVal prm_intShs As Integer)
        Try
            ' Each count goes into both the month total and the current day's total.
            pri_ListShsSum(prm_intIdx) = pri_ListShsSum(prm_intIdx) + prm_intShs
            pri_ListShsDay(prm_intIdx) = pri_ListShsDay(prm_intIdx) + prm_intShs
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Function fncGetShsInfo(ByVal prm_strKonDate As String, ByVal prm_intEdaNo As Integer) As Hashtable
        Try
            Dim shsInfo As New Hashtable

            Dim aryShs() As clsShard.srtShs = pro_clsCom.fncGetShs(pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, prm_intEdaNo, prm_strKonDate, pri_srtCdtn.intKonKind)
            For intIdx As Integer = 1 To aryShs.Length - 1 'index 0 は施設合計なので除外
                With aryShs(intIdx)
                    ' Excluding grade numbers below 1 also keeps keys 0, -1 and -2 free for the
                    ' summary values added below.
                    If .gakunen_no < 1 Then
                        '学年番号が1未満は集計に含めない
                    ElseIf Not shsInfo.ContainsKey(.gakunen_no) Then
                        shsInfo.Add(.gakunen_no, .jitu_nin)
                    Else
                        Dim intKodomoNin As Integer = Integer.Parse(CStr(shsInfo(.gakunen_no)))
                        intKodomoNin = intKodomoNin + .jitu_nin
                        shsInfo(.gakunen_no) = intKodomoNin
                    End If
                End With
            Next
            ' aryShs must have at least one element; an empty array makes this access throw, and
            ' the exception is wrapped. Element 0 supplies the facility total and both milk
            ' counts.
            With aryShs(0)
                shsInfo.Add(0, .jitu_nin)
                shsInfo.Add(-1, .milk_only)
                shsInfo.Add(-2, .milk_not)
            End With
            Return shsInfo
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    Private Sub subSetListRowFooter()
        Try
            Dim intRow As Integer = 3
            ' The number of menu days goes in column 9, row 3, in the header area.
            subDataItemSet(9, intRow, pri_intKonDayCnt)

            ' Monthly totals go in column 33, to the right of the day columns.
            subSetListDataSum(c_list_col.sum, pri_ListShsSum)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub subSetListDataSum(ByVal prm_intCol As Integer, ByVal prm_ListShs() As Long)
        Try
            Dim intRow As Integer = 7
            Dim intIdx As Integer = 1
            ' Stops at the grade count or 13, whichever is smaller: 5 grades write slots 1 to 5
            ' into rows 7 to 11.
            While intIdx <= pri_ListGakunenNo.Count AndAlso intIdx <= pri_conGakunenMax
                subDataItemSet(prm_intCol, intRow, prm_ListShs(intIdx))
                intRow = intRow + 1
                intIdx = intIdx + 1
            End While

            ' Rows 20, 22 and 23 sit at fixed positions after the grade rows, whatever the number
            ' of grades.
            intRow = 20
            subDataItemSet(prm_intCol, intRow, prm_ListShs(0))

            intRow = 22
            subDataItemSet(prm_intCol, intRow, prm_ListShs(14))

            intRow = 23
            subDataItemSet(prm_intCol, intRow, prm_ListShs(15))
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
