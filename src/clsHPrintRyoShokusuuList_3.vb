' Prints a per-day count sheet: rows are grouped by 調理形態大分類, with one row per dish and one column
' per day of the period plus a total column. fncOvrInitBefore fixes the day count from the end
' date. fncOvrGetDataTable queries the rows and predicts how many sheet rows they need, which
' subOvrPageFormat uses to grow the template. subHeadItemSet_List writes the header and fills the
' date-to-column map that subOvrDataSet uses to place each count. subOvrDataSet gathers one group
' at a time and flushes it through subOutputDataMeisai, then subPageEndProc splits the result into
' pages.
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports ComCalLib.clsEnum

Public Class clsHPrintRyoShokusuuList_3
    Inherits clsHPrintRyoShokusuuList
    ''' <summary>
    ''' Maps a "yyyyMMdd" string to a 1-based day slot. It is filled by subHeadItemSet_List and read
    ''' by subOvrDataSet, so the header must be set before the data.
    ''' </summary>
    Private pri_lstColIdx As New Collections.Hashtable
    ''' <summary>
    ''' pri_intOutputCnt is the predicted sheet row count from fncOvrGetDataTable. pri_intColDayMax
    ''' is the number of day columns, taken from the end date's day-of-month.
    ''' </summary>
    Private pri_intOutputCnt, pri_intColDayMax As Integer
    Private Structure srtRyoSksInfo
        ''' <summary>
        ''' Sized 0..pri_intColDayMax by fncInitRyoSksInfo. Slots 1..pri_intColDayMax hold the
        ''' counts for each day, and slot 0 is never printed.
        ''' </summary>
        Dim intRyoSks() As Integer
    End Structure
    Private Enum c_list
        row_start_header_m = 5
        row_start_item = 7
        col_max = 34
        row_max = 43
    End Enum
    ''' <summary>
    ''' Sheet columns for the data area: group name in column 1, dish name in column 2, day counts
    ''' from column 3, and the total in column 34, which is also c_list.col_max.
    ''' </summary>
    Private Enum c_list_col
        cho_dai = 1
        ryo = 2
        sks = 3
        day_span = 1
        sks_ttl = 34
    End Enum
    ''' <summary>
    ''' Header cell positions, passed to the base class in the constructor or used directly by
    ''' subHeadItemSet_List.
    ''' </summary>
    Private Enum c_list_header_col
        title = 10
        shisetsu = 1
        date_YMD = 1
        shokushu = 5
        timekbn = 11
        selmenu = 16
        nyushokbn = 21
        print_date = 34

        ouin = 26
        ouin_offx = 0
    End Enum
    ''' <summary>
    ''' Header labels for the selected-menu cell. The first is used when five branch numbers are
    ''' selected, and the second prefixes an explicit list of them.
    ''' </summary>
    Private pri_con_SelMenuNm_All As String = "全ての選択ﾒﾆｭｰ"
    Private pri_con_SelMenuNm_Kihon As String = "基本ﾒﾆｭｰ"

    ''' <summary>
    ''' Hands this report's header positions to the inherited fields so that base-class header code
    ''' writes to the right cells.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        pro_intCol_h_title = c_list_header_col.title
        pro_intCol_h_shisetsu = c_list_header_col.shisetsu
        pro_intCol_h_date_YMD = c_list_header_col.date_YMD
        pro_intCol_h_ouin = c_list_header_col.ouin
        pro_intCol_h_ouin_offx = c_list_header_col.ouin_offx
        pro_intCol_h_nyuushokbn = c_list_header_col.nyushokbn
        pro_intCol_h_print_date = c_list_header_col.print_date
    End Sub

    '処理概要:オーバーライドMyBase.fncInitBefore
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            MyBase.fncOvrInitBefore()

            ' Item rows start at row 7, the value read back through fncGetRowStart in subAddRow.
            subSetRowStart(c_list.row_start_item)

            ' Reads characters 6-7 of the end date, so the date must be "yyyyMMdd". An end string
            ' whose last two characters are "30" gives 30 day columns.
            pri_intColDayMax = Integer.Parse(pro_srtCdtn.srtDate.strE.Substring(6, 2))

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    '*******************************************************************
    '機能      :献立の料理一覧の献立情報の取得処理
    '*******************************************************************
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim DTable As New DataTable

        Try
            Dim intZenkaiChoDai1, intZenkaiCount As Integer
            Dim objRyoSks As New Collections.Hashtable
            Dim strSql, strSql1 As String

            ' strSql1 carries the 入所者区分 filter, which is a tab-separated list or a single number,
            ' passed in the query call's fifth argument.
            strSql1 = ""
            intZenkaiChoDai1 = -1
            intZenkaiCount = 0

            '献立、献立予定表情報の取得
            strSql = fncGetSqlWhere("T_献立予定料理", _
                                    pro_srtCdtn.srtShisetsu.intNo, _
                                    pro_srtCdtn.srtDate.strS, _
                                    pro_srtCdtn.srtDate.strE, _
                                    pro_srtCdtn.srtShokushu.intNo, _
                                    pro_srtCdtn.intEda, _
                                    pro_srtCdtn.intTimeKbn)

            strSql1 = ""

            ' A zero 入所者区分 means no single class was chosen, so every class registered for the
            ' facility is joined with tabs. For example, classes 1 and 3 give "1<TAB>3".
            If pro_srtCdtn.srtNyusho.intNo = 0 Then
                Dim strSqlWhere As String
                Dim dtNyusho As DataTable
                strSqlWhere = String.Format("SNY.施設番号 = {0}", pro_srtCdtn.srtShisetsu.intNo.ToString)
                dtNyusho = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetu_nyuusyosya, "", strSqlWhere, "", "", "", clsEnum.e_db_kind.main)

                Using dtNyusho
                    For i As Integer = 0 To dtNyusho.Rows.Count - 1
                        If i > 0 Then strSql1 = strSql1 & vbTab
                        strSql1 = strSql1 & dtNyusho.Rows(i).Item("入所者区分").ToString
                    Next
                End Using
            Else
                ' A single class is passed as its own number with no separator.
                strSql1 = pro_srtCdtn.srtNyusho.intNo.ToString()
            End If

            ''料理単位の献立一覧
            Using dtmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print150_yti, "", strSql, "", strSql1, "", clsEnum.e_db_kind.main)
                ' With no rows, the Finally block returns the empty DataTable created above, and
                ' pri_intOutputCnt keeps its previous value.
                If dtmp.Rows.Count = 0 Then Exit Function

                ' The rows are returned unchanged. The loop below only counts the sheet rows that
                ' subOvrDataSet will later write.
                DTable = dtmp
                For i As Integer = 0 To dtmp.Rows.Count - 1
                    Dim intChoDai1 As Integer = Integer.Parse(dtmp.Rows(i).Item("調理形態大分類"))
                    Dim intChoDai2 As Integer = Integer.Parse(dtmp.Rows(i).Item("調理形態小分類"))
                    Dim strRyoNm As String = dtmp.Rows(i).Item("料理名").ToString()

                    ' Each change of 調理形態大分類 after the first adds 2 rows: the group-name row of
                    ' the new group and the blank separator row that subOvrDataSet inserts before
                    ' it.
                    If intChoDai1 <> intZenkaiChoDai1 And intZenkaiChoDai1 > -1 Then
                        intZenkaiCount = intZenkaiCount + 2
                    End If

                    ' A dish is identified by major class, minor class and name together. Each new
                    ' identity adds one dish row.
                    Dim strRyouNm As String = String.Format("{0}-{1}-{2}", intChoDai1.ToString(), intChoDai2.ToString(), strRyoNm)
                    If objRyoSks.ContainsKey(strRyouNm) = False Then
                        objRyoSks.Add(strRyouNm, "0")
                        intZenkaiCount = intZenkaiCount + 1
                    End If

                    intZenkaiChoDai1 = intChoDai1
                Next
                ' The final +1 is the group-name row of the first group. Groups with 2 and 1
                ' dishes give 1 + 1 + (2 + 1) + 1 = 6, matching 3 dish rows, 2 group rows and 1
                ' separator.
                intZenkaiCount = intZenkaiCount + 1
            End Using

            pri_intOutputCnt = intZenkaiCount

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' Set in Finally so that the early Exit Function above still returns a table.
            fncOvrGetDataTable = DTable
        End Try
    End Function

    Protected Overrides Sub subOvrPageFormat()
        Try
            ' The template holds row_max (43) item rows. Only the excess is added, so 50 predicted
            ' rows add 7.
            If pri_intOutputCnt > c_list.row_max Then
                subAddRow(pri_intOutputCnt - c_list.row_max)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Sub subAddRow(ByVal prm_intAddRowCnt As Integer)
        Try
            ' Each pass calls subRowInsertCopied with source row fncGetRowStart()+1 and targets
            ' fncGetRowStart()+2, +3 and so on. With the start at 7, that is source 8 and targets
            ' 9, 10 and onward.
            For i As Integer = 1 To prm_intAddRowCnt
                Dim d = fncGetRowStart() + 1
                Dim idx = fncGetRowStart() + i + 1
                subRowInsertCopied(d, idx)
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Overrides Sub subHeadItemSet_List()
        Try
            Dim intRow As Integer = 0
            Dim intCol As Integer = 0
            Dim strDate As String = ""
            Dim dateDate1 As Date = pro_clsDate.fncCnvDateTime(pro_srtCdtn.srtDate.strS)
            Dim dateDate As Date = dateDate1

            ' The names are swapped here. intCol holds the fixed value 3, and intRow takes the
            ' c_list_header_col positions (5, 11, 16), passed as the first argument of
            ' subHeadItemSetItem.
            intCol = c_list.row_start_header_m - 2
            intRow = c_list_header_col.shokushu
            strDate = pro_srtCdtn.srtShokushu.strNm
            subHeadItemSetItem(intRow, intCol, strDate, False)

            intRow = c_list_header_col.timekbn
            strDate = pro_srtCdtn.strTimeNm(0)
            subHeadItemSetItem(intRow, intCol, strDate, False)

            intRow = c_list_header_col.selmenu
            ' Five branch numbers print the all-menus label. Otherwise each positive branch is
            ' appended, so {0,2,3} prints the base label followed by ",2,3", and zeros are
            ' skipped.
            If pro_srtCdtn.intEda.Length = 5 Then
                strDate = pri_con_SelMenuNm_All
            Else
                strDate = pri_con_SelMenuNm_Kihon
                For i As Integer = 0 To pro_srtCdtn.intEda.Length - 1
                    If pro_srtCdtn.intEda(i) > 0 Then strDate = strDate & "," & pro_srtCdtn.intEda(i).ToString
                Next
            End If

            subHeadItemSetItem(intRow, intCol, strDate, False)

            '２行目
            intCol = 5
            intRow = 3
            ' Writes one header entry per day from the start date. Day i lands at first argument
            ' 3+i, with its number in 5 and its weekday in 6. The count comes from the end date's
            ' day-of-month, so a range that starts on the 1st gets one entry per calendar day.
            For i As Integer = 0 To (pri_intColDayMax) - 1
                If i > 0 Then
                    dateDate = dateDate1.AddDays(i)
                End If

                Dim strYMD As String = dateDate.ToString("yyyyMMdd")

                ' The day slot is i+1, so the first day is slot 1. Hashtable.Add throws on a
                ' repeated key, so this loop fills the map only once per instance.
                pri_lstColIdx.Add(strYMD, i + 1)

                ' Leading zeros are dropped by parsing, so "05" prints as "5".
                Dim intDay As Integer = Integer.Parse(Right(strYMD, 2))
                Dim strDay As String = intDay.ToString
                Dim strYoubi As String = pro_clsDate.fncGetYoubiName(dateDate, e_week_fmt.kakko)

                strDate = strDay
                subHeadItemSetItem(intRow, intCol, strDate, False)
                strDate = strYoubi
                subHeadItemSetItem(intRow, intCol + 1, strDate, False)

                intRow = intRow + 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Expects rows ordered by 調理形態大分類, because a group is flushed as soon as that value changes. A
    ''' class that reappears later would start a second group.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim intZenkaiChoDai1 As Integer = -1
            Dim strZenkaiChoDai As String = ""
            Dim intZenkaiCount As Integer = 0
            Dim strZenkaiRyoNm As String = ""
            Dim strRyoNm As String = ""

            intZenkaiCount = 0
            ' Dish key in insertion order (1, 2, 3…) mapped to a "name TAB major TAB minor"
            ' string. Because the keys ascend in insertion order, a value's index+1 equals its key
            ' and its slot in wk.
            Dim dic As New Generic.SortedList(Of Integer, String)
            dic.Clear()

            ' wk(0) is a placeholder, and dish n uses wk(n). This keeps wk aligned with the dic
            ' keys and with the counter in subOutputDataMeisai.
            Dim wk(intZenkaiCount) As srtRyoSksInfo
            wk(intZenkaiCount) = fncInitRyoSksInfo()

            Dim dr As DataRow
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dte As String
                Dim intChoDai1 As Integer
                Dim intChoDai2 As Integer
                Dim strRyouNm As String
                Dim intSks As Integer
                Dim strChoDaiNm As String

                dr = prm_dt.Rows(i)

                dte = dr.Item("献立日").ToString
                intChoDai1 = Integer.Parse(dr.Item("調理形態大分類"))
                intChoDai2 = Integer.Parse(dr.Item("調理形態小分類"))

                strRyouNm = dr.Item("料理名").ToString()

                intSks = Integer.Parse(dr.Item("食数"))
                strChoDaiNm = dr.Item("調理形態表示名").ToString

                If intChoDai1 <> intZenkaiChoDai1 Then
                    If intZenkaiChoDai1 > -1 Then
                        ' Writes the finished group starting at pro_intRowCnt, which is passed by
                        ' reference and comes back as the row after its last dish.
                        subOutputDataMeisai(1, pro_intRowCnt, strZenkaiChoDai, dic, wk)
                        ' Skips one row as the blank separator counted by fncOvrGetDataTable, and
                        ' draws a thin top border across columns 1-34 at the row where the next
                        ' group starts.
                        pro_intRowCnt += 1
                        subSetLineTop(c_list_col.cho_dai, c_list_col.sks_ttl, pro_intRowCnt, AdvanceSoftware.VBReport7.BorderStyle.Thin, AdvanceSoftware.VBReport7.xlColor.Black, True)

                        '面戻し
                        intZenkaiCount = 0
                        ' Resets the per-group state, so a dish repeated in a later group gets a
                        ' new row there.
                        dic = New Generic.SortedList(Of Integer, String)
                        dic.Clear()
                        ReDim wk(intZenkaiCount)
                        wk(intZenkaiCount) = fncInitRyoSksInfo()
                    End If
                End If

                strZenkaiRyoNm = strRyouNm & vbTab & intChoDai1.ToString & vbTab & intChoDai2
                ' ContainsValue is a linear scan, so finding a dish costs time proportional to the
                ' number of dishes already in the group.
                If dic.ContainsValue(strZenkaiRyoNm) = False Then
                    intZenkaiCount += 1
                    dic.Add(intZenkaiCount, strZenkaiRyoNm)
                    ReDim Preserve wk(intZenkaiCount)
                    wk(intZenkaiCount) = fncInitRyoSksInfo()
                End If

                Dim idx As Integer = dic.IndexOfValue(strZenkaiRyoNm) + 1
                ' Overwrites rather than adds, so a second row for the same dish and day replaces
                ' the first count. A 献立日 missing from the map converts Nothing to slot 0, which is
                ' never printed.
                wk(idx).intRyoSks(CInt(pri_lstColIdx.Item(dte))) = intSks

                intZenkaiChoDai1 = intChoDai1
                strZenkaiChoDai = strChoDaiNm
                ' When the progress bar reports False, the method returns at once. Neither the
                ' last group nor subPageEndProc runs.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If
            Next

            ' Flushes the last group. The step back leaves pro_intRowCnt on its last written row,
            ' which subPageEndProc receives as the total row count.
            If intZenkaiChoDai1 > -1 Then
                subOutputDataMeisai(1, pro_intRowCnt, strZenkaiChoDai, dic, wk)
                pro_intRowCnt -= 1
            End If

            Call subPageEndProc(pro_intRowCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '*******************************************************************
    '機能      :献立の料理一覧のデータをスプレッドにセットする
    '*******************************************************************
    Private Sub subOutputDataMeisai(ByVal prm_col_idx As Integer, _
                                    ByRef prm_row_idx As Integer, _
                                    ByVal prm_strChoDaiNm As String, _
                                    ByVal prm_listRyoNm As Generic.SortedList(Of Integer, String), _
                                    ByVal prm_srtRyoSksInfo() As srtRyoSksInfo _
                                   )
        Try
            Dim intColIdx, intRowIdx As Integer
            Dim intRyoNmIdx As Integer
            Dim strs() As String
            Dim wkPrm_strRyoNm As String

            intColIdx = prm_col_idx
            intRowIdx = prm_row_idx
            intRyoNmIdx = 0
            ' The group name goes in the first row, and the dishes follow on the next rows.
            subDataItemSetChoDai(intColIdx, intRowIdx, prm_strChoDaiNm, prm_listRyoNm.Count)
            intRowIdx += 1

            ' Values come in key order 1..n, so intRyoNmIdx matches the wk slot that subOvrDataSet
            ' filled for the same dish.
            For Each wkPrm_strRyoNm In prm_listRyoNm.Values
                intRyoNmIdx = intRyoNmIdx + 1
                ' Field 0 of the "name TAB major TAB minor" key is the dish name.
                strs = wkPrm_strRyoNm.Split(CChar(vbTab))

                intColIdx = CInt(c_list_col.ryo)
                subDataItemSetRyoNmRyoSks3(intColIdx, intRowIdx, strs(0))
                intColIdx = CInt(c_list_col.sks)
                subDataItemSetRyoSksAll(intColIdx, intRowIdx, prm_srtRyoSksInfo(intRyoNmIdx))
                intRowIdx += 1
            Next
            ' Hands back the row after the last dish so that the caller can continue below this
            ' group.
            prm_row_idx = intRowIdx

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '*******************************************************************
    '機能      :献立の料理一覧の献立情報のデータをスプレッドにセットする
    '*******************************************************************
    Private Sub subDataItemSetChoDai(ByVal prm_col_idx As Integer, _
                                     ByVal prm_row_idx As Integer, _
                                     ByVal prm_strChoDaiNm As String, _
                                     ByVal prm_row_outcnt As Integer _
                                    )
        Dim intColIdx, intRowIdx As Integer

        Try
            intColIdx = prm_col_idx
            intRowIdx = prm_row_idx

            subDataItemSet(intColIdx, intRowIdx, prm_strChoDaiNm, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '*******************************************************************
    '機能      :献立の料理一覧の料理、料理数のスプレッドにセットする
    '*******************************************************************
    Private Sub subDataItemSetRyoNmRyoSks3(ByVal prm_col_idx As Integer, _
                                           ByVal prm_row_idx As Integer, _
                                           ByVal prm_strRyoNm As String _
                                          )
        Try
            Dim intColIdx As Integer = prm_col_idx
            Dim intRowIdx As Integer = prm_row_idx

            ' A blank dish name leaves the cell empty.
            If Trim(prm_strRyoNm) = "" Then Exit Sub

            subDataItemSet(intColIdx, intRowIdx, prm_strRyoNm, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '*******************************************************************
    '機能      :献立の料理一覧の食数（日ごとの食数）のスプレッドにセットする
    '*******************************************************************
    Private Sub subDataItemSetRyoSksAll(ByVal prm_col_idx As Integer, _
                                        ByVal prm_row_idx As Integer, _
                                        ByVal prm_srtRyoSksInfo As srtRyoSksInfo _
                                       )
        Dim intColIdx, intRowIdx As Integer
        Dim lngRyoSksTotal As Long
        Dim intDayIdx As Integer

        Try
            intColIdx = prm_col_idx
            intRowIdx = prm_row_idx
            lngRyoSksTotal = 0

            If IsNothing(prm_srtRyoSksInfo) Then Exit Sub
            ' Day slot d goes to column 3+d-1, so with 31 days the counts fill columns 3-33 and
            ' the total fills 34. Zero counts leave the cell blank, but they are still summed.
            For intDayIdx = 1 To pri_intColDayMax
                If prm_srtRyoSksInfo.intRyoSks(intDayIdx) > 0 Then
                    subDataItemSet(intColIdx, intRowIdx, prm_srtRyoSksInfo.intRyoSks(intDayIdx), AdvanceSoftware.VBReport7.xlColor.Automatic)
                End If
                ' The total is held in a Long, so summing Integer counts across the days cannot
                ' overflow.
                lngRyoSksTotal = lngRyoSksTotal + prm_srtRyoSksInfo.intRyoSks(intDayIdx)
                intColIdx = intColIdx + 1
            Next

            ' The total is always written to column 34, even when it is 0 or fewer day columns are
            ' in use.
            intColIdx = c_list_col.sks_ttl
            subDataItemSet(intColIdx, intRowIdx, lngRyoSksTotal, AdvanceSoftware.VBReport7.xlColor.Automatic)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub


    '処理概要:献立、食事の基本情報データをスプレッドにセット
    Protected Sub subPageEndProc(ByVal prm_intOutputCntRow As Integer)
        Try
            Dim intColIdx As Integer = 0
            Dim intRowIdx As Integer = 0
            Dim intEndRowIdx As Integer = 0

            ' The variable names are swapped. The call passes 6 header rows, 34 columns, 43 rows
            ' per page and the last used row.
            intColIdx = c_list.row_max
            intRowIdx = c_list_col.sks_ttl
            intEndRowIdx = prm_intOutputCntRow
            subNewPageLineRyoSks3(6, intRowIdx, intColIdx, intEndRowIdx, 0, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Function fncInitRyoSksInfo() As srtRyoSksInfo
        Try
            Dim srt As srtRyoSksInfo = Nothing
            ' ReDim gives slots 0..pri_intColDayMax, so one array per dish covers every day slot
            ' from pri_intColDayMax.
            ReDim srt.intRyoSks(pri_intColDayMax)
            For i As Integer = 1 To pri_intColDayMax
                srt.intRyoSks(i) = 0
            Next
            Return srt
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Adds page breaks to a sheet taller than one page. It also repeats the header block and,
    ''' where a page starts mid-group, the group-name row. Row indexes are shifted as rows are
    ''' inserted.
    ''' </summary>
    Private Sub subNewPageLineRyoSks3(ByVal prm_intHeaderRowCnt As Integer, _
                                      ByVal prm_intMaxColCnt As Integer, _
                                      ByVal prm_intMaxRowCnt As Integer, _
                                      ByVal prm_intTotalRowCnt As Integer, _
                                      Optional ByVal prm_intFooterRowCnt As Integer = 0, _
                                      Optional ByVal prm_blnHeadCopy As Boolean = False)
        Try
            Dim intRow As Integer = 0
            Dim intInsRowCnt As Integer = 0
            Dim intHeadRowCnt As Integer = 0
            Dim intZenkaiRowIdx As Integer = 0
            Dim intZenkaiRowCnt As Integer = 0
            Dim intRowIdx As Integer = 0
            Dim blnBreak As Boolean = False
            Dim blnNull As Boolean = False
            Dim intTotalRowCnt As Integer
            Dim intAddRowCnt As Integer

            ' A sheet of at most prm_intMaxRowCnt rows fits on one page, so nothing is inserted.
            If prm_intTotalRowCnt <= prm_intMaxRowCnt Then Exit Sub

            intAddRowCnt = prm_intMaxRowCnt + prm_intFooterRowCnt
            intTotalRowCnt = prm_intTotalRowCnt + prm_intFooterRowCnt

            ' i counts the original data rows. intInsRowCnt and intHeadRowCnt add the rows
            ' inserted so far, so intZenkaiRowIdx points at the current row in the grown sheet.
            For i As Integer = 1 To prm_intTotalRowCnt - prm_intHeaderRowCnt
                intRowIdx = intRowIdx + 1
                intZenkaiRowIdx = prm_intHeaderRowCnt + i + intInsRowCnt + intHeadRowCnt
                ' A non-empty column 1 marks a group-name row, and intRow keeps the last one seen
                ' so that it can be copied onto the next page.
                If fncGetCellObj(CInt(c_list_col.cho_dai), intZenkaiRowIdx).Value <> "" Then
                    intRow = intZenkaiRowIdx
                    blnBreak = True
                Else
                    blnBreak = False
                End If

                ' An empty dish cell (column 2) marks a separator row, so no group name is
                ' repeated before it.
                If fncGetCellObj(CInt(c_list_col.ryo), intZenkaiRowIdx).Value <> "" Then
                    blnNull = False
                Else
                    blnNull = True
                End If

                ' A page breaks after 43 rows. A group-name row that would be the 43rd row is also
                ' pushed to the next page, so a group never starts on a page's last line. The
                ' limit is c_list.row_max, while the early exit above uses the parameter, and the
                ' only caller passes 43 for both.
                If intRowIdx > c_list.row_max Or _
                   (intRowIdx = c_list.row_max And blnBreak = True) Then

                    intZenkaiRowCnt = intZenkaiRowIdx
                    fncGetCellObj(CInt(c_list_col.cho_dai), intZenkaiRowCnt).Break = True
                    ' The row that starts the new page counts as its first row.
                    intRowIdx = 1

                    ' If the break falls on a group-name row, the header rows inserted below push
                    ' that row down, so intRow is moved with it.
                    If blnBreak = True Then
                        If pro_srtCdtn.PrintKind = e_print_kind.preview Or _
                            prm_blnHeadCopy = True Then
                            intRow = intRow + prm_intHeaderRowCnt
                        End If
                    End If

                    If pro_srtCdtn.PrintKind = e_print_kind.preview Or _
                       pro_srtCdtn.PrintKind = e_print_kind.print Then
                        ' Draws a medium border under the last row of the finished page.
                        subSetLineBottom(CInt(c_list_col.cho_dai), c_list_col.sks_ttl, intZenkaiRowCnt - 1, AdvanceSoftware.VBReport7.BorderStyle.Medium, AdvanceSoftware.VBReport7.xlColor.Black, False)
                        'おりげなし
                        If blnBreak = False And blnNull = False Then
                            ' Mid-group breaks copy the group-name row to the top of the new page.
                            ' The extra row is counted on the page and in intInsRowCnt.
                            subRowInsertCopied(intRow, intZenkaiRowCnt)

                            intRowIdx = intRowIdx + 1
                            intInsRowCnt = intInsRowCnt + 1
                        End If
                    End If


                    If pro_srtCdtn.PrintKind = e_print_kind.preview Or _
                       prm_blnHeadCopy = True Then
                        ' Inserts header rows 6 down to 1 at the break row, copies the block of
                        ' rows 1-6 and columns 1-34 into it, and sets the seal just above.
                        For j = prm_intHeaderRowCnt To 1 Step -1
                            subRowInsertCopied(j, intZenkaiRowCnt)
                        Next

                        subDataCopy(1, 1, prm_intMaxColCnt, prm_intHeaderRowCnt)
                        subDataPaste(1, intZenkaiRowCnt)

                        subHeaderOuinSet(intZenkaiRowCnt - 1)

                        ' Later row indexes are shifted by the inserted header rows.
                        intHeadRowCnt = intHeadRowCnt + prm_intHeaderRowCnt
                    End If
                End If
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

End Class
