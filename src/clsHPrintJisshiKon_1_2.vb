''' <summary>
''' Two report variants fill header cells and then walk sorted rows, grouping them into print
''' blocks. Each block is collected in pro_PrintInfo and flushed to the sheet after seven blocks.
''' clsHPrintJisshiKon_1 makes one block per day. clsHPrintJisshiKon_2 makes one block per day and
''' food kind, and starts a new page whenever the date changes. Inside a block, each row adds a
''' time-category header, a dish row or a product row, only when the relevant key differs from the
''' previous row's. So the input must already be ordered by date, food kind, time category and dish
''' number. subSetTimekbnInfo closes each finished time category, and each variant supplies its own
''' WHERE text through fncOvrGetSqlWhere.
''' </summary>
Public Class clsHPrintJisshiKon_1
    Inherits clsHPrintJisshiKon

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' Header column positions handed to subHeadItemSetItem on header row 3.
    ''' </summary>
    Protected Enum c_header_col_1 As Integer
        shokushu = 12
        eda = 19
    End Enum

    Protected Overrides Sub subOvrHeadItemSet()
        Try

            ' Base header cells are written first; this class then adds its own cells on row 3.
            MyBase.subOvrHeadItemSet()

            Dim intRowIdx As Integer = 0    '行インデックス

            ' Row 3 gets the period at column 1, from the range start to the range end, each
            ' formatted by fncGetYmdJp.
            intRowIdx = 3
            '期間
            subHeadItemSetItem(1, intRowIdx, _
                               pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, False, True) + " ～ " + _
                               pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strE, False, True), False)

            '食種
            subHeadItemSetItem(c_header_col_1.shokushu, intRowIdx, _
                               pro_srtCdtn.srtShokushu.strNm, False)
            '枝番名
            subHeadItemSetItem(c_header_col_1.eda, intRowIdx, _
                               pro_srtCdtn.srtEda.strNm, False)

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally

        End Try
    End Sub

    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try

            ' The "" and -1 starting values mean "no previous row", so the first row counts as a
            ' change on every key.
            Dim strHizukePrv As String = ""
            Dim intTimeKbnMinePrv As Integer = -1
            Dim intRyoriNoPrv As Integer = -1
            ' The block being built for the current date, added to pro_PrintInfo only on a date
            ' change or after the loop.
            Dim srtDataMine As srtPrintInfo
            Dim strHizuke As String
            Dim intTimeKbn As Integer
            Dim intRyoriNo As Integer
            ' Rows collected for the open time category, passed to subSetTimekbnInfo together with
            ' the current block's PrintInfo.
            Dim arrRow As ArrayList = New ArrayList
            ' Line counter: +1 per time header, +2 per dish and +1 per product; one time category
            ' with one dish and two products gives 1+2+1+1 = 5.
            Dim lngTimeKbnRowCnt As Long = 0

            'データ行
            For intRowIdx As Integer = 0 To prm_dt.Rows.Count - 1

                ' A column value that does not parse as an integer makes Integer.Parse throw, and
                ' the outer Catch wraps that exception.
                Dim dr As DataRow = prm_dt.Rows(intRowIdx)

                '日付
                strHizuke = dr.Item("献立日").ToString

                '時間区分
                intTimeKbn = Integer.Parse(dr.Item("時間区分"))

                '料理番号
                intRyoriNo = Integer.Parse(dr.Item("料理番号"))

                ' Closes the previous time category before the date check below adds the block, so
                ' the close lands in the old day's PrintInfo.
                If (strHizuke <> strHizukePrv) Or (intTimeKbn <> intTimeKbnMinePrv) Then
                    If intTimeKbnMinePrv <> -1 Then
                        '時間区分見出し
                        subSetTimekbnInfo(intTimeKbnMinePrv, arrRow, srtDataMine.PrintInfo, lngTimeKbnRowCnt)
                    End If
                End If

                If strHizuke <> strHizukePrv Then
                    If strHizukePrv <> "" Then
                        '印刷データを追加
                        pro_PrintInfo.Add(srtDataMine)
                        ' Seven day blocks per sheet: the eighth day's first row flushes days one
                        ' to seven, opens a new page and resets pro_intOutputCnt to indexes 0 to
                        ' 7.
                        If pro_PrintInfo.Count >= 7 Then
                            subOutputData("")
                            subNewPage("Sheet1")
                            pro_PrintInfo.Clear()
                            ReDim pro_intOutputCnt(7)
                        End If
                    End If

                    '見出し情報
                    '(日付)
                    Dim dtmHizuke As DateTime = DateTime.ParseExact(strHizuke, "yyyyMMdd", Nothing)

                    ' Header text is the date plus the weekday in parentheses; ParseExact above
                    ' throws unless 献立日 is exactly yyyyMMdd.
                    Dim strHeadInfo As String = pro_clsDate.fncGetYmdJp(strHizuke, False, False)
                    Dim strWeek As String = pro_clsDate.fncGetYoubiName(dtmHizuke, clsEnum.e_week_fmt.str3)
                    strHeadInfo &= "(" & strWeek & ")"

                    ' The block is keyed by date and uses the food kind from the conditions;
                    ' subSumEiyo then fills its nutrient totals for that day.
                    srtDataMine = fncCreatePrintInfo(strHizuke, strHeadInfo, pro_srtCdtn.srtShokushu.intNo, strHizuke)

                    '栄養素を計算します。
                    subSumEiyo(strHizuke, pro_srtCdtn.srtShokushu.intNo, srtDataMine.dblEiyo)

                End If


                ' Time header row on a new date or time category, counted as one line.
                If (strHizuke <> strHizukePrv) Or (intTimeKbn <> intTimeKbnMinePrv) Then
                    Dim srtDataMineRow As srtPrintInfoRow = fncCreatePrintInfoRow("", clsHPrintJisshiKon.c_data_kbn.tmk, dr)
                    arrRow.Add(srtDataMineRow)
                    lngTimeKbnRowCnt += 1
                End If

                ' Dish row whenever the date, time category or dish number changes, counted as two
                ' lines.
                If (strHizuke <> strHizukePrv) Or (intTimeKbn <> intTimeKbnMinePrv) Or (intRyoriNo <> intRyoriNoPrv) Then
                    Dim srtDataMineRow As srtPrintInfoRow = fncCreatePrintInfoRow(dr.Item("料理名").ToString, clsHPrintJisshiKon.c_data_kbn.ryo, dr)
                    arrRow.Add(srtDataMineRow)
                    lngTimeKbnRowCnt += 2
                End If

                '商品名
                Dim srtDataMineRow1 As srtPrintInfoRow = fncCreatePrintInfoRow(dr.Item("呼び名").ToString, clsHPrintJisshiKon.c_data_kbn.shn, dr)
                ' Every source row adds one product row.
                arrRow.Add(srtDataMineRow1)

                lngTimeKbnRowCnt += 1

                '前の日付を次の為にセットします。
                strHizukePrv = strHizuke
                ' Stores the keys for comparison with the next row.
                intTimeKbnMinePrv = intTimeKbn
                intRyoriNoPrv = intRyoriNo

                ' When the progress check returns False, the method returns without closing or
                ' outputting the pending block.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next

            '時間区分見出し
            subSetTimekbnInfo(intTimeKbnMinePrv, arrRow, srtDataMine.PrintInfo, lngTimeKbnRowCnt)

            '印刷データを追加
            pro_PrintInfo.Add(srtDataMine)

            ' After the loop, the last time category is closed and the last block added before
            ' this final output; with no rows, the close gets -1 and a default block.
            subOutputData("")

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Facility, food kind and branch number are inserted as integers through String.Format.
    ''' </summary>
    Protected Overrides Function fncOvrGetSqlWhere() As String
        Dim strSqlWhere As String = ""
        Dim strSqlWhereFmt As String = ""

        strSqlWhereFmt = "M_施設.施設番号 = {0} "
        strSqlWhereFmt &= "AND M_施設食種.食種区分 = {1} "
        strSqlWhereFmt &= "AND 献立枝番 = {2} "

        strSqlWhere = String.Format(strSqlWhereFmt, _
                                   pro_srtCdtn.srtShisetsu.intNo, _
                                   pro_srtCdtn.srtShokushu.intNo, _
                                   pro_srtCdtn.srtEda.intNo)


        Return strSqlWhere
    End Function

