' Prints nutrient requirement values grouped by age group, activity level and sex, with one page
' for each facility, food type and registration date, and closes every page with a TOTAL line and
' per-person averages. The caller stores the selection with subSetCondition, and clsBasePrint
' calls the overriding methods. fncOvrGetDataTable builds the nutrient list pro_eiyoka and the
' extra SELECT text pro_EiyoSelectSql, and subOvrDataSet needs both, so the data query must run
' before the data is set. subOvrDataSet walks the sorted rows with control breaks, keeps running
' sums in srtPrintSumMeisai and srtPrintTotalMeisai, and turns each finished group into a
' formatted srtPrintMeisai. subOutputDataHead and subOutputData then write these to the sheet.
' Nutrients 3 and 7 each bring two extra entries, so every loop over output nutrients keeps an
' offset to find the matching pro_eiyoka entry and result column.
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
Imports AdvanceSoftware.VBReport7


Public Class clsHPrintNenreibetuSessyuAvg_2
    Inherits clsBasePrint
    '=================================================================================
    '機能：年齢別栄養所要量平均帳票
    '=================================================================================

#Region "列挙体／構造体定義"
    '*********************
    '*  列挙体(帳票専用)
    '*********************
    Private Enum c_header_col
        '施設情報
        title = 1
        ''' <summary>
        ''' title, shisetsu and shokushu share column 1 (VB allows repeated enum values);
        ''' subOvrHeadItemSet tells them apart only by the counter it passes with each one.
        ''' </summary>
        shisetsu = 1
        shokushu = 1

        ''' <summary>
        ''' Column of the 作成日 text, which subOutputData writes on row 3 from the first entry of each
        ''' page; it is also passed to subNewPageLine.
        ''' </summary>
        addDate = 7

        ''' <summary>
        ''' Print date column, used by subOvrHeadItemSet and passed to subNewPageLine together with
        ''' addDate.
        ''' </summary>
        print_date = 29

        '院内情報
        ouin = 24
        ''' <summary>
        ''' The two offsets are passed with ouin to subHeadItemSetOuin_S.
        ''' </summary>
        ouin_offx = 13
        ouin_offy = 0
    End Enum

    Private Enum c_list
        row_start_header = 1
        col_start_header_m = 1

        ''' <summary>
        ''' First detail row, given to subSetRowStart in fncOvrInitBefore; subOutputDataHead writes
        ''' the nutrient names and units on rows 6 and 7, just above it.
        ''' </summary>
        row_start_item = 8
        row_max = 33

        ''' <summary>
        ''' Number of lines a page holds before subPageFormat inserts rows; subPageFormat uses the
        ''' literal 26 for the same number, so the enum value and those literals must change
        ''' together.
        ''' </summary>
        row_max_m = 26
        col_max = 29
    End Enum

    '明細列
    Private Enum c_list_col
        nennrei = 1     '年齢
        shintailv = 2   '身体活動レベル
        sex = 3         '性別
        ninnzu = 4      '人数

        ''' <summary>
        ''' First per-person nutrient column: output nutrient i goes to column 5 + i and its
        ''' weighted sum to 17 + i, twelve columns further right. The two blocks stay apart only
        ''' while pro_EiyokaCnt is at most 12.
        ''' </summary>
        eiyouka1 = 5    '栄養価開始
    End Enum

    '*********************
    '*  構造体(帳票専用)
    '*********************
    Protected Structure srtCdtn
        ''' <summary>
        ''' The facility number filters the query in fncOvrGetDataTable, and the name is printed in
        ''' the header.
        ''' </summary>
        Dim srtShisetsu As CdtnSub_No
        ''' <summary>
        ''' The food type number filters the query, and the name is printed on the third header
        ''' line.
        ''' </summary>
        Dim srtShokushu As CdtnSub_No
        ''' <summary>
        ''' 0 leaves the activity level unfiltered in fncOvrGetDataTable; any other value must equal
        ''' 身体活動レベル.
        ''' </summary>
        Dim intShintailv As Integer
        Dim intYosiki As Integer
        Dim printKind As e_print_kind
    End Structure

    ''' <summary>ヘッダー印刷内容</summary>
    Protected Structure srtPrintHead
        Dim strTitle As String                             '帳票タイトル
    End Structure

    ''' <summary>
    ''' One printed line. For a group line, strEiyouKa holds the summed per-person values and
    ''' strEiyouKaSum the sums weighted by head count. For the TOTAL line (strNennrei = "TOTAL")
    ''' they hold the page's weighted totals and the per-person averages. Both arrays have
    ''' pro_EiyokaCnt elements, formatted to each nutrient's decimal places.
    ''' </summary>
    Protected Structure srtPrintMeisai
        Dim strShintaiLv As String
        Dim strAddDate As String
        '年齢
        Dim strNennrei As String
        '性別
        Dim strSex As String
        '人数
        Dim strNinnzu As String
        '栄養価
        Dim strEiyouKa() As String
        Dim strEiyouKaSum() As String
    End Structure

    ''' <summary>
    ''' Running sums for the group of rows that share age, activity level and sex. The label fields
    ''' are overwritten by every row, so they end up holding the group's last row.
    ''' </summary>
    Protected Structure srtPrintSumMeisai
        Dim strShintaiLv As String
        Dim strAddDate As String
        '年齢
        Dim strNennrei As String
        '性別
        Dim strSex As String
        '人数
        Dim intSumNinnzu As Integer
        '栄養価
        Dim dblSumEiyouKa() As Double
        Dim dblSumEiyouKaSum() As Double
    End Structure

    ''' <summary>
    ''' Running sums for the current page. intTotalNinnzu and dblTotalEiyouKaSum grow with each
    ''' closed group; dblTotalEiyouKaAvg is set only when the page closes.
    ''' </summary>
    Protected Structure srtPrintTotalMeisai
        '人数
        Dim intTotalNinnzu As Integer

        Dim dblTotalEiyouKaSum() As Double
        Dim dblTotalEiyouKaAvg() As Double
    End Structure
#End Region

