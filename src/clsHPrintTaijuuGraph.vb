''' <summary>
''' Prints a weight history report with one page per resident: up to twelve dated weights, the
''' percentage change between the first and last recorded weight, and a line graph of those weights.
''' subSetCondition must run before the header and data steps, because they read its facility, month
''' range, building, room, person code and graph bounds. fncOvrGetDataTable takes the person lookup
''' and each person's rows from fncGetKojinSokutei and builds a table with fixed columns, keeping
''' only residents whose current building and room match the condition. subOvrHeadItemSet writes the
''' shared header. subOvrDataSet lays out each table row on its own page and fills two arrays of
''' dates and weights, which subOutputGraph passes to uscGraphImgLine to draw the image placed on
''' the sheet.
''' </summary>
Public Class clsHPrintTaijuuGraph
    Inherits clsBasePrint

    Protected pro_clsHPrintFunc As clsHPrintFunc

    Private Const pri_KyusyokuFlg_Ari As Integer = 1
    Private Const pri_KyusyokuFlg_Nashi As Integer = 0

    Private Const pri_TopBottom_interval As Integer = 3

	Private Const conImgFileNm As String = "TSS_TAIJU.bmp"

    Private Const conLabelText As String = "検診値推移グラフ(体重)"
    Private Const conLabelUnit As Integer = 20
    Private Const conMajorUnit As Integer = 20
    Private Const conFont As String = "ＭＳ ゴシック"
	Private Const conFontSize As Integer = 36

	Private Const consYLabelCol As Integer = 2
	Private Const consYLabelRow As Integer = 11
	Private Const consYLabelSize As Double = 8
	Private Const consYLabelFont As Integer = 12
	Private Const consYLabelOffsetX As Integer = 20
	Private Const consYLabelOffsetY As Integer = 0
    Private Const conGraphMax As Decimal = 120
    Private Const conGraphMin As Decimal = 0.0

	''' <summary>
	''' Column positions, passed as the first argument to the header and item writers, for the
	''' header items and for the name, building and room line written for each person.
	''' </summary>
	Private Enum c_header_col

		'タイトル
		title = 4

		shisetsu = 1
		shimei = 1
		tou = 4
		heya = 6
		date_YM = 9
		print_date = 13

		ouin = 11
		ouin_offset_x = 14
	End Enum

	''' <summary>
	''' Print conditions set by subSetCondition. Only the first element of intKojinCd reaches the
	''' person lookup, and decGraphMin and decGraphMax become the graph's axis bounds.
	''' </summary>
	Protected pro_srtCdtn As srtCdtn
    Protected Structure srtCdtn
        Public srtShisetsu As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        Public intTouNo As Integer
        Public intHeyaNo As Integer
        Public intKojinCd() As Integer
        Public decGraphMax As Decimal
        Public decGraphMin As Decimal
    End Structure

    ''' <summary>
    ''' Sheet positions for the detail area: dates on row_start_item (row 5), weights on the row
    ''' below it (row 6), and the change percentage on row 7. col_max - 2 = 11 is the upper bound of
    ''' the graph arrays, which gives indices 0 to 11 for the twelve slots.
    ''' </summary>
    Protected Enum c_list
		row_start_header = 2
		row_start_item = 5
		row_start_zougenritu = 7
		row_max = 3

		col_start_item = 2
		col_max = 13
	End Enum

	
    Private pri_hstYMtoIdx As New Hashtable
    ''' <summary>
    ''' Graph series for one person, rebuilt by subOvrDataSet for each row and read by
    ''' subOutputGraph; index k holds slot k+1 of the row.
    ''' </summary>
    Private pri_strGraph_Date() As String
    Private pri_dblGraph_Taiju() As Decimal
    Private pri_strFileNmList As String

    Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        ' The helper is built with this instance only after the base constructor has taken the
        ' form.
        Me.pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' strS and strE are year-month strings: the data step appends "01" to strS, and the
    ''' measurement query compares both with the first six characters of the date. The array is
    ''' stored by reference, so later changes to the caller's array show through.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String, ByVal prm_intTouNo As Integer, ByVal prm_intHeyaNo As Integer, ByVal prm_intKojinCd() As Integer, ByVal prm_decGraphMin As Decimal, ByVal prm_decGraphMax As Decimal)

        Me.pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        Me.pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        Me.pro_srtCdtn.srtDate.strS = prm_strDateS
        Me.pro_srtCdtn.srtDate.strE = prm_strDateE
        Me.pro_srtCdtn.intTouNo = prm_intTouNo
        Me.pro_srtCdtn.intHeyaNo = prm_intHeyaNo
        Me.pro_srtCdtn.intKojinCd = prm_intKojinCd
        Me.pro_srtCdtn.decGraphMin = prm_decGraphMin
        Me.pro_srtCdtn.decGraphMax = prm_decGraphMax

    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try

            ' Detail output starts at row_start_item, row 5, the same row subOvrDataSet uses for
            ' dates.
            Me.subSetRowStart(c_list.row_start_item)
            Return True

        Catch ex As ComCalLib.clsShard.ThrowException
            ' A library exception gets this class and method added to its route and is rethrown,
            ' so the route lists each method it passed through; the other methods here follow the
            ' same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with this method as its origin, so callers only see
            ' the library exception type.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try


            Dim r_dt As New DataTable
            Dim row As DataRow = Nothing

            Dim blnPrt As Boolean = False

            Dim dt_Kojin As New DataTable
            Dim strDateFrom As String
            Dim strDateTo As String
            strDateFrom = Me.pro_srtCdtn.srtDate.strS & "01"
            ' strS plus "01" is the first day of the start month, and fncGetMonthLastDay gives the
            ' last day of the end month in yyyyMMdd, so the whole end month is included.
            strDateTo = Me.pro_clsDate.fncGetMonthLastDay(Me.pro_srtCdtn.srtDate.strE, clsEnum.e_date_type.text, "yyyyMMdd")
            ' People of the condition's facility over that day range, filtered by the first person
            ' code only.
            dt_Kojin = pro_clsCom.fncGetKojinDt(Me.pro_srtCdtn.srtShisetsu.intNo, strDateFrom, False, True, True, -1, pro_srtCdtn.intKojinCd(0), "", "", 0, 0, 0, 0, 1, strDateTo, False, False)

            ' When no person is found, the returned table has no columns at all.
            If dt_Kojin.Rows.Count > 0 Then

                Dim cnt As Integer

                '固定列名
                r_dt.Columns.Add("氏名", GetType(String))
                r_dt.Columns.Add("棟名", GetType(String))
                r_dt.Columns.Add("部屋名", GetType(String))

                ' Twelve date and weight column pairs with suffixes 1 to 12 hold a person's
                ' measurements in query order; subOvrDataSet reads the same names.
                For cnt = 1 To 12 Step 1
                    r_dt.Columns.Add("年月日" & cnt.ToString, GetType(String))
                    r_dt.Columns.Add("体重" & cnt.ToString, GetType(Decimal))
                Next

                '明細行作成
                For i_m As Integer = 0 To dt_Kojin.Rows.Count - 1 Step 1

                    Dim dt_Sokutei As New DataTable

                    dt_Sokutei = fncGetKojinSokutei(dt_Kojin.Rows(i_m).Item("施設番号"), dt_Kojin.Rows(i_m).Item("個人情報_個人コード"))

                    ' The k-th measurement row fills 年月日k and 体重k. A person with no measurements
                    ' never enters this loop and gets no row.
                    For cntY As Integer = 0 To dt_Sokutei.Rows.Count - 1 Step 1

                        ' The current building and room are looked up, and the print decision is
                        ' made, only for the first measurement; blnPrt and row then carry over to
                        ' that person's later measurements.
                        If cntY = 0 Then

                            Dim int_Print_Tou As Integer = 0
                            Dim int_Print_Heya As Integer = 0
                            Dim str_Print_Tou As String = String.Empty
                            Dim str_Print_Heya As String = String.Empty

                            Dim str_Sys_Date As String

                            ' Today's date is used instead of the report range, so the building
                            ' and room shown are where the person lives now.
                            str_Sys_Date = Now.ToString("yyyyMMdd")

                            '現在の入居者情報を取得
                            Dim int_ShisetuNo As Integer = Integer.Parse(CStr(dt_Kojin.Rows(i_m).Item("個人情報_個人コード")))
                            Dim dt_GetStus As DataTable
                            dt_GetStus = pro_clsCom.fncGetKojinDt(Me.pro_srtCdtn.srtShisetsu.intNo, str_Sys_Date, False, True, True, -1, int_ShisetuNo, "", "", 0, 0, 0, 0, 1, "", False, False)
                            Try
                                ' With no current record, building and room stay 0 and empty, so
                                ' any building or room condition then excludes the person.
                                If dt_GetStus.Rows.Count > 0 Then
                                    int_Print_Tou = CInt(dt_GetStus.Rows(0).Item("棟番号"))
                                    int_Print_Heya = CInt(dt_GetStus.Rows(0).Item("部屋番号"))
                                    str_Print_Tou = CStr(dt_GetStus.Rows(0).Item("棟名"))
                                    str_Print_Heya = CStr(dt_GetStus.Rows(0).Item("部屋名"))
                                End If
                            Finally
                                If dt_GetStus IsNot Nothing Then
                                    dt_GetStus.Dispose()
                                End If
                            End Try


                            blnPrt = False
                            Dim blnTaisyou As Integer
                            ' When neither a building nor a room is set, every resident prints.
                            ' Otherwise every given building and room must match.
                            If Me.pro_srtCdtn.intTouNo <= 0 AndAlso Me.pro_srtCdtn.intHeyaNo <= 0 Then
                                blnTaisyou = 0
                            Else
                                blnTaisyou = 1
                            End If
                            '対象出力可能判定
                            If blnTaisyou <> 0 Then

                                blnPrt = True
                                ' For example, building 2 with room 0 prints anyone now in
                                ' building 2 whatever the room, while building 2 with room 5 needs
                                ' both to match.
                                If Me.pro_srtCdtn.intTouNo > 0 And int_Print_Tou <> Me.pro_srtCdtn.intTouNo Then
                                    blnPrt = False
                                End If
                                If Me.pro_srtCdtn.intHeyaNo > 0 And int_Print_Heya <> Me.pro_srtCdtn.intHeyaNo Then
                                    blnPrt = False
                                End If
                            Else
                                blnPrt = True
                            End If

                            If blnPrt = True Then
                                ' Unfilled slots start with an empty date and weight 0, which
                                ' subOvrDataSet treats as no measurement.
                                row = r_dt.NewRow
                                row("氏名") = dt_Kojin.Rows(i_m).Item("氏名")
                                row("棟名") = str_Print_Tou
                                row("部屋名") = str_Print_Heya
                                For i_y As Integer = 1 To 12 Step 1
                                    row("年月日" & i_y.ToString) = ""
                                    row("体重" & i_y.ToString) = 0.0
                                Next
                            End If

                        End If

                        If blnPrt = True Then

                            Dim strYM As String = dt_Sokutei.Rows(cntY).Item("年月日").ToString.Substring(0, 6)

                            row("年月日" & (cntY + 1).ToString) = dt_Sokutei.Rows(cntY).Item("年月日").ToString
                            row("体重" & (cntY + 1).ToString) = CDec(dt_Sokutei.Rows(cntY).Item("体重"))
                            ' The row is added only after the last measurement, so it holds all of
                            ' this person's slots.
                            If cntY = dt_Sokutei.Rows.Count - 1 Then
                                r_dt.Rows.Add(row)
                            End If

                        End If

                    Next

                Next

            End If

            Return (r_dt)

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    Protected Overrides Sub subOvrHeadItemSet()

        Try

            ' intColIdx starts at col_start_item (2) and is the second argument of each header
            ' call; after the facility name it is 3 for the date range and the print date.
            Dim intColIdx As Integer = c_list.col_start_item


            'タイトル
            Me.subHeadItemSetTitle(c_header_col.title, intColIdx - 1, "")


            '往復囲み
            Me.subHeadItemSetOuin_S(c_header_col.ouin, intColIdx - 1, c_header_col.ouin_offset_x, 0)

            Me.subHeadItemSetItem(c_header_col.shisetsu, intColIdx, Me.pro_srtCdtn.srtShisetsu.strNm, False)
            intColIdx += 1

            '対象年月
            Dim strDate As String = String.Format("{0}～{1}", pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, False, True), pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strE, False, True))
            Me.subHeadItemSetItem(c_header_col.date_YM, intColIdx, strDate, False)

            '印刷日
            Me.subHeadItemSetPrintDate(c_header_col.print_date, intColIdx)

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try

            Dim blnPrint As Boolean
            Dim dblT As Double
            Dim dblS As Double
            Dim intColIdx As Integer
            Dim intRowIdx As Integer

            intRowIdx = 0
            dblS = 0
            dblT = 0
            intColIdx = 0
            blnPrint = False

            For i_c As Integer = 0 To prm_dt.Rows.Count - 1 Step 1

                dblS = 0
                dblT = 0
                ' Starting at -1 makes the first increment put slot 1 at index 0.
                intColIdx = -1
                ' Fresh arrays for each person, so subOutputGraph never sees the previous person's
                ' values.
                Erase Me.pri_strGraph_Date, Me.pri_dblGraph_Taiju
                ReDim Me.pri_strGraph_Date(c_list.col_max - 2)
                ReDim Me.pri_dblGraph_Taiju(c_list.col_max - 2)

                'データあり
                Dim rowData As DataRow
                rowData = prm_dt.Rows(i_c)

                ' Every person after the first starts a new page on Sheet1, which gives one page
                ' per person.
                If i_c > 0 Then
                    Me.subNewPage("Sheet1")
                End If

                ' Name, building and room go two rows above the dates, on row 3.
                intRowIdx = c_list.row_start_item - 2

                '氏名
                Me.subDataItemSet(c_header_col.shimei, intRowIdx, rowData("氏名").ToString, False)
                '棟名
                Me.subDataItemSet(c_header_col.tou, intRowIdx, rowData("棟名").ToString, False)
                '部屋名
                Me.subDataItemSet(c_header_col.heya, intRowIdx, rowData("部屋名").ToString, False)

                Dim strDate As String
                Dim dblTaiju As Double

                For cnt As Integer = 1 To 12 Step 1

                    intRowIdx = c_list.row_start_item

                    '年月日
                    If rowData("年月日" & cnt.ToString) = "" Then
                        strDate = ""
                    Else
                        strDate = pro_clsDate.fncSetYmdSlash(rowData("年月日" & cnt.ToString).ToString, True)
                    End If

                    ' Slot cnt goes to column 2 + (cnt - 1), so slots 1 to 12 fill columns 2 to
                    ' 13, with each weight directly under its date.
                    Me.subDataItemSet(2 + (cnt - 1), intRowIdx, strDate, False)

                    intRowIdx += 1

                    dblTaiju = rowData("体重" & cnt.ToString)


                    ' A weight of 0 marks an empty slot and leaves the cell blank, but the graph
                    ' array still receives the 0.
                    If dblTaiju > 0 Then
                        Me.subDataItemSet(2 + (cnt - 1), intRowIdx, dblTaiju)
                    End If

                    intColIdx += 1
                    Me.pri_strGraph_Date(intColIdx) = strDate
                    Me.pri_dblGraph_Taiju(intColIdx) = dblTaiju

                    ' dblS stays 0 until the first weight that is not 0, so it holds the earliest
                    ' recorded weight even when leading slots are empty; dblT ends as the last
                    ' positive weight.
                    If dblS = 0 Then
                        dblS = dblTaiju
                    End If

                    If dblTaiju > 0 Then
                        dblT = dblTaiju
                    End If

                    ' After the twelfth slot, the change percentage and the graph are produced
                    ' once per person.
                    If cnt = 12 Then
                        ' Nothing gives Decimal 0, so a person with no positive weight passes 0 to
                        ' fncHasuShori.
                        Dim decZougen As Decimal = Nothing
                        If dblT > 0 Then
                            ' The change is measured against the first weight. For example, a
                            ' first weight of 50 and a last of 55 give (55 - 50) / 50 * 100 = 10,
                            ' printed as 10 after rounding.
                            decZougen = ((Decimal.Parse(CStr(dblT)) - Decimal.Parse(CStr(dblS))) / Decimal.Parse(CStr(dblS))) * 100
                        End If
                        Dim strZougen As String = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decZougen, 2) & "％"

                        ' Written at column 2 on row_start_zougenritu, row 7.
                        Me.subDataItemSet(2, c_list.row_start_zougenritu, strZougen, False)

                        ' Must come after the twelfth slot, because the graph reads the arrays
                        ' filled above.
                        Me.subOutputGraph()
                    End If

                Next

                rowData = Nothing

                ' When fncPrgrsBarCountUp returns False, the remaining people are skipped.
                If Me.fncPrgrsBarCountUp = False Then
                    Exit For
                End If

            Next

        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns one person's measurement rows for one facility, with year-months from strS to strE,
    ''' from the p_Print136 data kind.
    ''' </summary>
    Private Function fncGetKojinSokutei(ByVal prm_intShisetuNo As Integer, ByVal prm_intKojinCd As Integer) As DataTable

        Dim r_dt As New DataTable
        Try


            Dim strWHERE As String = ""

            strWHERE = "A.施設番号 = {0} AND A.個人コード = {1} "
            ' The first part is formatted before the month part is appended. Formatting the joined
            ' string once would also put the facility and person values into the month
            ' placeholders, since both parts use {0} and {1}.
            strWHERE = String.Format(strWHERE, prm_intShisetuNo, prm_intKojinCd.ToString)
            strWHERE &= " " & vbTab

            strWHERE &= "SUBSTRING(年月日, 1, 6) BETWEEN '{0}' AND '{1}' "
            ' Single quotes in the month strings are doubled so they stay inside the SQL literals;
            ' SUBSTRING compares the year-month part of 年月日 as text.
            strWHERE = String.Format(strWHERE, Replace(Me.pro_srtCdtn.srtDate.strS, "'", "''"), Replace(Me.pro_srtCdtn.srtDate.strE, "'", "''"))

            r_dt = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print136, "", strWHERE, "", "", "")


        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

        Return r_dt
    End Function

    Private Sub subOutputGraph()

        Try

			Dim strImgFileOnlyNm As String

            strImgFileOnlyNm = conImgFileNm

            Dim clsGraph As New uscGraphImgLine
            Dim gInfo As uscGraphImgLine.strGraphInfoItem

            ' Axis bounds come from the condition, and labels and major units are both 20.
            gInfo.decGraphMax = Me.pro_srtCdtn.decGraphMax
            gInfo.decGraphMin = Me.pro_srtCdtn.decGraphMin
            gInfo.intLabelUnit = conLabelUnit
            gInfo.intMajorUnit = conMajorUnit
            gInfo.strLabelText = conLabelText
            gInfo.strFont = conFont
            gInfo.intFontSize = conFontSize

            ' Every person uses the same path under pro_picDir, and the image is written there
            ' before the sheet is given the file name in the next step.
            clsGraph.subSetInit(Me.pri_strGraph_Date, Me.pri_dblGraph_Taiju, Me.pro_picDir & strImgFileOnlyNm, gInfo)
            Me.pri_strFileNmList = clsGraph.fncCreateImg

			' The sheet receives only the bare file name, not the pro_picDir path.
			Me.subDataItemSetImage(2, 13, 12, 53, strImgFileOnlyNm, "")

			' A single-element array holds the unit label shown beside the y axis.
			Dim strVal As String() = New String(0) {"Kg"}
			Me.subDataItemSetTxtBox(consYLabelCol, consYLabelRow, consYLabelOffsetX, consYLabelOffsetY, strVal, consYLabelSize, consYLabelFont)


        Catch ex As ComCalLib.clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try


    End Sub

End Class