End Class


''' <summary>
''' Same row structure as clsHPrintJisshiKon_1, but blocks split by 食種区分 within each date, and each
''' date gets its own pages.
''' </summary>
Public Class clsHPrintJisshiKon_2
    Inherits clsHPrintJisshiKon

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' Branch name goes to column 8 of header row 3.
    ''' </summary>
    Protected Enum c_header_col_1 As Integer
        eda = 8
    End Enum

    Protected Overrides Sub subOvrHeadItemSet()
        Try

            ' Base header cells first, then the branch name cell.
            MyBase.subOvrHeadItemSet()

            Dim intRowIdx As Integer = 0    '行インデックス

            intRowIdx = 3
            '枝番名
            subHeadItemSetItem(c_header_col_1.eda, intRowIdx, _
                               pro_srtCdtn.srtEda.strNm, False)

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally

        End Try
    End Sub

    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try

            ' The sentinels make the first row count as a change on date, food kind, time category
            ' and dish.
            Dim strHizukePrv As String = ""
            Dim intSyokubetuNoPrv As Integer = -1
            Dim intTimeKbnMinePrv As Integer = -1
            Dim intRyoriNoPrv As Integer = -1
            Dim srtDataMine As srtPrintInfo
            Dim strSyokusyuNm As String
            Dim strHizuke As String
            Dim intSyokuNo As Integer
            Dim intTimeKbn As Integer
            Dim intRyoriNo As Integer
            Dim arrRow As ArrayList = New ArrayList
            Dim lngTimeKbnRowCnt As Long = 0

            'データ行
            For intRowIdx As Integer = 0 To prm_dt.Rows.Count - 1

                Dim dr As DataRow = prm_dt.Rows(intRowIdx)

                '日付
                strHizuke = dr.Item("献立日").ToString
                '食種区分
                intSyokuNo = Integer.Parse(dr.Item("食種区分"))
                '時間区分
                intTimeKbn = Integer.Parse(dr.Item("時間区分"))
                '料理番号
                intRyoriNo = Integer.Parse(dr.Item("料理番号"))


                ' Any change of date, food kind or time category closes the previous time
                ' category, before the block is added below.
                If (strHizuke <> strHizukePrv) Or (intSyokuNo <> intSyokubetuNoPrv) Or (intTimeKbn <> intTimeKbnMinePrv) Then
                    If intTimeKbnMinePrv <> -1 Then
                        If intSyokuNo = 20 Then
                            Debug.Print("")
                        End If
                        subSetTimekbnInfo(intTimeKbnMinePrv, arrRow, srtDataMine.PrintInfo, lngTimeKbnRowCnt)
                    End If
                End If

                ' A finished (date, food kind) block is added first; at seven blocks they are
                ' output under the previous date and a new page starts.
                If (strHizuke <> strHizukePrv) Or (intSyokuNo <> intSyokubetuNoPrv) Then

                    If intSyokubetuNoPrv <> -1 Then

                        '印刷データを追加
                        pro_PrintInfo.Add(srtDataMine)
                        If pro_PrintInfo.Count >= 7 Then
                            subOutputData(strHizukePrv)
                            subNewPage("Sheet1")
                            pro_PrintInfo.Clear()
                            ReDim pro_intOutputCnt(7)
                        End If
                    End If
                End If

                ' On a date change, blocks still pending are output under the previous date and a
                ' new page starts. For example, a date with three food kinds gets its three blocks
                ' printed before the next date begins.
                If strHizuke <> strHizukePrv Then
                    If pro_PrintInfo.Count > 0 Then
                        If strHizukePrv <> "" Then
                            subOutputData(strHizukePrv)
                            subNewPage("Sheet1")
                        End If
                        pro_PrintInfo.Clear()
                        ReDim pro_intOutputCnt(7)
                    End If
                End If

                ' The new block is keyed by the food kind number as text, titled with 食種名, and
                ' given that kind's nutrient totals.
                If (strHizuke <> strHizukePrv) Or (intSyokuNo <> intSyokubetuNoPrv) Then

                    ''見出し情報
                    strSyokusyuNm = dr.Item("食種名").ToString

                    srtDataMine = fncCreatePrintInfo(intSyokuNo.ToString, strSyokusyuNm, intSyokuNo, strHizuke)

                    '栄養素を計算します。
                    subSumEiyo(strHizuke, intSyokuNo, srtDataMine.dblEiyo)

                End If

                ' Time header row on a change of date, food kind or time category, counted as one
                ' line.
                If (strHizuke <> strHizukePrv) Or (intSyokuNo <> intSyokubetuNoPrv) Or (intTimeKbn <> intTimeKbnMinePrv) Then
                    Dim srtDataMineRow As srtPrintInfoRow = fncCreatePrintInfoRow("", clsHPrintJisshiKon.c_data_kbn.tmk, dr)
                    arrRow.Add(srtDataMineRow)
                    lngTimeKbnRowCnt += 1
                End If

                ' Dish row when any of the four keys changes, counted as two lines.
                If (strHizuke <> strHizukePrv) Or (intSyokuNo <> intSyokubetuNoPrv) Or (intTimeKbn <> intTimeKbnMinePrv) Or (intRyoriNo <> intRyoriNoPrv) Then
                    Dim srtDataMineRow As srtPrintInfoRow = fncCreatePrintInfoRow(dr.Item("料理名").ToString, clsHPrintJisshiKon.c_data_kbn.ryo, dr)
                    arrRow.Add(srtDataMineRow)
                    lngTimeKbnRowCnt += 2
                End If

                '商品名
                Dim srtDataMineRow1 As srtPrintInfoRow = fncCreatePrintInfoRow(dr.Item("呼び名").ToString, clsHPrintJisshiKon.c_data_kbn.shn, dr)
                ' Every source row adds one product row, counted as one line.
                arrRow.Add(srtDataMineRow1)

                lngTimeKbnRowCnt += 1

                '前の日付を次の為にセットします。
                strHizukePrv = strHizuke
                ' Stores all four keys for comparison with the next row.
                intSyokubetuNoPrv = intSyokuNo
                intTimeKbnMinePrv = intTimeKbn
                intRyoriNoPrv = intRyoriNo

                ' When the progress check returns False, the method returns before the pending
                ' block is closed or output.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next

            '時間区分見出し
            subSetTimekbnInfo(intTimeKbnMinePrv, arrRow, srtDataMine.PrintInfo, lngTimeKbnRowCnt)

            '印刷データを追加
            pro_PrintInfo.Add(srtDataMine)

            ' The final output is labelled with the last row's date.
            subOutputData(strHizukePrv)

        Catch exth As clsShard.ThrowException
            exth.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' No food-kind condition here, so every kind for the facility and branch number is fetched.
    ''' </summary>
    Protected Overrides Function fncOvrGetSqlWhere() As String
        Dim strSqlWhere As String = ""
        Dim strSqlWhereFmt As String = ""

        strSqlWhereFmt = "M_施設.施設番号 = {0} "
        strSqlWhereFmt &= "AND 献立枝番 = {1} "

        strSqlWhere = String.Format(strSqlWhereFmt, _
                                   pro_srtCdtn.srtShisetsu.intNo, _
                                   pro_srtCdtn.srtEda.intNo)


        Return strSqlWhere
    End Function

End Class