#Region "メンバー変数定義"
    Protected pro_clsHPrintFunc As clsHPrintFunc
    Protected pro_srtCdtn As srtCdtn


    ''' <summary>
    ''' Count of output nutrients, which is the row count of the configured output list. pro_eiyoka
    ''' is two longer for each of nutrients 3 and 7 present, so any code indexing pro_eiyoka by
    ''' output position adds an offset.
    ''' </summary>
    Protected pro_EiyokaCnt As Integer = 0
    ''' <summary>
    ''' SELECT column fragments, each starting with a comma. There is one per pro_eiyoka entry, in
    ''' the same order, and fncOvrGetDataTable appends to the string without resetting it.
    ''' </summary>
    Protected pro_EiyoSelectSql As String = ""

    ''' <summary>
    ''' Nutrient descriptors: every output nutrient in list order, followed directly by the two
    ''' extra nutrients fetched for nutrient 3 or 7.
    ''' </summary>
    Protected pro_eiyoka() As srtEiyoka

    Protected pro_Kijun() As Double
#End Region

#Region "メンバープロパティ定義"
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Hands the form to clsBasePrint and creates the clsHPrintFunc helper bound to this instance.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
#End Region

#Region "publicメソッド"
    ''' <summary>
    ''' Copies the selection into pro_srtCdtn. Call it before printing, because the query filter and
    ''' the header read these values.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
         ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, ByVal prm_ShintaiLv As Integer, ByVal prm_intYosiki As Integer, _
         ByVal prm_printkind As e_print_kind)
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pro_srtCdtn.intShintailv = prm_ShintaiLv
        pro_srtCdtn.intYosiki = prm_intYosiki

        pro_srtCdtn.printKind = prm_printkind
    End Sub
#End Region

