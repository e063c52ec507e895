''' <summary>
''' Holds the shared querying and header logic for a report built on clsBasePrint, and leaves the
''' detail layout to subclasses. A caller stores the selection in pro_srtCdtn through
''' subSetCondition before the base print flow runs, because the initialization hook, the data hook
''' and every helper read it. The initialization hook sets the first detail row and caches the
''' facility name. The data hook loads T_献立予定食品 rows for a vendor code range, and the header hook
''' fills the title block and then calls the overridable list-header hook. Subclasses supply the
''' column positions and pro_intRowMax, then use fncGetRowCnt, subPageFormat, fncChkFirstRow and
''' subGetBikou while writing rows in subOvrDataSet.
''' </summary>
Public Class clsPrintHacchu
    Inherits clsBasePrint

    ''' <summary>
    ''' Column positions for the header items. The base never assigns them, so each subclass sets
    ''' them in its constructor before any header is written.
    ''' </summary>
    Protected pro_intCol_title As Integer
    Protected pro_intCol_gyosha As Integer
    Protected pro_intCol_tel_fax As Integer
    Protected pro_intCol_date_YM As Integer
    Protected pro_intCol_school As Integer
    Protected pro_intCol_eiyoshi As Integer
    Protected pro_intCol_print_date As Integer
    Protected pro_intCol_ouin As Integer

    ''' <summary>
    ''' Number of detail rows one page template holds, read by subPageFormat and fncChkFirstRow; a
    ''' value of zero makes the Mod in fncChkFirstRow throw.
    ''' </summary>
    Protected pro_intRowMax As Integer
    ''' <summary>
    ''' Facility name for the header, filled once by fncOvrInitBefore.
    ''' </summary>
    Protected pro_strSisetuNm As String
    ''' <summary>
    ''' Text appended after a tab to the grouping argument of fncOvrGetDataTable only; fncGetRowCnt
    ''' sends the flag and tab without it.
    ''' </summary>
    Protected pro_strGroupBy As String

    ''' <summary>
    ''' Selection conditions shared by every query and header method; only subSetCondition fills
    ''' them.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Must run before the print flow, since fncGetSisetuNm reads intSchoolNo.Length and an unset
    ''' array fails there. The arrays are stored by reference, so later changes made by the caller
    ''' show through.
    ''' </summary>
    Public Sub subSetCondition( _
    ByVal prm_intSchoolNo() As Integer, _
    ByVal prm_intEdaNo() As Integer, _
    ByVal prm_strDateS As String, _
    ByVal prm_strDateE As String, _
    ByVal prm_intGyoCdS As Integer, _
    ByVal prm_intGyoCdE As Integer, _
    ByVal prm_blnShukei As Boolean, _
    ByVal prm_blnEiyousi As Boolean, _
    ByVal prm_blnMarume As Boolean)

        pro_srtCdtn.intSchoolNo = prm_intSchoolNo
        pro_srtCdtn.intEdaNo = prm_intEdaNo
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.intGyoCdS = prm_intGyoCdS
        pro_srtCdtn.intGyoCdE = prm_intGyoCdE
        pro_srtCdtn.blnShukei = prm_blnShukei
        pro_srtCdtn.blnEiyoushi = prm_blnEiyousi
        pro_srtCdtn.blnMarume = prm_blnMarume

    End Sub

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' Runs before data is read. It places the first detail row at c_list_com.row_start_item (row
    ''' 9), below the header rows written by subOvrHeadItemSet, and caches the facility name.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            Call subSetRowStart(c_list_com.row_start_item)

            '施設名称取得
            pro_strSisetuNm = fncGetSisetuNm()

            Return True
        Catch ex As clsShard.ThrowException
            ' An already wrapped ThrowException gets this class and method appended to its route
            ' and is rethrown unchanged, so the route lists each method it passed through.
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped once, keeping its message, the original as inner
            ' exception and the place it was raised.
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            Dim strWhere As String = ""
            Dim strGroupBy As String

            ' Base filter from the shared helper covers school numbers, branch numbers and the
            ' date range; the clauses below are appended to it, each ending with a newline.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere( _
            "T_献立予定食品", _
            pro_srtCdtn.intSchoolNo, _
            pro_srtCdtn.intEdaNo, _
            pro_srtCdtn.srtDate.strS, _
            pro_srtCdtn.srtDate.strE)

            '個付フラグ
            strWhere &= " AND (T_献立予定食品.個付フラグ = 0 OR " & _
            "(T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 <> 0))" & System.Environment.NewLine

            ' With the 個付フラグ clause above, this keeps rows whose flag is 0, or is 1 with a nonzero
            ' 個付番号, and drops rows without a positive 発注量.
            strWhere &= " AND T_献立予定食品.発注量 > 0" & System.Environment.NewLine

            ' The vendor range is inclusive at both ends, and a start greater than the end matches
            ' no rows.
            strWhere &= " AND T_献立予定食品.発注業者コード BETWEEN " & _
            pro_srtCdtn.intGyoCdS & " AND " & _
            pro_srtCdtn.intGyoCdE & System.Environment.NewLine

            ' The integer is converted implicitly to the text "1" or "0" and becomes the first
            ' tab-separated part of the grouping argument.
            If pro_srtCdtn.blnShukei = True Then
                strGroupBy = 1
            Else
                strGroupBy = 0
            End If

            ' Query kind p_Print25 on ChunDB; the grouping argument is the flag, a tab, then
            ' pro_strGroupBy.
            Return pro_clsDb.fncGetTblData( _
            clsEnum.e_data_kind.p_Print25, _
            "", _
            strWhere, _
            "", _
            strGroupBy & vbTab & pro_strGroupBy, _
            "", _
            clsEnum.e_db_kind.ChunDB)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function


    ''' <summary>
    ''' Writes the fixed header from the top down: title on row 1, date range on row 3, print date
    ''' on row 4 and facility name on row 5. pro_sys_inf.eiyoushi goes on row 6 only when
    ''' blnEiyoushi is set, and the list-header hook runs last.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer = 1

            Call subHeadItemSetTitle( _
            pro_intCol_title, intRow, "")

            intRow += 2

            ' Both range ends go through fncGetYmdJp with the same flags and are joined with a
            ' full-width tilde.
            Call subHeadItemSetItem( _
            pro_intCol_date_YM, _
            intRow, _
            pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, False, True) & " ～ " & _
            pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strE, False, True), _
            False)

            intRow += 1

            Call subHeadItemSetPrintDate( _
            pro_intCol_print_date, intRow)

            intRow += 1

            Call subHeadItemSetItem( _
            pro_intCol_school, _
            intRow, _
            pro_strSisetuNm, _
            False)

            intRow += 1

            If pro_srtCdtn.blnEiyoushi = True Then
                Call subHeadItemSetItem( _
                pro_intCol_eiyoshi, _
                intRow, _
                pro_sys_inf.eiyoushi, _
                False)
            End If

            Call subOvrHeadItemSet_List()

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Empty hook for list headings; subclasses override it, and it runs after the fixed header
    ''' items.
    ''' </summary>
    Protected Overridable Sub subOvrHeadItemSet_List()
    End Sub

    ''' <summary>
    ''' Grows the page template for one vendor group. With pro_intRowMax 35 and a group of 40 rows,
    ''' the loop runs from 36 to 40 and calls subRowInsertCopied five times with rows start+1 and
    ''' start+2. A group of 35 or fewer rows leaves the sheet untouched.
    ''' </summary>
    Protected Sub subPageFormat( _
    ByVal prm_RowCnt As Integer)
        Try
            'グループの行数が最大行数を超える場合、行を挿入し、ページを送る
            If prm_RowCnt > pro_intRowMax Then
                For intCnt As Integer = pro_intRowMax + 1 To prm_RowCnt
                    Call subRowInsertCopied(1 + fncGetRowStart, 2 + fncGetRowStart)
                Next
            End If
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the rows one vendor will print so that subPageFormat can size the page before the
    ''' rows are written. It reuses the main filters with an exact vendor code in place of the range
    ''' and returns 0 when nothing matches.
    ''' </summary>
    Protected Function fncGetRowCnt( _
    ByVal prm_GyoushaCd As Integer)
        Try
            Dim intRowCnt As Integer = 0
            Dim strWhere As String = ""
            Dim strGroupBy As String
            Dim tbl As DataTable
            strWhere = pro_clsPrintFunc.fncGetSqlWhere( _
            "T_献立予定食品", _
            pro_srtCdtn.intSchoolNo, _
            pro_srtCdtn.intEdaNo, _
            pro_srtCdtn.srtDate.strS, _
            pro_srtCdtn.srtDate.strE)

            '個付フラグ
            strWhere &= " AND (T_献立予定食品.個付フラグ = 0 OR " & _
            "(T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 <> 0))" & _
            System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.発注量 > 0" & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.発注業者コード = " & _
            prm_GyoushaCd & System.Environment.NewLine

            If pro_srtCdtn.blnShukei = True Then
                strGroupBy = 1
            Else
                strGroupBy = 0
            End If


            ' Same query kind and grouping flag as the main query, but the grouping argument ends
            ' after the tab.
            tbl = pro_clsDb.fncGetTblData( _
            clsEnum.e_data_kind.p_Print25, _
            "", _
            strWhere, _
            "", _
            strGroupBy & vbTab, _
            "", _
            clsEnum.e_db_kind.ChunDB)

            ' The table is disposed as soon as its row count has been read.
            Using tbl

                If tbl.Rows.Count > 0 Then
                    intRowCnt = tbl.Rows.Count
                End If

            End Using
            Return intRowCnt

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' One school gives that school's name from fncGetSstNm, several schools give
    ''' pro_sys_inf.shoyusha, and an empty array leaves the empty string.
    ''' </summary>
    Protected Function fncGetSisetuNm() As String
        Try
            fncGetSisetuNm = ""

            If pro_srtCdtn.intSchoolNo.Length = 1 Then
                fncGetSisetuNm = pro_clsPrintFunc.fncGetSstNm( _
                pro_srtCdtn.intSchoolNo(0))
            ElseIf pro_srtCdtn.intSchoolNo.Length > 1 Then
                fncGetSisetuNm = pro_sys_inf.shoyusha
            End If

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Looks up 備考 for one grouped row by matching every key column of that row within the current
    ''' selection; subclasses call it when blnShukei is set.
    ''' </summary>
    Protected Sub subGetBikou( _
    ByVal prm_dtRow As DataRow, _
    ByRef prm_strBikou As String)
        Try
            Dim strWhere As String = ""
            Dim tbl As DataTable

            strWhere = pro_clsPrintFunc.fncGetSqlWhere( _
            "T_献立予定食品", _
            pro_srtCdtn.intSchoolNo, _
            pro_srtCdtn.intEdaNo, _
            pro_srtCdtn.srtDate.strS, _
            pro_srtCdtn.srtDate.strE)

            '個付フラグ
            strWhere &= " AND (T_献立予定食品.個付フラグ = 0 OR " & _
            "(T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 <> 0))" & _
            System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.発注量 > 0" & System.Environment.NewLine

            ' Placeholders {0} to {11} are filled by String.Format below; text values are quoted
            ' and numeric ones are not.
            strWhere &= " AND T_献立予定食品.発注業者コード = {0} " & _
            System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.納品日 = '{1}' " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.納品時刻 = '{2}' " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.献立日 = '{3}' " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.食品群 = {4} " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.食品コード = {5} " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.食品枝番 = '{6}' " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.個付フラグ = {7} " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.個付内容量 = {8} " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.発注量単位 = {9} " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.発注量単価 = {10} " & System.Environment.NewLine

            strWhere &= " AND T_献立予定食品.産地コード = {11} " & System.Environment.NewLine

            ' Integer.Parse fails on non-numeric cell text, which surfaces as a wrapped
            ' ThrowException. The flag becomes 1 for True and 0 otherwise, matching the 0/1 form
            ' of the other clauses.
            strWhere = String.Format(strWhere, _
            Integer.Parse(prm_dtRow.Item("発注業者コード")), _
            prm_dtRow.Item("納品日").ToString, _
            prm_dtRow.Item("納品時刻").ToString, _
            prm_dtRow.Item("献立日").ToString, _
            Integer.Parse(prm_dtRow.Item("食品群")), _
            Integer.Parse(prm_dtRow.Item("食品コード")), _
            prm_dtRow.Item("食品枝番").ToString, _
            If(prm_dtRow.Item("個付フラグ") = True, 1, 0), _
            prm_dtRow.Item("個付内容量"), _
            Integer.Parse(prm_dtRow.Item("発注量単位")), _
            prm_dtRow.Item("発注量単価"), _
            Integer.Parse(prm_dtRow.Item("産地コード")))

            ' Query kind p_Print26, with no grouping argument.
            tbl = pro_clsDb.fncGetTblData( _
            clsEnum.e_data_kind.p_Print26, _
            "", _
            strWhere, _
            "", _
            "", _
            "", _
            clsEnum.e_db_kind.ChunDB)

            Using tbl
                ' Only the first match's 備考 is taken; with no match the caller's string keeps its
                ' previous value.
                If tbl.Rows.Count > 0 Then
                    prm_strBikou = tbl.Rows(0).Item("備考").ToString
                End If
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The base writes no rows; subclasses override this to lay out the table.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet( _
    ByVal prm_dt As System.Data.DataTable)
    End Sub

    ''' <summary>
    ''' True for the first row of each block of prm_intRowMax rows. With a maximum of 35, rows 1, 36
    ''' and 71 leave remainder 1. A maximum of 1 never gives True, and 0 throws on the Mod.
    ''' </summary>
    Protected Function fncChkFirstRow( _
    ByVal prm_intRow As Integer, _
    ByVal prm_intRowMax As Integer) As Boolean

        Try
            Return IIf(prm_intRow Mod prm_intRowMax = 1, True, False)
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Selection conditions; srtDate carries the start and end date strings that every query and
    ''' the header use.
    ''' </summary>
    Protected Structure srtCdtn
        Public intSchoolNo() As Integer
        Public intEdaNo() As Integer
        Public strDate As String
        Public srtDate As CdtnSub_RangeDt
        Public intGyoCdS As Integer
        Public intGyoCdE As Integer
        Public blnShukei As Boolean
        Public blnEiyoushi As Boolean
        Public blnMarume As Boolean
    End Structure

    ''' <summary>
    ''' Fixed sheet rows; row_start_item is where detail rows begin.
    ''' </summary>
    Protected Enum c_list_com As Integer
        row_start_header = 1
        row_start_header_m = 8
        row_start_item = 9
    End Enum

End Class