#Region "privateメソッド"
    ''' <summary>
    ''' 帳票ごとの初期処理(帳票別)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try

            'スタート行設定
            subSetRowStart(c_list.row_start_item)

            '成功値セット
            Return True
        Catch ex As ThrowException
            ' A ThrowException gets this class and method added to its route and is rethrown; any
            ' other exception is wrapped in a new ThrowException below. The other methods here
            ' that have a Try block follow the same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Reads the configured output nutrients into pro_eiyoka and the SELECT text, then queries
    ''' requirement rows for the chosen facility and food type. subOvrDataSet reads the result's
    ''' nutrient columns by position, counting from column 8 in the order pro_EiyoSelectSql lists
    ''' them.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim intDataCd As Integer
        Dim strWhere As String
        Dim strOrder As String
        Dim dt_m_out_eiyoka As DataTable
        Dim intLoop As Integer
        Dim intEiyoLoop As Integer
        Dim intEiyoka As Integer
        Dim strSql_eiyoka_group As String
        Dim strSql_eiyoka_ADD_group As String
        Dim strSql_Sel As String
        Dim strSql_Sel_For As String
        Dim strSql_Sel_ADD_For As String
        Dim strSql_join As String

        Dim dt_m_eiyoka As DataTable
        Dim intHoleLoop As Integer

        Dim strDeci_keta As String

        Try
            ''②)栄養価テーブル 
            '栄養価名称を取得
            strWhere = "画面帳票番号 IN ({0}) AND デフォルト区分 = {1} "
            ' Picks the output nutrients set up for this report's number whose デフォルト区分 is 1.
            strWhere = String.Format(strWhere, CInt(clsEnum.e_gmn_prt_no.p_hNenreibetuSessyuAvg_2), 1)

            dt_m_out_eiyoka = pro_clsDb.fncGetTblData(e_data_kind.m_out_eiyoka, "", strWhere, "", "", "", e_db_kind.cot_Base)

            ' The Finally disposes the output-nutrient table whether or not building the SQL
            ' succeeds.
            Try
                ' Template for nutrient 0: 栄養価1, with NULL treated as 0, multiplied by {0} and
                ' rounded to a whole number.
                strSql_eiyoka_group = "ROUND(" & _
                 "CASE WHEN " & _
                 "M_栄養所要量.栄養価1 IS NULL THEN 0 " & _
                 "ELSE " & _
                 "M_栄養所要量.栄養価1 " & _
                 "END " & _
                 "* {0} ,0) "
                ' Template for all other nutrients: 栄養価{0}, with NULL as 0, rounded to {1} places,
                ' where {1} is the nutrient's 小数桁.
                strSql_eiyoka_ADD_group = "ROUND(" & _
                 "CASE WHEN " & _
                 "M_栄養所要量.栄養価{0} IS NULL THEN 0 " & _
                 "ELSE " & _
                 "M_栄養所要量.栄養価{0} " & _
                 "END " & _
                 ",{1}) "

                '合計
                strSql_Sel = "," & strSql_eiyoka_group & "AS [栄養価0]" & System.Environment.NewLine

                ' Example: nutrient 5 with 小数桁 1 gives ",ROUND(CASE WHEN M_栄養所要量.栄養価5 IS NULL THEN
                ' 0 ELSE M_栄養所要量.栄養価5 END ,1) AS [栄養価5]" followed by a newline.
                strSql_Sel_For = "," & strSql_eiyoka_ADD_group & "AS [栄養価{0}]" & System.Environment.NewLine

                '追加	
                strSql_Sel_ADD_For = "," & strSql_eiyoka_ADD_group & "AS [栄養価{0}_ADD]" & System.Environment.NewLine

                strDeci_keta = ""

                strSql_join = ""

                ' Counts only output nutrients; the extra entries added below for 3 and 7 are not
                ' included.
                pro_EiyokaCnt = dt_m_out_eiyoka.Rows.Count

                '栄養価ループ（選択されている栄養価数分)
                intEiyoka = -1
                intEiyoLoop = 0
                ' intEiyoka is the last filled index of pro_eiyoka. It runs ahead of intLoop by 2
                ' for each nutrient 3 or 7 already handled.
                For intLoop = 0 To dt_m_out_eiyoka.Rows.Count - 1
                    intEiyoka = intEiyoka + 1
                    ' ReDim Preserve grows the array by one element and keeps the earlier entries.
                    ReDim Preserve pro_eiyoka(intEiyoka)
                    With pro_eiyoka(intEiyoka)
                        .no = dt_m_out_eiyoka.Rows(intLoop)("栄養価番号")
                        intEiyoLoop = .no
                        .name = dt_m_out_eiyoka.Rows(intLoop)("略称")
                        .tani = dt_m_out_eiyoka.Rows(intLoop)("表示単位").ToString
                        .deci_keta = dt_m_out_eiyoka.Rows(intLoop)("小数桁")
                        .netu_ritu = dt_m_out_eiyoka.Rows(intLoop)("熱損耗率")

                        strDeci_keta = .deci_keta.ToString

                        ' Nutrient 0 gets the multiplied template; every other number gets the
                        ' plain template with its own 小数桁.
                        Select Case .no
                            Case 0
                                ' pub_strKj is put straight into the SQL text as the multiplier.
                                strSql_join = String.Format(strSql_Sel, pub_strKj)

                            Case Else
                                strSql_join = String.Format(strSql_Sel_For, .no.ToString, strDeci_keta)
                        End Select
                        ' Fragments are appended in the same order as entries enter pro_eiyoka,
                        ' which keeps result columns and descriptors aligned.
                        pro_EiyoSelectSql = pro_EiyoSelectSql & strSql_join

                        '栄養価番号が3,7のとき追加分を取得
                        Select Case intEiyoLoop
                            ' For 3 and 7, the two nutrients named in the IN clause are added
                            ' right after, both to pro_eiyoka and to the SELECT under an _ADD
                            ' alias. The offset of 2 used in the other methods matches these two
                            ' numbers.
                            Case 3, 7
                                'SQL文文字取得(栄養価)
                                strWhere = "M_栄養価.栄養価番号 IN ({0}) "
                                If intEiyoLoop = 3 Then
                                    strWhere = String.Format(strWhere, CInt(clsEnum.e_eiyo_no.TANPAKU_D) & ", " & _
                                                             CInt(clsEnum.e_eiyo_no.TANPAKU_S))
                                Else
                                    strWhere = String.Format(strWhere, CInt(clsEnum.e_eiyo_no.SHISHITSU_D) & ", " & _
                                                             CInt(clsEnum.e_eiyo_no.SHISHITSU_S))
                                End If

                                ' Number 3 fetches the TANPAKU_D and TANPAKU_S descriptors; number
                                ' 7 fetches SHISHITSU_D and SHISHITSU_S.
                                dt_m_eiyoka = pro_clsDb.fncGetTblData(e_data_kind.m_eiyoka, "", strWhere, "", "", "", e_db_kind.cot_Base)

                                Try
                                    ' Rows are added in the order the query returns them, and
                                    ' intEiyoka keeps climbing so they sit directly after the
                                    ' nutrient that pulled them in.
                                    For intHoleLoop = 0 To dt_m_eiyoka.Rows.Count - 1
                                        intEiyoka += 1
                                        ReDim Preserve pro_eiyoka(intEiyoka)
                                        With pro_eiyoka(intEiyoka)
                                            .no = dt_m_eiyoka.Rows(intHoleLoop)("栄養価番号")
                                            .name = dt_m_eiyoka.Rows(intHoleLoop)("略称")
                                            .tani = dt_m_eiyoka.Rows(intHoleLoop)("表示単位").ToString
                                            .deci_keta = dt_m_eiyoka.Rows(intHoleLoop)("小数桁")
                                            .netu_ritu = dt_m_eiyoka.Rows(intHoleLoop)("熱損耗率")

                                            strDeci_keta = .deci_keta.ToString


                                            '追加
                                            strSql_join = String.Format(strSql_Sel_ADD_For, .no.ToString, strDeci_keta)

                                            pro_EiyoSelectSql = pro_EiyoSelectSql & strSql_join
                                        End With
                                    Next
                                Finally
                                    ' The lookup table is disposed even if filling the entries
                                    ' fails.
                                    If Not dt_m_eiyoka Is Nothing Then dt_m_eiyoka.Dispose()
                                End Try
                        End Select
                    End With
                Next
            Finally
                If Not dt_m_out_eiyoka Is Nothing Then dt_m_out_eiyoka.Dispose()
            End Try

            '栄養所要量を取得
            intDataCd = e_data_kind.t_eiyou
            strWhere = ""

            ' An activity level of 0 returns every level for the facility and food type. Both
            ' branches keep only 年齢区分 of 13 or more.
            If pro_srtCdtn.intShintailv = 0 Then
                'Where
                strWhere = String.Format("M_栄養所要量.施設番号={0} AND M_栄養所要量.食種区分={1} AND M_栄養所要量.年齢区分 >= 13 ", pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtShokushu.intNo)
            Else
                'Where
                strWhere = String.Format("M_栄養所要量.施設番号={0} AND M_栄養所要量.食種区分={1} AND M_栄養所要量.身体活動レベル={2} AND M_栄養所要量.年齢区分 >= 13 ", pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.intShintailv)
            End If


            'Order By   
            strOrder = ""
            ' The SELECT fragments and the sort columns travel together in the order argument,
            ' separated by a tab. The sort keys are the ones subOvrDataSet breaks on, in the same
            ' order, and its grouping depends on rows arriving in that order.
            strOrder = String.Format("{0}", pro_EiyoSelectSql)
            strOrder &= vbTab & " M_栄養所要量.施設番号, M_栄養所要量.食種区分, M_栄養所要量.登録日, M_栄養所要量.年齢区分, " & _
                        "M_栄養所要量.身体活動レベル, M_栄養所要量.性別 "

            Return pro_clsDb.fncGetTblData(intDataCd, "", strWhere, "", strOrder, "", e_db_kind.cot_Base)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 見出し設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        ' The c_header_col values go in as the first argument and the counter intHeadCol (1, then
        ' 2, then 3) as the second. Title, facility and food type therefore share column 1 and
        ' differ only by the counter, and the print date gets counter 3, the same as the food
        ' type.
        Try
            Dim intHeadCol As Integer = 0
            Dim strWork As String = ""

            '***施設情報
            intHeadCol = 1
            subHeadItemSetTitle(c_header_col.title, intHeadCol, "")

            subHeadItemSetOuin_S(c_header_col.ouin, intHeadCol, c_header_col.ouin_offx, c_header_col.ouin_offy)

            intHeadCol = intHeadCol + 1
            subHeadItemSetItem(c_header_col.shisetsu, intHeadCol, pro_srtCdtn.srtShisetsu.strNm, False)

            intHeadCol = intHeadCol + 1
            subHeadItemSetItem(c_header_col.shokushu, intHeadCol, pro_srtCdtn.srtShokushu.strNm, False)


            subHeadItemSetPrintDate(c_header_col.print_date, intHeadCol)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' ページ設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt As Integer)
        ' Grows the sheet when a page has more than 26 lines. One copied row is inserted per step,
        ' from 27 up to the line count rounded up to a multiple of 26. Examples: 30 lines gives
        ' 30/26 ≈ 1.15, rounded to 1; since 26 < 30 the bound becomes 52 and 26 rows are inserted.
        ' 45 lines gives round(1.73) = 2, bound 52, also 26 rows. With 26 lines or fewer nothing
        ' is inserted.
        Dim intLoop_row As Long
        '26行を超える場合は行を追加
        Try
            If prm_RowCnt > 26 Then
                ' Math.Round can round down (1.15 becomes 1), so the IIf adds one more block of 26
                ' whenever the rounded multiple falls short of prm_RowCnt.
                For intLoop_row = c_list.row_max_m + 1 To IIf(Math.Round(prm_RowCnt / 26, MidpointRounding.AwayFromZero) * 26 < prm_RowCnt, (Math.Round(prm_RowCnt / 26, MidpointRounding.AwayFromZero) + 1) * 26, Math.Round(prm_RowCnt / 26, MidpointRounding.AwayFromZero) * 26)
                    ' Each step calls subRowInsertCopied with the two rows just after
                    ' fncGetRowStart().
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データ設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        '印字OUTPUT（列）
        Dim intCol As Integer = 0
        ' Turns the sorted rows into printed lines with two control breaks. A change of facility,
        ' food type or registration date closes the page: the open group line and a TOTAL line are
        ' added, the page is written and a new one is started. A change of age, activity level or
        ' sex closes only the group line. After the loop, the last group and page are closed the
        ' same way but no new page follows.
        Dim intDataRow As Integer

        '取得データ用
        Dim intSisetsuNoOld As Integer
        Dim intYosikiOld As Integer
        Dim intShintaiOld As Integer
        Dim intAddDateOld As Integer
        Dim intNennreiOld As Integer
        Dim intSexOld As Integer

        'データの設定
        intSisetsuNoOld = -1
        intYosikiOld = -1
        intShintaiOld = -1
        intAddDateOld = -1
        intNennreiOld = -1
        intSexOld = -1

        Dim r_data As srtPrintHead = Nothing
        Dim mei As New srtPrintMeisai
        Dim sum_mei As New srtPrintSumMeisai
        Dim total_mei As New srtPrintTotalMeisai
        '表データ
        Dim taglist As New ArrayList
        Dim wstrdate As String = ""
        '明細連番
        Dim seq As Integer = 0
        Dim price As Double = 0
        Dim newprice As Double = 0
        Dim cal_rec As Integer = 0
        Dim pre_rec As Integer = 0
        Dim dblSumNinnzu As Double = 0
        Dim dblNinnzu As Double = 0
        Dim dblHokanNinnzu As Double = 0
        Dim intFileCnt As Integer = 0
        Try
            '栄養価の合計(毎食ごとGroup)を初期化
            sum_mei = New srtPrintSumMeisai
            ' Arrays get one element per output nutrient; with no nutrients, ReDim (-1) gives
            ' empty arrays and the nutrient loops do nothing.
            ReDim sum_mei.dblSumEiyouKa(pro_EiyokaCnt - 1)
            ReDim sum_mei.dblSumEiyouKaSum(pro_EiyokaCnt - 1)
            sum_mei.strShintaiLv = ""
            sum_mei.strAddDate = ""
            sum_mei.strNennrei = ""
            sum_mei.strSex = ""
            sum_mei.intSumNinnzu = 0
            For intCol = 0 To pro_EiyokaCnt - 1
                sum_mei.dblSumEiyouKa(intCol) = 0
                sum_mei.dblSumEiyouKaSum(intCol) = 0
            Next

            '栄養価の合計(日ごとGroup)を初期化
            total_mei = New srtPrintTotalMeisai
            ReDim total_mei.dblTotalEiyouKaSum(pro_EiyokaCnt - 1)
            ReDim total_mei.dblTotalEiyouKaAvg(pro_EiyokaCnt - 1)

            total_mei.intTotalNinnzu = 0
            For intCol = 0 To pro_EiyokaCnt - 1
                total_mei.dblTotalEiyouKaSum(intCol) = 0
                total_mei.dblTotalEiyouKaAvg(intCol) = 0
            Next

            'データ件数分ループ
            For intDataRow = 0 To prm_dt.Rows.Count - 1

                With prm_dt.Rows(intDataRow)
                    '施設番号取得
                    Dim intSisetsuNo As Integer = Integer.Parse(.Item("施設番号"))
                    Dim intYosiki As Integer = Integer.Parse(.Item("食種区分"))
                    Dim intShintaiLv As Integer = Integer.Parse(.Item("身体活動レベル"))
                    Dim intAddDate As Integer = Integer.Parse(.Item("登録日"))
                    Dim intNennrei As Integer = Integer.Parse(.Item("年齢区分"))
                    Dim intSex As Integer = Integer.Parse(.Item("性別"))


                    ' Page break. On the very first row intSisetsuNoOld is still -1, so nothing is
                    ' flushed.
                    If intSisetsuNo <> intSisetsuNoOld Or intYosiki <> intYosikiOld Or intAddDate <> intAddDateOld Then
                        ''年齢別  １行目の時以外初期化処理

                        If intSisetsuNoOld <> -1 Then
                            '取得データ設定
                            '行追加
                            mei = New srtPrintMeisai
                            ReDim mei.strEiyouKa(pro_EiyokaCnt - 1)
                            ReDim mei.strEiyouKaSum(pro_EiyokaCnt - 1)

                            ' The group line takes its labels from sum_mei, which holds the last
                            ' row of the closing group.
                            mei.strShintaiLv = sum_mei.strShintaiLv
                            mei.strAddDate = sum_mei.strAddDate
                            mei.strNennrei = sum_mei.strNennrei
                            mei.strSex = sum_mei.strSex
                            dblNinnzu = sum_mei.intSumNinnzu
                            mei.strNinnzu = Format(dblNinnzu, "#,##0")

                            '追加分考慮
                            Dim cnt As Integer = 0
                            ' cnt maps output nutrient intCol to pro_eiyoka entry intCol + cnt and
                            ' grows by 2 after nutrient 3 or 7. Example: outputs 0, 3 and 5 give
                            ' pro_eiyoka entries 0, 3, extra, extra, 5, so output 2 reads entry 4.
                            For intCol = 0 To pro_EiyokaCnt - 1

                                '出力栄養価数分ループ
                                price = sum_mei.dblSumEiyouKa(intCol)

                                ' The decimal places choose the format; a 小数桁 outside 0 to 3
                                ' matches no case and leaves the string unset.
                                Select Case pro_eiyoka(intCol + cnt).deci_keta
                                    Case 0
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0")
                                    Case 1
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.0")
                                    Case 2
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.00")
                                    Case 3
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.000")
                                End Select

                                ' The second value is the weighted sum, formatted the same way.
                                price = sum_mei.dblSumEiyouKaSum(intCol)

                                Select Case pro_eiyoka(intCol + cnt).deci_keta
                                    Case 0
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0")
                                    Case 1
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.0")
                                    Case 2
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.00")
                                    Case 3
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.000")
                                End Select


                                ' The offset rises only after the entry has been used, so nutrient
                                ' 3 or 7 is read at the old offset and only later nutrients skip
                                ' its two extras.
                                Select Case pro_eiyoka(intCol + cnt).no
                                    Case 3, 7
                                        '追加
                                        cnt = cnt + 2
                                    Case Else

                                End Select
                            Next

                            taglist.Add(mei)
                            seq = seq + 1

                            '合計(総数)
                            total_mei.intTotalNinnzu = total_mei.intTotalNinnzu + sum_mei.intSumNinnzu
                            '追加をカウント
                            cnt = 0
                            For intCol = 0 To pro_EiyokaCnt - 1


                                '出力栄養価数分ループ
                                total_mei.dblTotalEiyouKaSum(intCol) += sum_mei.dblSumEiyouKaSum(intCol)

                                ' The average is the page's weighted sum divided by its head
                                ' count, rounded by fncHasuShori in sisyagonyu mode with the
                                ' nutrient's 小数桁; when the head count is 0 it stays 0. Example:
                                ' groups of 10 and 5 people at 55.6 and 60 give (556 + 300) / 15 =
                                ' 57.066… before rounding.
                                If total_mei.intTotalNinnzu <> 0 Then
                                    total_mei.dblTotalEiyouKaAvg(intCol) = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, _
                                                                                        total_mei.dblTotalEiyouKaSum(intCol) / total_mei.intTotalNinnzu, _
                                                                                        pro_eiyoka(intCol + cnt).deci_keta)
                                End If


                                Select Case pro_eiyoka(intCol + cnt).no
                                    Case 3, 7
                                        '追加
                                        cnt = cnt + 2
                                    Case Else

                                End Select
                            Next


                            '取得データ設定(TOTAL)
                            '行追加
                            mei = New srtPrintMeisai
                            ReDim mei.strEiyouKa(pro_EiyokaCnt - 1)
                            ReDim mei.strEiyouKaSum(pro_EiyokaCnt - 1)

                            mei.strShintaiLv = ""
                            mei.strAddDate = ""
                            ' subOutputData tests for the literal "TOTAL" in strNennrei and then
                            ' prints the page's head count, weighted totals and averages instead
                            ' of group labels.
                            mei.strNennrei = "TOTAL"
                            mei.strSex = ""
                            dblNinnzu = total_mei.intTotalNinnzu
                            mei.strNinnzu = Format(dblNinnzu, "#,##0")

                            '追加分考慮
                            cnt = 0
                            For intCol = 0 To pro_EiyokaCnt - 1

                                '出力栄養価数分ループ
                                price = total_mei.dblTotalEiyouKaSum(intCol)

                                Select Case pro_eiyoka(intCol + cnt).deci_keta
                                    Case 0
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0")
                                    Case 1
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.0")
                                    Case 2
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.00")
                                    Case 3
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.000")
                                End Select

                                ' The averages go into strEiyouKaSum, which subOutputData prints
                                ' on the row below the totals.
                                price = total_mei.dblTotalEiyouKaAvg(intCol)

                                Select Case pro_eiyoka(intCol + cnt).deci_keta
                                    Case 0
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0")
                                    Case 1
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.0")
                                    Case 2
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.00")
                                    Case 3
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.000")
                                End Select


                                Select Case pro_eiyoka(intCol + cnt).no
                                    Case 3, 7
                                        '追加
                                        cnt = cnt + 2
                                    Case Else

                                End Select
                            Next

                            taglist.Add(mei)
                            seq = seq + 1

                            '    ******************************************************************
                            ' 改頁


                            subPageFormat(seq)


                            ' Rows are inserted first, then the headings, then the lines. seq
                            ' counts lines, including the TOTAL line.
                            subOutputDataHead(r_data)
                            subOutputData(taglist)
                            ' subNewPageLine receives the date and print-date columns, the 26-line
                            ' page size and the index of the last line written.
                            subNewPageLine(c_header_col.addDate, c_header_col.print_date, c_list.row_max_m, seq - 1, 0, False)
                            ' A new sheet page opens only on this break; the last page after the
                            ' loop has none after it.
                            subNewPage("Sheet1")
                            ' Resetting every previous key to -1 makes the age/level/sex check
                            ' below skip its flush for this same row, so the line just printed is
                            ' not added again.
                            intSisetsuNoOld = -1
                            intYosikiOld = -1
                            intShintaiOld = -1
                            intAddDateOld = -1
                            intNennreiOld = -1
                            intSexOld = -1

                            ' The line list and counter restart for the new page.
                            seq = 0
                            taglist.Clear()

                            '栄養価の合計(毎食ごとGroup)を初期化
                            sum_mei = New srtPrintSumMeisai

                            ReDim sum_mei.dblSumEiyouKa(pro_EiyokaCnt - 1)
                            ReDim sum_mei.dblSumEiyouKaSum(pro_EiyokaCnt - 1)
                            sum_mei.strShintaiLv = ""
                            sum_mei.strAddDate = ""
                            sum_mei.strNennrei = ""
                            sum_mei.strSex = ""
                            sum_mei.intSumNinnzu = 0
                            For intCol = 0 To pro_EiyokaCnt - 1
                                sum_mei.dblSumEiyouKa(intCol) = 0
                                sum_mei.dblSumEiyouKaSum(intCol) = 0
                            Next

                            '栄養価の合計(日ごとGroup)を初期化
                            total_mei = New srtPrintTotalMeisai

                            ReDim total_mei.dblTotalEiyouKaSum(pro_EiyokaCnt - 1)
                            ReDim total_mei.dblTotalEiyouKaAvg(pro_EiyokaCnt - 1)

                            total_mei.intTotalNinnzu = 0
                            For intCol = 0 To pro_EiyokaCnt - 1
                                total_mei.dblTotalEiyouKaSum(intCol) = 0
                                total_mei.dblTotalEiyouKaAvg(intCol) = 0
                            Next
                        End If

                    End If

                    ' Group break within a page. intNennreiOld is -1 on the first row and right
                    ' after a page break, so nothing is flushed then.
                    If intNennrei <> intNennreiOld Or intShintaiLv <> intShintaiOld Or intSex <> intSexOld Then


                        If intNennreiOld <> -1 Then

                            '取得データ設定
                            '行追加
                            '脂質 合計 追加 
                            mei = New srtPrintMeisai
                            ReDim mei.strEiyouKa(pro_EiyokaCnt - 1)
                            ReDim mei.strEiyouKaSum(pro_EiyokaCnt - 1)

                            mei.strShintaiLv = sum_mei.strShintaiLv
                            mei.strAddDate = sum_mei.strAddDate
                            mei.strNennrei = sum_mei.strNennrei
                            mei.strSex = sum_mei.strSex
                            dblNinnzu = sum_mei.intSumNinnzu
                            mei.strNinnzu = Format(dblNinnzu, "#,##0")
                            '追加分考慮
                            Dim cnt As Integer = 0
                            For intCol = 0 To pro_EiyokaCnt - 1
                                '出力栄養価数分ループ
                                price = sum_mei.dblSumEiyouKa(intCol)

                                Select Case pro_eiyoka(intCol + cnt).deci_keta
                                    Case 0
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0")
                                    Case 1
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.0")
                                    Case 2
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.00")
                                    Case 3
                                        mei.strEiyouKa(intCol) = Format(price, "#,##0.000")
                                End Select

                                price = sum_mei.dblSumEiyouKaSum(intCol)

                                Select Case pro_eiyoka(intCol + cnt).deci_keta
                                    Case 0
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0")
                                    Case 1
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.0")
                                    Case 2
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.00")
                                    Case 3
                                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.000")
                                End Select


                                Select Case pro_eiyoka(intCol + cnt).no
                                    Case 3, 7
                                        '追加
                                        cnt = cnt + 2
                                    Case Else

                                End Select
                            Next
                            taglist.Add(mei)
                            seq = seq + 1
                            '合計(総数)
                            total_mei.intTotalNinnzu = total_mei.intTotalNinnzu + sum_mei.intSumNinnzu
                            ' Only the head count and weighted sums go into the page totals here;
                            ' the averages are computed once, when the page closes.
                            For intCol = 0 To pro_EiyokaCnt - 1

                                total_mei.dblTotalEiyouKaSum(intCol) += sum_mei.dblSumEiyouKaSum(intCol)

                            Next

                            '栄養価の合計(毎食ごとGroup)を初期化
                            sum_mei = New srtPrintSumMeisai

                            ReDim sum_mei.dblSumEiyouKa(pro_EiyokaCnt - 1)
                            ReDim sum_mei.dblSumEiyouKaSum(pro_EiyokaCnt - 1)
                            sum_mei.strShintaiLv = ""
                            sum_mei.strAddDate = ""
                            sum_mei.strNennrei = ""
                            sum_mei.strSex = ""
                            sum_mei.intSumNinnzu = 0
                            For intCol = 0 To pro_EiyokaCnt - 1
                                sum_mei.dblSumEiyouKa(intCol) = 0
                                sum_mei.dblSumEiyouKaSum(intCol) = 0
                            Next
                            ' These are set again from the current row at the end of this
                            ' iteration.
                            intNennreiOld = -1
                            intShintaiOld = -1
                            intSexOld = -1
                        End If
                    End If


                    ' Labels are overwritten by every row, so a group line shows the values from
                    ' its last row.
                    sum_mei.strShintaiLv = .Item("身体活動レベル")
                    sum_mei.strAddDate = .Item("登録日")
                    sum_mei.strNennrei = .Item("年齢名")
                    ' Any 性別 other than 1 prints as 女.
                    sum_mei.strSex = IIf(.Item("性別") = 1, "男", "女")

                    '取得データ設定
                    sum_mei.intSumNinnzu = sum_mei.intSumNinnzu + .Item("人数")

                    ' cal_rec skips the two _ADD result columns after nutrient 3 or 7, keeping
                    ' both the column position and the pro_eiyoka index aligned.
                    cal_rec = 0
                    '計数栄養価数分ループ(set)
                    For intCol = 0 To pro_EiyokaCnt - 1

                        ' Reads by position, taking nutrient columns to start at column 8 in
                        ' pro_EiyoSelectSql order. Example: outputs 0, 3 and 5 read columns 8, 9
                        ' and 12, because columns 10 and 11 hold nutrient 3's extras.
                        newprice = .Item(intCol + 8 + cal_rec)

                        ' The case is chosen on number minus 3: 4, 5, 6 and 44 cover nutrients 7,
                        ' 8, 9 and 47; 8 covers 11; 0, 1 and 2 cover 3, 4 and 5; any other number
                        ' adds the raw value.
                        Select Case pro_eiyoka(intCol + cal_rec).no - 3
                            Case 4, 5, 6, 44
                                ' Value = 栄養価1_KCAL / 1000 × value × 10 / 9, passed to
                                ' fncHasuShori with the 小数桁. Example: 2000 and 25 give 2 × 25 × 10
                                ' / 9 = 55.555… before rounding.
                                price = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, _
                                                     ((.Item("栄養価1_KCAL") / 1000) * newprice * 10 / 9), _
                                                     pro_eiyoka(intCol + cal_rec).deci_keta)

                                ' In this case only nutrient 7 has extras to skip; the bump comes
                                ' after its own value was read.
                                Select Case pro_eiyoka(intCol + cal_rec).no
                                    Case 7
                                        cal_rec = cal_rec + 2
                                    Case Else

                                End Select

                                sum_mei.dblSumEiyouKa(intCol) = sum_mei.dblSumEiyouKa(intCol) + price
                                ' dblSumEiyouKa adds the per-person value, and dblSumEiyouKaSum
                                ' adds that value times 人数, building the group's weighted total.
                                sum_mei.dblSumEiyouKaSum(intCol) += (price * .Item("人数"))
                            Case 8
                                ' Same formula with 10 / 4 instead of 10 / 9: 2000 and 25 give 2 ×
                                ' 25 × 10 / 4 = 125 before rounding.
                                price = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, _
                                                     ((.Item("栄養価1_KCAL") / 1000) * newprice * 10 / 4), _
                                                     pro_eiyoka(intCol + cal_rec).deci_keta)

                                sum_mei.dblSumEiyouKa(intCol) = sum_mei.dblSumEiyouKa(intCol) + price
                                sum_mei.dblSumEiyouKaSum(intCol) += (price * .Item("人数"))
                            Case 0, 1, 2
                                ' When 基準値区分 is 4 the value goes through the 10 / 4 formula;
                                ' otherwise the stored value is used unchanged.
                                If .Item("基準値区分") = 4 Then
                                    price = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, _
                                                         ((.Item("栄養価1_KCAL") / 1000) * newprice * 10 / 4), _
                                                         pro_eiyoka(intCol + cal_rec).deci_keta)
                                Else
                                    ''基準数量の場合

                                    price = newprice
                                End If


                                sum_mei.dblSumEiyouKa(intCol) = sum_mei.dblSumEiyouKa(intCol) + price
                                sum_mei.dblSumEiyouKaSum(intCol) += (price * .Item("人数"))

                                ' Nutrient 3 is followed by its two extras, so later nutrients
                                ' shift by 2.
                                Select Case pro_eiyoka(intCol + cal_rec).no
                                    Case 3
                                        cal_rec = cal_rec + 2
                                    Case Else

                                End Select

                            Case Else
                                ' Other nutrients are added unrounded, exactly as read.
                                sum_mei.dblSumEiyouKa(intCol) = sum_mei.dblSumEiyouKa(intCol) + newprice
                                sum_mei.dblSumEiyouKaSum(intCol) += (.Item("人数") * newprice)
                        End Select
                    Next

                    ' Keys are saved only after the row has been added, so the next row is
                    ' compared against this one.
                    intSisetsuNoOld = intSisetsuNo
                    intYosikiOld = intYosiki
                    intShintaiOld = intShintaiLv
                    intAddDateOld = intAddDate
                    intNennreiOld = intNennrei
                    intSexOld = intSex

                    ' If fncPrgrsBarCountUp returns False the method leaves at once, and nothing
                    ' from the open page is written.
                    If Not fncPrgrsBarCountUp() Then Exit Sub
                End With

            Next
            '行追加
            '脂質 合計 追加 
            mei = New srtPrintMeisai
            ' Closes the last group. With no rows at all, this still adds one line with empty
            ' labels and zeros, followed by a TOTAL of 0.
            ReDim mei.strEiyouKa(pro_EiyokaCnt - 1)
            ReDim mei.strEiyouKaSum(pro_EiyokaCnt - 1)

            mei.strShintaiLv = sum_mei.strShintaiLv
            mei.strAddDate = sum_mei.strAddDate
            mei.strNennrei = sum_mei.strNennrei
            mei.strSex = sum_mei.strSex
            dblNinnzu = sum_mei.intSumNinnzu
            mei.strNinnzu = Format(dblNinnzu, "#,##0")
            '追加分考慮
            Dim cnt1 As Integer = 0
            For intCol = 0 To pro_EiyokaCnt - 1


                '出力栄養価数分ループ
                price = sum_mei.dblSumEiyouKa(intCol)

                Select Case pro_eiyoka(intCol + cnt1).deci_keta
                    Case 0
                        mei.strEiyouKa(intCol) = Format(price, "#,##0")
                    Case 1
                        mei.strEiyouKa(intCol) = Format(price, "#,##0.0")
                    Case 2
                        mei.strEiyouKa(intCol) = Format(price, "#,##0.00")
                    Case 3
                        mei.strEiyouKa(intCol) = Format(price, "#,##0.000")
                End Select

                price = sum_mei.dblSumEiyouKaSum(intCol)

                Select Case pro_eiyoka(intCol + cnt1).deci_keta
                    Case 0
                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0")
                    Case 1
                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.0")
                    Case 2
                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.00")
                    Case 3
                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.000")
                End Select


                Select Case pro_eiyoka(intCol + cnt1).no
                    Case 3, 7
                        '追加
                        cnt1 = cnt1 + 2
                    Case Else

                End Select
            Next
            taglist.Add(mei)
            seq = seq + 1
            '合計(総数)
            total_mei.intTotalNinnzu = total_mei.intTotalNinnzu + sum_mei.intSumNinnzu
            '追加をカウント
            cnt1 = 0
            For intCol = 0 To pro_EiyokaCnt - 1


                '出力栄養価数分ループ
                total_mei.dblTotalEiyouKaSum(intCol) += sum_mei.dblSumEiyouKaSum(intCol)


                ' Same averaging as at a page break, over every group of the last page.
                If total_mei.intTotalNinnzu <> 0 Then
                    total_mei.dblTotalEiyouKaAvg(intCol) = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, _
                                                                        total_mei.dblTotalEiyouKaSum(intCol) / total_mei.intTotalNinnzu, _
                                                                        pro_eiyoka(intCol + cnt1).deci_keta)
                End If

                Select Case pro_eiyoka(intCol + cnt1).no
                    Case 3, 7
                        '追加
                        cnt1 = cnt1 + 2
                    Case Else

                End Select
            Next
            'TOTAL
            '行追加
            mei = New srtPrintMeisai
            ReDim mei.strEiyouKa(pro_EiyokaCnt - 1)
            ReDim mei.strEiyouKaSum(pro_EiyokaCnt - 1)

            mei.strShintaiLv = ""
            mei.strAddDate = ""
            mei.strNennrei = "TOTAL"
            mei.strSex = ""
            dblNinnzu = total_mei.intTotalNinnzu
            mei.strNinnzu = Format(dblNinnzu, "#,##0")
            '追加分考慮
            cnt1 = 0
            For intCol = 0 To pro_EiyokaCnt - 1

                '出力栄養価数分ループ
                price = total_mei.dblTotalEiyouKaSum(intCol)

                Select Case pro_eiyoka(intCol + cnt1).deci_keta
                    Case 0
                        mei.strEiyouKa(intCol) = Format(price, "#,##0")
                    Case 1
                        mei.strEiyouKa(intCol) = Format(price, "#,##0.0")
                    Case 2
                        mei.strEiyouKa(intCol) = Format(price, "#,##0.00")
                    Case 3
                        mei.strEiyouKa(intCol) = Format(price, "#,##0.000")
                End Select

                price = total_mei.dblTotalEiyouKaAvg(intCol)

                Select Case pro_eiyoka(intCol + cnt1).deci_keta
                    Case 0
                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0")
                    Case 1
                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.0")
                    Case 2
                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.00")
                    Case 3
                        mei.strEiyouKaSum(intCol) = Format(price, "#,##0.000")
                End Select


                Select Case pro_eiyoka(intCol + cnt1).no
                    Case 3, 7
                        '追加
                        cnt1 = cnt1 + 2
                    Case Else

                End Select
            Next

            taglist.Add(mei)
            seq = seq + 1


            ' ******************************************************************
            ' 改頁
            subPageFormat(seq)
            ' The last page is written like the others, but no new page follows it.
            subOutputDataHead(r_data)
            subOutputData(taglist)
            subNewPageLine(c_header_col.addDate, c_header_col.print_date, c_list.row_max_m, seq - 1, 0, False)


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    '*****************************************************************************
    '機能  栄養価見出しを設定
    '引数　None
    '戻値　None
    '備考　
    '*****************************************************************************
    Protected Sub subOutputDataHead(ByVal prm_srtPrintHead As srtPrintHead)
        Dim intCol As Integer
        Dim strSetData As String = ""
        Dim intCol_Item As Integer = 0
        Dim intRow As Integer = 0
        Dim intAddCol As Integer = 0

        Try
            ' Writes each output nutrient's name and unit on rows 6 and 7, at column 5 + i and
            ' again twelve columns further right, above both value blocks. intAddCol skips the
            ' extras after 3 and 7 the same way cnt does in subOvrDataSet.
            intRow = 1
            '列
            For intCol = 0 To pro_EiyokaCnt - 1
                With pro_eiyoka(intCol + intAddCol)
                    '項目名 
                    intCol_Item = c_list_col.eiyouka1 + intCol
                    strSetData = .name
                    subDataItemSet(intCol_Item, intRow + 5, strSetData, False, _
                          xlColor.xlcolorNone, xlColor.xlcolorNone)
                    ''単位
                    intCol_Item = c_list_col.eiyouka1 + intCol
                    strSetData = .tani
                    subDataItemSet(intCol_Item, intRow + 6, strSetData, False, _
                          xlColor.xlcolorNone, xlColor.xlcolorNone)

                    intCol_Item = c_list_col.eiyouka1 + intCol + 12
                    '項目名 
                    strSetData = .name
                    subDataItemSet(intCol_Item, intRow + 5, strSetData, False, _
                          xlColor.xlcolorNone, xlColor.xlcolorNone)
                    ''単位
                    intCol_Item = c_list_col.eiyouka1 + intCol + 12
                    strSetData = .tani
                    subDataItemSet(intCol_Item, intRow + 6, strSetData, False, _
                          xlColor.xlcolorNone, xlColor.xlcolorNone)

                    '        追加分を加算
                    Select Case .no
                        ' The offset rises after the With has fetched the entry, so it affects
                        ' only the next nutrient.
                        Case 3, 7
                            intAddCol = intAddCol + 2
                        Case Else
                    End Select
                End With

            Next
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    '*****************************************************************************
    '機能  栄養所要量データを設定
    '引数　None
    '戻値　None
    '備考　
    '*****************************************************************************
    Protected Sub subOutputData(ByVal prm_arrPrintInfo As ArrayList)

        '印字OUTPUT（列）
        Dim intCol As Integer = 0
        ' Writes one sheet row per entry, starting at fncGetRowStart(). The TOTAL entry also
        ' writes its averages on the row below; nothing overwrites them, because TOTAL is always
        ' the last entry added before each call.
        Dim intRow As Integer = 0
        Dim intDataRow As Integer
        Dim strSetData As String = ""

        Dim r_print As srtPrintMeisai
        Dim intLoop As Integer

        Dim intAddCol As Integer = 0
        Try
            '表データ

            intRow = fncGetRowStart()

            For intDataRow = 1 To prm_arrPrintInfo.Count
                Dim wr_print As Object = prm_arrPrintInfo(intDataRow - 1)
                ' Assigning Nothing to the structure variable gives it its default value.
                If wr_print Is Nothing Then
                    r_print = Nothing
                Else
                    r_print = CType(wr_print, srtPrintMeisai)
                End If

                With r_print

                    ' Only the first entry's date is printed: the 作成日 text on row 3, column 7, as
                    ' a Japanese date plus the weekday from pro_clsDate.
                    If intRow = fncGetRowStart() Then

                        intCol = c_header_col.addDate
                        strSetData = .strAddDate
                        strSetData = "作成日：" & pro_clsDate.fncGetYmdJp(strSetData, False, True) & _
                                                                " " & pro_clsDate.fncGetYoubiName(strSetData, e_week_fmt.kakko)
                        subDataItemSet(intCol, 3, strSetData, False, _
                                            xlColor.xlcolorNone, xlColor.xlcolorNone)
                    End If


                    '行・列


                    ''TOTAL(毎食)以外の場合
                    If Not .strNennrei = "TOTAL" Then
                        ' Group line: age name, activity level, sex and head count in columns 1 to
                        ' 4, then per-person sums at 5 + i and weighted sums at 17 + i.
                        intCol = 1
                        strSetData = .strNennrei
                        subDataItemSet(intCol, intRow, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)
                        intCol = c_list_col.shintailv
                        strSetData = .strShintaiLv
                        subDataItemSet(intCol, intRow, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)
                        intCol = c_list_col.sex
                        strSetData = .strSex
                        subDataItemSet(intCol, intRow, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)

                        intCol = c_list_col.ninnzu
                        strSetData = .strNinnzu
                        subDataItemSet(intCol, intRow, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)

                        For intLoop = 0 To pro_EiyokaCnt - 1
                            intCol = c_list_col.eiyouka1 + intLoop
                            strSetData = .strEiyouKa(intLoop)
                            subDataItemSet(intCol, intRow, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)
                            strSetData = .strEiyouKaSum(intLoop)
                            subDataItemSet(intCol + 12, intRow, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)
                        Next
                    Else
                        ' TOTAL line: head count in column 4, the page's weighted totals at 17 +
                        ' i, and the averages on the next row in the same columns; the per-person
                        ' block stays empty.
                        intCol = c_list_col.ninnzu
                        strSetData = .strNinnzu
                        subDataItemSet(intCol, intRow, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)

                        For intLoop = 0 To pro_EiyokaCnt - 1
                            intCol = c_list_col.eiyouka1 + intLoop
                            strSetData = .strEiyouKa(intLoop)
                            subDataItemSet(intCol + 12, intRow, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)
                            '平均
                            strSetData = .strEiyouKaSum(intLoop)
                            subDataItemSet(intCol + 12, intRow + 1, strSetData, False, xlColor.xlcolorNone, xlColor.xlcolorNone)
                        Next
                    End If
                End With
                ' The row advances by one per entry, TOTAL included, so TOTAL's average row is not
                ' counted.
                intRow = intRow + 1
            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region
End Class
