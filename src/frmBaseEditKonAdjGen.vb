' Provides the editing screen for an original menu draft (献立原案), built on frmBaseEditKonAdjOrg.
' The date picker, branch combo and menu-number controls form the key held in pro_srtPrmkey. Any
' change to them reloads the grid through subOvrRead and subOvrKonRead, which lay dish rows and
' their food rows into spdList via pro_clsKonEditOrg. On save, subSetKonMem gathers the grid into
' pro_srtPrmkey.kon, and subOvrUpdate rebuilds the header, dish and food rows in one batch. The
' menu dispatcher loads dishes from other original, planned or actual menus, converts per-person
' amounts, and previews PFC or food-composition graphs from work tables filled by subOvrMakeWkTbl.
' subOvrInitBefore must create pro_clsKonEditOrg before any read, since every later step goes
' through it.
Imports FarPoint.Win.Spread
Imports ComCalLib.clsShard
Imports ComCalLib.clsEnum

Public Class frmBaseEditKonAdjGen
    Inherits frmBaseEditKonAdjOrg

    ''' <summary>
    ''' Values match tabMain tab indexes: subOvrTglClickSub picks a grid layout by comparing
    ''' prm_Index with them, and subOvrInitPkg uses 0, 1 and 2 as the row argument of subSetBtnCol
    ''' to register columns per tab.
    ''' </summary>
    Protected Enum e_btn_no
        kondate = 0
        eiyoka = 1
        tyouri_siji = 2
    End Enum

    ''' <summary>
    ''' Id of the reuse toolbar entry; subOvrInitMenu hangs the original-menu and actual-menu
    ''' submenus under it.
    ''' </summary>
    Protected Enum pri_menu_id
        recycle_title = 182
    End Enum
#Region "宣言領域"

#Region "プロパティ"
    ''' <summary>
    ''' Screen title. The constructor copies it into pro_strGmnNm, and it is the caption of the
    ''' discard-changes prompts.
    ''' </summary>
    Private pri_strGmnNm As String = "献立原案作成"
#End Region

    ''' <summary>
    ''' pro_strGmnNm is assigned only after InitializeComponent, so the base form sees the title
    ''' once the designer controls exist.
    ''' </summary>
    Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm
    End Sub

#End Region

#Region "イベント処理 "

    ''' <summary>
    ''' Runs before any of the three key controls changes value and can veto the change through
    ''' prm_Cancel. It is skipped while pro_blnExecFlg or pro_blnSerchListFlg is set, so
    ''' programmatic updates such as uscDate_evtSelected pass without a prompt.
    ''' </summary>
    Private Sub uscSerch_BeforeChanged(ByRef prm_Cancel As Boolean) Handles uscDate.evtBeforeYmdChanged, uscEdaCmb.evtBeforeSelectedIndexChanged, uscKonNo.evtBeforeValueChanged
        Try
            If pro_blnExecFlg = False AndAlso pro_blnSerchListFlg = False Then
                ' A cell still in edit mode is closed first. This commits the typed value so
                ' fncOvrGetEditFlg reflects it before the user is asked.
                If spdList.fncGetEditMode = True Then
                    spdList.Focus()
                    spdList.subSetCellEditing(False)
                End If
                If fncOvrGetEditFlg() = True Then
                    ' Answering No keeps the current key and the unsaved edits. Yes lets the
                    ' change proceed, and uscSerch_Changed then reloads and discards the edits.
                    If fncShowMessage(e_msg_no.q_edit_change, pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                        prm_Cancel = True
                    End If
                End If
            End If
        Catch ex As clsShard.ThrowException
            Call ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim clsThrowExceptionEx As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Call clsThrowExceptionEx.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            'ポインタをデフォルトに戻す
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Fires after a key control changes. It rebuilds the parameter key from the three controls and
    ''' reloads. Example: date 2016-11-28 is passed as "20161128", and subOvrRead later uses its
    ''' first six characters, "201611", as the year-month.
    ''' </summary>
    Private Sub uscSerch_Changed() Handles uscDate.evtYmdChanged, uscEdaCmb.evtSelectedIndexChanged, uscKonNo.evtValueChanged
        Try
            If pro_blnExecFlg = False AndAlso pro_blnSerchListFlg = False Then
                ' Arguments set to Nothing are left to subSetKey. The branch and menu number come
                ' straight from the controls. pro_clsKonEditOrg gets the same key so its own
                ' queries match the screen.
                pro_srtPrmkey.subSetKey(Nothing, Nothing, uscDate.Prp_FromDate.ToString("yyyyMMdd"), Nothing, Nothing, uscEdaCmb.Prp_SelectedValue, uscKonNo.Prp_Value)
                pro_clsKonEditOrg.subSetParamKey(pro_srtPrmkey)
                '献立日付対応
                subOvrReadMain(True)
            End If
        Catch ex As clsShard.ThrowException
            Call ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim clsThrowExceptionEx As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Call clsThrowExceptionEx.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            'ポインタをデフォルトに戻す
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Handles the date control's list button. It confirms discarding edits, then fills prmkey with
    ''' the original number, date and branch. The menu number is left as Nothing, presumably so the
    ''' list is not limited to one menu. Exit Sub on cancel still runs the Finally block.
    ''' </summary>
    Private Sub uscDate_evtBtnClick(ByVal fromTo As e_from_to, ByRef prmkey As srtPrmKey, ByRef prm_Cancel As Boolean) Handles uscDate.evtBtnClick
        Try
            If fncOvrGetEditFlg() = True Then
                If fncShowMessage(e_msg_no.q_edit_change, pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    prm_Cancel = True
                    Exit Sub
                End If
            End If
            prmkey.subSetKey(pro_srtPrmkey.kon_gen_no, Nothing, uscDate.Prp_FromDate.ToString("yyyyMMdd"), Nothing, Nothing, uscEdaCmb.Prp_SelectedValue, Nothing)
        Catch ex As clsShard.ThrowException
            Call ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim clsThrowExceptionEx As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Call clsThrowExceptionEx.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            'ポインタをデフォルトに戻す
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Applies a row chosen from the date control's list. select_inf(1) is the year-month,
    ''' select_inf(4) the branch and select_inf(5) the menu number.
    ''' </summary>
    Private Sub uscDate_evtSelected(ByVal fromTo As e_from_to, ByVal prmkey As srtPrmKey) Handles uscDate.evtSelected
        Dim strFromDate As String

        Try
            ' The flag makes both search handlers ignore the three control updates below. Without
            ' it each assignment would trigger its own reload, so the explicit call after clearing
            ' the flag reloads exactly once.
            pro_blnSerchListFlg = True
            '献立年月対応20161128-------------------------------------------
            strFromDate = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(1) + "01", True)
            uscDate.Prp_FromDate = CDate(strFromDate)
            '----------------------------------------------------------------
            uscEdaCmb.Prp_SelectedValue = prmkey.select_inf(4)
            uscKonNo.Prp_Value = prmkey.select_inf(5)
            pro_blnSerchListFlg = False
            Call uscSerch_Changed()
        Catch ex As clsShard.ThrowException
            Call ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim clsThrowExceptionEx As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Call clsThrowExceptionEx.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Clears the flag again in case an exception was raised between setting and clearing
            ' it. Otherwise later user changes to the key controls would be ignored.
            pro_blnSerchListFlg = False
            'ポインタをデフォルトに戻す
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The three buttons route to subOvrMenuOther with the same ids the toolbar registers in
    ''' subOvrInitMenu, so button and toolbar take one path.
    ''' </summary>
    Private Sub btnHitoriConv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHitoriConv.Click
        subOvrMenuOther(e_label_no.hitori_cnv)
    End Sub

    Private Sub btnPfc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPfc.Click
        subOvrMenuOther(e_label_no.pfc)
    End Sub

    Private Sub btnShnKosei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShnKosei.Click
        subOvrMenuOther(e_label_no.square)
    End Sub

#End Region

#Region "Initialize処理"

    ''' <summary>
    ''' Registers toolbar and menu entries in display order, including the reuse entry with its two
    ''' submenus, "-" separators in the file and edit menus, and parent-menu items for dish master,
    ''' food master and nutrient selection.
    ''' </summary>
    Protected Overrides Sub subOvrInitMenu()
        Try
            subAddToolMenu(e_tool_no.call_rcd, e_tool_kind.tool, False)
            ' Appears under the custom id 182 with the read1 resource image. The two sub-entries
            ' below carry f_recycle and f_recycle2, which subOvrMenuOther receives as recycle_gen
            ' and recycle2_gen.
            subAddToolMenu(pri_menu_id.recycle_title, e_tool_kind.tool, False, "献立再利用", , True, My.Resources.read1)
            subAddToolSubMenu(pri_menu_id.recycle_title, frmBaseEditOrg.pro_menu_id.f_recycle, "原案献立")
            subAddToolSubMenu(pri_menu_id.recycle_title, frmBaseEditOrg.pro_menu_id.f_recycle2, "実施献立")
            subAddMenuSubMenu(frmBaseEditOrg.pro_menu_id.f_recycle, "原案献立")
            subAddMenuSubMenu(frmBaseEditOrg.pro_menu_id.f_recycle2, "実施献立")
            subAddMenu(Nothing, "-", e_menu_kbn.file)
            subAddToolMenu(frmBaseEditOrg.pro_menu_id.f_result, e_tool_kind.tool, False)
            subAddToolMenu(e_tool_no.delete_line, e_tool_kind.tool, True)
            subAddMenu(Nothing, "-", e_menu_kbn.edit)
            subAddToolMenu(e_tool_no.copy, e_tool_kind.tool, True)
            subAddToolMenu(e_tool_no.edit1, e_tool_kind.tool, False)
            subAddToolMenu(e_tool_no.paste, e_tool_kind.tool, False)
            subAddToolMenu(e_label_no.hitori_cnv, e_tool_kind.tool, True)
            subAddToolMenu(e_label_no.pfc, e_tool_kind.tool, True)
            subAddToolMenu(e_label_no.square, e_tool_kind.tool, False)
            subAddToolMenu(e_tool_no.shn_info, e_tool_kind.tool, True)
            subAddMenu(pro_menu_id.t_to_ryomst, "", e_menu_kbn.par)
            subAddMenu(pro_menu_id.t_to_shnmst, "", e_menu_kbn.par)
            subAddMenu(pro_menu_id.t_eiyoka, "", e_menu_kbn.par)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Sets up the grids and loads the first menu. The clsKonEdit instance must exist before
    ''' subSetColNo, subSetParamKey, fncAddColEiyoka and subOvrRead, because each of them goes
    ''' through it.
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Try
            '献立名称の数
            pro_UseColCnt = 2
            uscEdaCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.eda)
            uscDate.subSetInit(pro_srtPrmkey, pro_srtPrmkey.kon_day & "01")
            ' The helper is created in the original-draft mode (genan) and shares the list, unit,
            ' total and nutrient controls. Row and column counts come from the base-form settings
            ' set above.
            pro_clsKonEditOrg = New clsKonEdit(Me, spdList, spdTani, spdListTotal, uscEiyokaMain, pro_srtPrmkey, e_kon_edit_mode.genan, pro_DefRowCnt, pro_SetTaniCnt, pro_HitoribunColCnt, pro_UseColCnt, lblHitorigTtl, lblHitoriTanka, , , False)

            uscKonNo.Prp_Value = pro_srtPrmkey.kon_no
            '数量欄とデータグリッドの前後関係を逆転
            spdList.BringToFront()
            lblLine.BringToFront()
            spdTani.BringToFront()
            ' With heat loss enabled the totals panel starts at X 522, otherwise 497. The 25-pixel
            ' shift matches the wider grid in subOvrTglClickSub (785 against 760). The unit-price
            ' panel sits 210 pixels to the right, e.g. 732,476.
            pnlTtlg.Location = New Point(If(pro_srtPrmkey.sys_inf.netu = True, 522, 497), 476)
            pnlTtlTanka.Location = New Point(pnlTtlg.Location.X + 210, pnlTtlg.Location.Y)

            ' Tells the helper which e_col_no positions hold each field, so its reads and writes
            ' line up with this grid's column layout.
            pro_clsKonEditOrg.subSetColNo(e_col_no.key, e_col_no.ryo_shn_inf, e_col_no.s_tani_no, e_col_no.s_tani_name, e_col_no.s_tani_kanzan, _
                                          e_col_no.s_tani_tanka, _
                                            e_col_no.k_h_g, e_col_no.k_naiyo, e_col_no.k_tanka, _
                                            e_col_no.no, e_col_no.ryo_ico, e_col_no.shn_ico, e_col_no.ryo_no, e_col_no.name, e_col_no.kozuke, _
                                            e_col_no.netusonn, e_col_no.haiki, e_col_no.h_bun1_start, e_col_no.eiyoka_hitori, e_col_no.eiyoka_start, e_col_no.cut_cd, e_col_no.cut_name, e_col_no.gyo_cd, e_col_no.gyo_name, _
                                            e_col_no.tanka, e_col_no.tanka_tani, e_col_no.tyouri_siji_txt, e_col_no.tyouri_siji_btn)
            pro_clsKonEditOrg.subSetParamKey(pro_srtPrmkey)

            '単位欄の初期化
            spdTani.subSetInit(e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1.0, 0, 20.0)
            spdTani.subSetInfText(-1, -1, e_spd_inf_act.column_add, "No", 25, True, False, Nothing, e_alm_hzn.left, e_alm_vcl.center)
            spdTani.subSetInfText(-1, -1, e_spd_inf_act.column_add, "単位", 25, True, True, fncGetColor(e_color.tani_back_yti), e_alm_hzn.center, e_alm_vcl.center, , , , , , Color.Black)
            spdTani.subSetInfText(-1, -1, e_spd_inf_act.column_add, "換算", 100, True, True, fncGetColor(e_color.tani_back_yti), e_alm_hzn.left, e_alm_vcl.center, , , , , , Color.Black)
            spdTani.subSetInfText(-1, -1, e_spd_inf_act.column_add, "単価", 102, True, True, fncGetColor(e_color.tani_back_yti), e_alm_hzn.left, e_alm_vcl.center, , , , , , Color.Black)

            '献立合計欄の初期化
            spdListTotal.subSetInit(e_spd_op_mode.read_only, False, 0, True, False, -1, -1, -1.0, 0, 20.0, True)
            spdListTotal.subSetListDataInit(1)

            ' The returned count of nutrient columns is kept because subOvrInitPkg uses it to find
            ' the end of the nutrient column range.
            pro_EiyokaCnt = pro_clsKonEditOrg.fncAddColEiyoka(False)
            ' Column h_bun1_start + 3 gets a spanned header labelled as the usage unit.
            ' subOvrInitPkg leaves this column out of its tab groups, and the column after it is
            ' widened to 55.
            spdList.subAddColumnSpanCell(0, e_col_no.h_bun1_start + 3, 2, 2, True, "", 0)
            spdList.subSetColHeadInf(0, e_col_no.h_bun1_start + 3, "使用量単位")

            spdList.subSetColWidth(e_col_no.h_bun1_start + 4, , 55)

            ' Columns up to the per-person nutrient column stay frozen while scrolling
            ' horizontally. The totals grid freezes from column 0.
            spdList.subSetFrozonCol(e_col_no.eiyoka_hitori)
            spdListTotal.subSetFrozonCol(0)

            ' The first read happens last, after every column, span and helper setting is in
            ' place, because subOvrKonRead writes into those columns.
            Call subOvrRead()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Assigns each list column, from e_col_no.no to the last, to the tabs that show it, with the
    ''' group number as the row argument of subSetBtnCol. Select Case stops at the first match, so
    ''' no, ryo_no and name go to all three groups.
    ''' </summary>
    Protected Overrides Sub subOvrInitPkg()

        Try
            For col = e_col_no.no To spdList.Prp_ColCnt - 1
                Select Case col
                    Case e_col_no.no, e_col_no.ryo_no, e_col_no.name
                        For row = 0 To 2
                            subSetBtnCol(row, col)
                        Next
                    ' Menu-tab columns run from the dish icon through h_bun1_start + 2, then
                    ' h_bun1_start + 4, plus price and price unit. h_bun1_start + 3 is not in the
                    ' list.
                    Case e_col_no.ryo_ico To e_col_no.h_bun1_start + 2, e_col_no.h_bun1_start + 4, _
                         e_col_no.tanka, e_col_no.tanka_tani
                        ' The heat-loss column is registered only when the system uses heat loss.
                        ' Every other column in this range is always registered.
                        If col <> e_col_no.netusonn OrElse pro_srtPrmkey.sys_inf.netu = True Then
                            subSetBtnCol(0, col)
                        End If
                    Case e_col_no.cut_cd To e_col_no.tyouri_siji_btn
                        subSetBtnCol(2, col)
                    ' Nutrient columns run from the per-person column through eiyoka_start +
                    ' pro_EiyokaCnt - 1. Example: eiyoka_start 40 and 12 nutrients end at column
                    ' 51.
                    Case e_col_no.eiyoka_hitori To e_col_no.eiyoka_start + pro_EiyokaCnt - 1
                        subSetBtnCol(1, col)
                End Select
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "共用処理"

    ''' <summary>
    ''' Loads the menu for the current key. It builds a condition on six key columns of the dish
    ''' table and formats the helper's nutrient select template. It then passes the result to
    ''' subOvrKonRead in read_kon mode.
    ''' </summary>
    Protected Overrides Sub subOvrRead()

        Dim strSelect As String
        Dim strKonInf As String

        Try
            strKonInf = ""
            strKonInf = "T_献立基本料理.献立原案番号  = {0} "
            strKonInf += "AND T_献立基本料理.献立年月 = {1} "
            strKonInf += "AND T_献立基本料理.時間区分 = {2} "
            strKonInf += "AND T_献立基本料理.食種区分 = {3} "
            strKonInf += "AND T_献立基本料理.献立枝番 = {4} "
            strKonInf += "AND T_献立基本料理.献立番号 ='{5}' "
            ' The year-month is the first six characters of kon_day. The menu number is quoted as
            ' text; the other keys are inserted unquoted.
            strKonInf = String.Format(strKonInf, pro_srtPrmkey.kon_gen_no, pro_srtPrmkey.kon_day.Substring(0, 6), pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, pro_srtPrmkey.eda, pro_srtPrmkey.kon_no)

            ' The template is cached in pro_EiyoSelectSql, so subRcycel and subRcycelJisi only
            ' work after a read has run. subOvrInitBefore guarantees that by reading at startup.
            pro_EiyoSelectSql = pro_clsKonEditOrg.fncOvrGetEiyoSelectSql

            ' Fills the template's two slots with the per-person gram column and the heat-loss
            ' flag column names.
            strSelect = String.Format(pro_EiyoSelectSql, "一人分量g1", "熱損耗フラグ")

            Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.k_gen3, strSelect, strKonInf)

                subOvrKonRead(dt, e_konmei_read_mode.read_kon)

            End Using
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' Clears the list grid's busy flag even when the read fails.
            spdList.subSetExecFlg(False)
        End Try

    End Sub

    ''' <summary>
    ''' Dispatches toolbar, menu and button actions by id. The outer Finally restores the cursor,
    ''' including after the early Exit Sub on failed validation.
    ''' </summary>
    Protected Overrides Sub subOvrMenuOther(ByVal strMenuId As String)

        Dim intKeyNo As Integer
        Dim intTarget As Integer

        Try
            Select Case strMenuId
                Case e_tool_no.recycle_gen ' 原案献立_呼出
                    subRcycel()
                    ' kon_kind is set to genan only after subRcycel has finished.
                    pro_srtPrmkey.kon_kind = e_kon_kind.genan

                Case e_tool_no.recycle2_gen
                    ' subRcycelJisi reads kon_kind to choose between the planned and actual
                    ' tables, so kon_kind must be set before the call. With this path it always
                    ' takes the planned (yotei) branch.
                    pro_srtPrmkey.kon_kind = e_kon_kind.yotei
                    subRcycelJisi()

                Case e_tool_no.delete_line '料理行削除
                    subRyoLineDel()

                Case e_label_no.hitori_cnv '一人分量変換
                    ' The grid is first copied into pro_srtPrmkey.kon, so the conversion works on
                    ' the current screen contents.
                    Call subSetKonMem()
                    Call subHitoriCnv()

                Case e_label_no.pfc, e_label_no.square
                    subSetKonMem()

                    ' The graphs are built only from a menu that passes the update checks. On
                    ' failure nothing is written to the work tables.
                    If fncOvrUpdErrChk() = False Then Exit Sub

                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    Dim dt As DataTable
                    intKeyNo = 0
                    intTarget = 0
                    ' Takes the facility number and facility division from the first row of the
                    ' facility master. An empty table raises an exception, which the outer handler
                    ' wraps.
                    dt = pro_clsDb.fncGetTblData(e_data_kind.m_sisetsu)
                    Try
                        intKeyNo = dt.Rows(0)("施設番号")
                        intTarget = dt.Rows(0)("施設区分")
                    Finally
                        If Not dt Is Nothing Then
                            dt.Dispose()
                        End If
                    End Try

                    ' Writes the in-memory menu gathered by subSetKonMem into the work tables
                    ' before the preview runs, so the graph covers unsaved edits.
                    subOvrMakeWkTbl()

                    If strMenuId = e_label_no.pfc Then

                        ' The print number is set before the print class is created, which
                        ' receives pro_srtPrmkey. Both graphs take the same conditions: original
                        ' number, facility number, branch and its label, year-month and menu
                        ' number text.
                        pro_srtPrmkey.gmn_prt_no = e_gmn_prt_no.p_PfcGraph
                        'PFCグラフ

                        Dim clsPrintPFCGraph As New clsPrintPFCGraph_Gen(Me, e_syokki_ser_cd.gen_pfc, e_youshi.a4, pro_srtPrmkey, pro_clsDb)
                        '    条件設定

                        clsPrintPFCGraph.subSetCondition(pro_srtPrmkey.kon_gen_no, "", intKeyNo, "", pro_srtPrmkey.eda, uscEdaCmb.fncGetSelectedText, pro_srtPrmkey.kon_day.Substring(0, 6), uscKonNo.Prp_Text)
                        clsPrintPFCGraph.subPreviewMain()
                    Else
                        pro_srtPrmkey.gmn_prt_no = e_gmn_prt_no.p_KouseiGraph

                        Dim clsPrintShnKsiGraph As New clsPrintShnKsiGraph_Gen(Me, e_syokki_ser_cd.gen_pfc, e_youshi.a4, pro_srtPrmkey, pro_clsDb)

                        clsPrintShnKsiGraph.subSetCondition(pro_srtPrmkey.kon_gen_no, "", intKeyNo, "", pro_srtPrmkey.eda, uscEdaCmb.fncGetSelectedText, pro_srtPrmkey.kon_day.Substring(0, 6), uscKonNo.Prp_Text)
                        clsPrintShnKsiGraph.subPreviewMain()
                    End If

                Case e_tool_no.edit1_ryo
                    ' After the dish or food master form closes, food information in the grid is
                    ' refreshed so master edits show on screen.
                    pro_clsCom.subShowNextForm(Me, "frmEditRyo", pro_srtPrmkey, False)
                    pro_clsKonEditOrg.subUpdShnInfo()

                Case e_tool_no.edit1_shn
                    pro_clsCom.subShowNextForm(Me, "frmEditShn", pro_srtPrmkey, False)
                    pro_clsKonEditOrg.subUpdShnInfo()

                Case e_tool_no.eiyoka_select
                    Call subOvrEiyokaSelect()
                End Select
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            'ポインタセット
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds pro_srtPrmkey.kon from the grid. Only rows with a dish number start a new entry,
    ''' each marked for insert, and subSetRyoriMem fills it from that grid row. If no row has a dish
    ''' number, kon stays Nothing.
    ''' </summary>
    Protected Overrides Sub subSetKonMem()
        Dim strRyoNo As String = ""
        Dim intSelects As Integer = 0
        Dim strRyoCnt As String = ""
        Dim intMax As Integer = 0

        Try
            '料理選択がある行は登録用構造体へ移し変え
            pro_srtPrmkey.kon = Nothing
            For i As Integer = 0 To spdList.Prp_RowCnt - 1
                strRyoNo = spdList.fncGetText(i, e_col_no.ryo_no)
                If strRyoNo.Length > 0 Then
                    ' The array grows by one for each dish row found. Example: dish numbers on
                    ' rows 1, 5 and 9 give kon(0) to kon(2), in grid order.
                    ReDim Preserve pro_srtPrmkey.kon(intSelects)
                    pro_srtPrmkey.kon(intSelects).save_mode = e_save_mode.ins
                    ' The dish number text must parse as an integer, otherwise Integer.Parse
                    ' throws and the wrapped exception is rethrown. intMax is passed through
                    ' unchanged from zero.
                    subSetRyoriMem(pro_srtPrmkey.kon(intSelects), intMax, i, Integer.Parse(strRyoNo), False, True)
                    intSelects = intSelects + 1
                End If
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


#End Region

#Region "登録処理"

    ''' <summary>
    ''' Collects the grid into pro_srtPrmkey.kon before subOvrUpdate, which builds its statements
    ''' from that array.
    ''' </summary>
    Protected Overrides Sub subOvrUpdateBefore()

        Try
            subSetKonMem()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' Saves the menu as one batch: an update or insert of the header row, deletion of every dish
    ''' and food row for the key, then a fresh insert for each dish and each food in
    ''' pro_srtPrmkey.kon. The statements run in array order, so the deletes precede the inserts
    ''' that replace them.
    ''' </summary>
    Protected Overrides Sub subOvrUpdate()

        Dim strUpdWhere As String
        Dim strUpdTime As String
        Dim strSqlIns As String
        Dim strSqlDel As String
        Dim strSqlWhere As String
        Dim strSqlListUpd As String
        Dim strSqlUpd() As String
        Dim intNoCnt As Integer = -1
        Dim blnUpdFlg As Boolean
        Dim strKonNo As String
        Dim strYm As String


        Try

            strUpdTime = pro_clsDb.fncGetUpdTime()
            strUpdWhere = ""
            strSqlWhere = ""
            strSqlListUpd = ""
            strSqlIns = ""
            strKonNo = ""
            strYm = uscDate.Prp_FromDate.ToString("yyyyMM")

            ' Parsing and re-printing normalises the menu number, e.g. "007" becomes "7", so the
            ' number compares as an integer in every statement. A blank or non-numeric value
            ' throws.
            strKonNo = (Integer.Parse(uscKonNo.Prp_Value)).ToString

            ' The six key values, with the year-month quoted, form the leading columns of every
            ' INSERT ... SELECT below.
            strSqlIns = "  {0}"
            strSqlIns += ",'{1}' "
            strSqlIns += ",{2} "
            strSqlIns += ",{3} "
            strSqlIns += ",{4} "
            strSqlIns += ",{5} "
            strSqlIns = String.Format(strSqlIns, pro_srtPrmkey.kon_gen_no, strYm, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue, strKonNo)

            '①献立基本情報

            strUpdWhere = "{0}献立原案番号 =  {1} "
            strUpdWhere += "AND {0}献立年月 = '{2}' "
            strUpdWhere += "AND {0}時間区分 = {3} "
            strUpdWhere += "AND {0}食種区分 = {4} "
            strUpdWhere += "AND {0}献立枝番 = {5} "
            strUpdWhere += "AND {0}献立番号 = {6} "
            strUpdWhere = String.Format(strUpdWhere, "{0}", pro_srtPrmkey.kon_gen_no, strYm, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue, strKonNo)
            blnUpdFlg = False

            '存在確認
            blnUpdFlg = False
            strSqlWhere = String.Format(strUpdWhere, "T_献立基本.")
            Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.k_gen1, , strSqlWhere)
                ' Only exactly one matching header row counts as existing. Zero rows, or more than
                ' one, lead to the insert branch.
                If dt.Rows.Count = 1 Then
                    blnUpdFlg = True
                End If
            End Using

            intNoCnt += 1
            ReDim Preserve strSqlUpd(intNoCnt)

            '①-1  更新の場合
            If blnUpdFlg = True Then
                strSqlUpd(intNoCnt) = "UPDATE T_献立基本 "
                strSqlUpd(intNoCnt) += "SET 料理数 = {0} "
                strSqlUpd(intNoCnt) += ",   更新ユーザー名 = '{1}' "
                strSqlUpd(intNoCnt) += ",   更新日付 ='{2}' "
                strSqlUpd(intNoCnt) += "WHERE {3}"
                ' The dish count stored in the header is the number of entries in
                ' pro_srtPrmkey.kon.
                strSqlUpd(intNoCnt) = String.Format(strSqlUpd(intNoCnt), pro_srtPrmkey.kon.Length, pro_srtPrmkey.user_nm, strUpdTime, strSqlWhere)

                '①-1  新規追加の場合
            Else
                ' A new header row takes the six keys and the dish count, then empty strings for
                ' the next ten columns, then user name and update time.
                strSqlUpd(intNoCnt) = "INSERT INTO T_献立基本 "
                strSqlUpd(intNoCnt) += "SELECT {0} "
                strSqlUpd(intNoCnt) += ", {1} "
                strSqlUpd(intNoCnt) += ",'' "
                strSqlUpd(intNoCnt) += ",'' "
                strSqlUpd(intNoCnt) += ",'','','','','','','','' "
                strSqlUpd(intNoCnt) += ",'{2}','{3}' "
                strSqlUpd(intNoCnt) = String.Format(strSqlUpd(intNoCnt), strSqlIns, pro_srtPrmkey.kon.Length, pro_srtPrmkey.user_nm, strUpdTime)
            End If

            ' The delete statements use the key without a table prefix.
            strSqlWhere = String.Format(strUpdWhere, "")

            '②-1献立基本料理-- キーを対象とする料理すら全部DELETE()
            intNoCnt += 1
            ReDim Preserve strSqlUpd(intNoCnt)
            strSqlUpd(intNoCnt) = "DELETE FROM T_献立基本料理 "
            strSqlUpd(intNoCnt) += "WHERE {0} "
            strSqlUpd(intNoCnt) = String.Format(strSqlUpd(intNoCnt), strSqlWhere)

            '②-1献立基本食品-- キーを対象とする食品すべてDELETE()
            intNoCnt += 1
            ReDim Preserve strSqlUpd(intNoCnt)
            strSqlUpd(intNoCnt) = "DELETE FROM T_献立基本食品 "
            strSqlUpd(intNoCnt) += "WHERE {0} "
            strSqlUpd(intNoCnt) = String.Format(strSqlUpd(intNoCnt), strSqlWhere)

            '②-2 料理毎のINSERT文
            Dim strKoduke As String

            ' Dish rows follow the order of pro_srtPrmkey.kon. Name, kana and cooking instructions
            ' pass through fncStzSql before being placed inside quotes; numeric fields are
            ' inserted as they are.
            For r = 0 To pro_srtPrmkey.kon.Length - 1
                '料理レベルのループ
                With pro_srtPrmkey.kon(r)

                    intNoCnt += 1
                    ReDim Preserve strSqlUpd(intNoCnt)


                    strSqlUpd(intNoCnt) = "INSERT INTO T_献立基本料理 "
                    strSqlUpd(intNoCnt) += "SELECT {0}"
                    strSqlUpd(intNoCnt) += ", {1} "
                    strSqlUpd(intNoCnt) += ", {2} "
                    strSqlUpd(intNoCnt) += ", {3}, {4} "
                    strSqlUpd(intNoCnt) += ",'{5}','{6}'"
                    strSqlUpd(intNoCnt) += ",'{7}'"
                    strSqlUpd(intNoCnt) += ",'{8}','{9}' "

                    strSqlUpd(intNoCnt) = String.Format(strSqlUpd(intNoCnt), strSqlIns, .ryo_no, .mei_cnt, .t_dai, .t_sho, pro_clsDb.fncStzSql(.name), pro_clsDb.fncStzSql(.kana), pro_clsDb.fncStzSql(.tyori_siji), pro_srtPrmkey.user_nm, strUpdTime)
                    ' Template for five pairs of per-person unit and grams, taken from hitori(0)
                    ' to hitori(4), so each food needs at least five hitori entries.
                    strKoduke = "{0},{1},{2},{3},{4},{5},{6},{7}, {8},{9} "

                    '明細レベルのループ
                    For m = 0 To .shn.Length - 1
                        '【ひとりめの食品】
                        intNoCnt += 1
                        ReDim Preserve strSqlUpd(intNoCnt)

                        With .shn(m)
                            strKoduke = String.Format(strKoduke, .hitori(0).h_bun, .hitori(0).h_g, .hitori(1).h_bun, .hitori(1).h_g, .hitori(2).h_bun, _
                            .hitori(2).h_g, .hitori(3).h_bun, .hitori(3).h_g, .hitori(4).h_bun, .hitori(4).h_g)
                            strSqlUpd(intNoCnt) = "INSERT INTO T_献立基本食品 "
                            strSqlUpd(intNoCnt) += "SELECT {0}"
                            strSqlUpd(intNoCnt) += ", {1} "
                            strSqlUpd(intNoCnt) += ", {2} "
                            strSqlUpd(intNoCnt) += ", {3} "
                            strSqlUpd(intNoCnt) += ", {4}, {5} "
                            strSqlUpd(intNoCnt) += ", {6},{7},'{8}' "
                            strSqlUpd(intNoCnt) += ", {9} "
                            strSqlUpd(intNoCnt) += ", {10} "
                            strSqlUpd(intNoCnt) += ", {11} "
                            strSqlUpd(intNoCnt) += ", {12} "
                            strSqlUpd(intNoCnt) += ", {13} "
                            strSqlUpd(intNoCnt) += ", {14} "
                            strSqlUpd(intNoCnt) += ", {15} "
                            strSqlUpd(intNoCnt) += ", {16} "
                            strSqlUpd(intNoCnt) += ",'{17}','{18}' "

                            ' The 19 arguments follow the placeholder order: keys, detail and
                            ' attach numbers, owning dish number, attach flag and content, food
                            ' group, code and branch, per-person and usage units, the ten
                            ' per-person values, price, supplier, heat loss, cut code, display
                            ' number, user and time.
                            strSqlUpd(intNoCnt) = String.Format(strSqlUpd(intNoCnt), strSqlIns, .mei_no, .koduke_no, pro_srtPrmkey.kon(r).ryo_no, .koduke_flg, .koduke_naiyo _
                            , .shnGun, .shnCode, .shnEda, .h_tani, .u_tani _
                            , strKoduke, .tanka, .gyo_cd, .netu, .cut_cd _
                            , .disp_no, pro_srtPrmkey.user_nm, strUpdTime)
                            strKoduke = "{0},{1},{2},{3},{4},{5},{6},{7}, {8},{9} "

                        End With
                    Next
                End With
            Next

            ' The whole statement array goes to fncDbExec in one call.
            pro_clsDb.fncDbExec(strSqlUpd)

            '登録済みフラグセット
            pro_srtPrmkey.saved = True
            '再取得フラグセット
            pro_srtPrmkey.reload = True
            ' Marks the menu as saved and requests a reload, both on the shared key and through
            ' Prp_UpdReload.
            Prp_UpdReload = True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Lays a query result into the list grid. Rows of one dish must be contiguous: the count loop
    ''' and the walk below both move from one dish number to the next by position.
    ''' </summary>
    Protected Overridable Sub subOvrKonRead(ByVal dt As DataTable, ByVal prm_read_mode As e_konmei_read_mode)

        Dim intMei_cnt As Integer = 0
        Dim intRyoCno As Integer = 0
        Dim intRowIndex As Integer
        Dim blnFstFlg As Boolean
        Dim intSetrow As Integer
        Dim intPreNo As Integer = 0
        Dim intRowNo As Integer
        Dim row As DataRow
        Dim dtMeisai As DataTable
        Dim intDtRow As Integer = 0

        Try
            pro_max_mei_no = 0

            intMei_cnt = 0
            intPreNo = 0
            'DBデータの件数をカウント
            For i = 0 To dt.Rows.Count - 1
                ' Each new dish number adds its detail count plus one row for the dish itself.
                ' Example: dish 1 with 3 details and dish 2 with 2 details give (3+1)+(2+1) = 7. A
                ' dish numbered 0 would not be counted, since intPreNo starts at 0.
                If intPreNo <> dt.Rows(i).Item("料理番号") Then
                    intMei_cnt = intMei_cnt + (dt.Rows(i).Item("明細数") + 1)
                    intPreNo = dt.Rows(i).Item("料理番号")
                End If
            Next
            pro_max_mei_no = dt.Rows.Count

            ' Grid size is the default row count if fewer rows are needed, otherwise the needed
            ' count plus one, then one more in both cases. Example: default 30 and need 7 give 31;
            ' need 40 gives 42.
            pro_clsKonEditOrg.subListInit((If(intMei_cnt < pro_DefRowCnt, pro_DefRowCnt, intMei_cnt + 1)) + 1)

            intRyoCno = 0
            blnFstFlg = True

            ' Loading starts at grid row 1; row 0 is never written here.
            intSetrow = 1

            ' Each pass reads the dish fields from the current result row and writes them on the
            ' dish's grid row. It then gathers that dish's rows with 連番 above zero, sorted by 連番,
            ' into a clone that subSetRyoriMei writes below the dish row.
            Do While dt.Rows.Count >= intDtRow + 1
                row = dt.Rows(intDtRow)

                subSetRyoriList(intSetrow, row.Item("調理形態大分類"), row.Item("調理形態小分類"), row.Item("料理名"), row.Item("料理名かな"), row.Item("調理指示"))
                spdList.subSetText(intSetrow, e_col_no.ryo_no, row.Item("料理番号"))
                intRowNo = row.Item("明細数")

                dtMeisai = dt.Clone
                Dim rows() = dt.Select("料理番号 = " & row.Item("料理番号") & " AND 連番 > 0 ", "連番")
                For Each rowDel In rows
                    dtMeisai.ImportRow(rowDel)
                Next
                row = Nothing

                intSetrow = intSetrow + 1
                '料理明細Array,不足しているスペース分行を追加する
                pro_clsKonEditOrg.subSetRyoriMei(dtMeisai, prm_read_mode, intSetrow)

                ' The grid advances by the dish's 明細数, while the result index advances by the
                ' number of rows actually gathered. Example: dish on grid row 1 with 3 details
                ' puts the next dish on row 5.
                intSetrow = intSetrow + intRowNo

                intDtRow = intDtRow + dtMeisai.Rows.Count
            Loop
            ' Keeps at least default + 1 rows even for a short or empty menu, then scrolls to row
            ' 1.
            spdList.subSetRowCnt(Math.Max(spdList.Prp_RowCnt, pro_DefRowCnt + 1))
            spdList.subSetTopRow(1)

            subSetThoSijiAll()
            ' After all rows are placed, the No column is renumbered from 1, icons are set and
            ' totals recomputed. The current tab's layout is applied again so widths and edit
            ' start match the selected tab.
            spdList.subSetAutoNo(e_col_no.no, 1)

            subOvrSetIconCol(e_spd_inf_act.column_set)
            spdList.subSetActiveCell(1, e_col_no.name, clsEnum.e_focus_set.fcs_none)
            subOvrTtlSet(False)

            Call subOvrTglClickMain(tabMain.SelectedIndex)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' Busy flags and cursor are reset whether or not loading succeeded.
            spdList.subSetExecFlg(False)
            spdListTotal.subSetExecFlg(False)
            'ポインタをデフォルトに戻す
            Cursor = Cursors.Default

        End Try
    End Sub


    ''' <summary>
    ''' 印刷用ワークテーブルの作成
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subOvrMakeWkTbl()

        ' The same statement-array pattern as subOvrUpdate, aimed at the work tables named with
        ' the pub_strWkPlace prefix.
        Dim strInsSql As String
        Dim lst_Sql() As String = Nothing
        Dim intNoCnt As Integer = -1
        Dim intCnt As Integer
        Dim intCnt2 As Integer
        Dim strKoduke As String
        Dim strWhere As String
        Dim strTable() As String
        Dim strKonNo As String
        Dim strYm As String

        Try
            ' Index 0 is the header table, 1 the dish table and 2 the food table; the delete loop
            ' and each insert below rely on this order.
            strTable = {"T_献立基本", "T_献立基本料理", "T_献立基本食品"}

            strKoduke = ""
            strWhere = ""

            '*********************************
            '件名
            strYm = uscDate.Prp_FromDate.ToString("yyyyMM")

            strKonNo = (Integer.Parse(uscKonNo.Prp_Value)).ToString

            'Where文の作成
            strWhere = " {0},'{1}',{2},{3},{4},{5}"
            strWhere = String.Format(strWhere, pro_srtPrmkey.kon_gen_no, strYm, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue, strKonNo)

            '0.既存ワーク削除
            For i = 0 To strTable.Length - 1
                intNoCnt += 1
                ReDim Preserve lst_Sql(intNoCnt)
                lst_Sql(intNoCnt) = String.Format("DELETE FROM {0}{1}", pub_strWkPlace, strTable(i))
            Next

            '1.献立基本ワークへのINSERT
            intNoCnt += 1
            ReDim Preserve lst_Sql(intNoCnt)
            lst_Sql(intNoCnt) = String.Format("INSERT INTO {0} ", pub_strWkPlace & strTable(0))
            lst_Sql(intNoCnt) += "SELECT {0} "
            lst_Sql(intNoCnt) += ", {1} [料理数] "
            lst_Sql(intNoCnt) += ",'' [イメージファイル] "
            lst_Sql(intNoCnt) += ",'' [献立名] "
            lst_Sql(intNoCnt) += ",'' [反映日1],'' [反映日2],'' [反映日3],'' [反映日4]"
            lst_Sql(intNoCnt) += ",'' [反映日5],'' [反映日6],'' [反映日7],'' [反映日8]"
            lst_Sql(intNoCnt) += ",'','' "
            ' Like the saved header, the work header gets the dish count from pro_srtPrmkey.kon.
            ' Unlike subOvrUpdate, the last two columns are empty strings instead of user name and
            ' time.
            lst_Sql(intNoCnt) = String.Format(lst_Sql(intNoCnt), strWhere, pro_srtPrmkey.kon.Length)

            '1-1.料理レベル
            For intCnt = 0 To pro_srtPrmkey.kon.Length - 1
                With pro_srtPrmkey.kon(intCnt)
                    intNoCnt += 1
                    ReDim Preserve lst_Sql(intNoCnt)
                    lst_Sql(intNoCnt) = String.Format("INSERT INTO {0} ", pub_strWkPlace & strTable(1))
                    lst_Sql(intNoCnt) += "SELECT {0}"
                    lst_Sql(intNoCnt) += ", {1} [料理番号]"
                    lst_Sql(intNoCnt) += ", {2} [明細数]"
                    lst_Sql(intNoCnt) += ", {3} [調理形態大分類], {4} [調理形態小分類]"
                    lst_Sql(intNoCnt) += ",'{5}' [料理名],'{6}' [料理名かな]"
                    lst_Sql(intNoCnt) += ",'{7}' [調理指示] "
                    lst_Sql(intNoCnt) += ",'','' "
                    lst_Sql(intNoCnt) = String.Format(lst_Sql(intNoCnt), strWhere, .ryo_no, .mei_cnt, .t_dai, .t_sho, pro_clsDb.fncStzSql(.name), pro_clsDb.fncStzSql(.kana), pro_clsDb.fncStzSql(.tyori_siji))

                    'Insert文の作成
                    strInsSql = "{0},{1},{2},{3},{4},{5},{6},{7}, {8},{9} "

                    '1-2明細レベル
                    For intCnt2 = 0 To .shn.Length - 1
                        intNoCnt += 1
                        ReDim Preserve lst_Sql(intNoCnt)
                        With .shn(intCnt2)
                            strKoduke = String.Format(strInsSql, .hitori(0).h_bun, .hitori(0).h_g, .hitori(1).h_bun, .hitori(1).h_g, .hitori(2).h_bun, _
                            .hitori(2).h_g, .hitori(3).h_bun, .hitori(3).h_g, .hitori(4).h_bun, .hitori(4).h_g)
                            lst_Sql(intNoCnt) = String.Format("INSERT INTO {0} ", pub_strWkPlace & strTable(2))
                            lst_Sql(intNoCnt) += "SELECT {0}"
                            lst_Sql(intNoCnt) += ", {1} [明細番号]"
                            lst_Sql(intNoCnt) += ", {2} [個付番号]"
                            lst_Sql(intNoCnt) += ", {3} [料理番号]"
                            lst_Sql(intNoCnt) += ", {4} [個付フラグ], {5} [個付内容量]"
                            lst_Sql(intNoCnt) += ", {6} [食品群],{7} [食品コード],'{8}' [食品枝番]"
                            lst_Sql(intNoCnt) += ", {9} [一人分量単位]"
                            lst_Sql(intNoCnt) += ", {10} [使用量単位]"
                            lst_Sql(intNoCnt) += ", {11} "
                            lst_Sql(intNoCnt) += ", {12} [単価]"
                            lst_Sql(intNoCnt) += ", {13} [業者コード]"
                            lst_Sql(intNoCnt) += ", {14} [熱損耗フラグ]"
                            lst_Sql(intNoCnt) += ", {15} [切り方コード]"
                            lst_Sql(intNoCnt) += ", {16} [料理内表示番号]"
                            lst_Sql(intNoCnt) += ",'','' "
                            lst_Sql(intNoCnt) = String.Format(lst_Sql(intNoCnt), strWhere, .mei_no, .koduke_no, pro_srtPrmkey.kon(intCnt).ryo_no, .koduke_flg, .koduke_naiyo, _
                                    .shnGun, .shnCode, .shnEda, .h_tani, .u_tani _
                                    , strKoduke, .tanka, .gyo_cd, .netu, .cut_cd, .disp_no)
                        End With
                    Next
                End With
            Next
            pro_clsDb.fncDbExec(lst_Sql)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Adjusts the form when the tab changes. Per-person conversion is enabled only on tab 0, and
    ''' lblLine is visible only on tab 1. Each tab gets its own grid width, offset from tabMain and
    ''' first editable column.
    ''' </summary>
    Protected Overrides Sub subOvrTglClickSub(ByVal prm_Index As Integer)

        Dim blnVisible As Boolean
        Dim intX As Integer
        Dim intY As Integer


        Try
            blnVisible = If(prm_Index = 0, True, False)

            subMenuEnableSet(pro_menu_id.t_hitori_cnv, blnVisible)
            subToolMenuEnableSet(pro_menu_id.t_hitori_cnv, blnVisible)
            btnHitoriConv.Enabled = blnVisible

            intX = tabMain.Location.X
            intY = tabMain.Location.Y

            lblLine.Visible = If(prm_Index = 1, True, False)
            Select Case prm_Index
                Case e_btn_no.kondate
                    ' On the menu tab the grid is 785 pixels wide with heat loss and 760 without,
                    ' and editing starts at the dish icon column. The other tabs start at the dish
                    ' number column.
                    spdList.Width = If(pro_srtPrmkey.sys_inf.netu = True, 785, 760)
                    spdList.Location = New System.Drawing.Point(intX + 118, intY + 40)
                    spdList.subSetEditStartColNo(e_col_no.ryo_ico)
                Case e_btn_no.eiyoka
                    spdList.Width = 996
                    spdList.Location = New System.Drawing.Point(intX + 4, intY + 32)
                    lblLine.Location = New Point(spdList.Location.X, spdList.Location.Y + spdList.Height - 3)
                    spdList.subSetEditStartColNo(e_col_no.ryo_no)
                Case e_btn_no.tyouri_siji
                    ' The cooking instructions tab gets 971 - 120 = 851 pixels.
                    spdList.Width = 971 - 120
                    spdList.Location = New System.Drawing.Point(intX + 80, intY + 45)
                    spdList.subSetEditStartColNo(e_col_no.ryo_no)
            End Select
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Copies dishes from another original draft. The list form is shown with the shared key, and
    ''' if a menu was picked, it is read through the cached nutrient template and marked as edited.
    ''' </summary>
    Private Sub subRcycel()

        Dim strSqlKon As String
        Dim strKonInf As String

        Try
            '料理選択ツールバーで選択した場合は「料理」が選択されているので、献立基本料理が基点とする。例外：個付料理
            pro_srtPrmkey.subSetPrmKey(True)
            pro_clsCom.subShowNextForm(Me, "frmListSelGen", pro_srtPrmkey, True)

            '選択されていたら画面へ表示
            If pro_srtPrmkey.selected = True Then

                ' Repaints the form before the slower query so the closed dialog area does not
                ' stay blank.
                Me.Invalidate()
                Me.Refresh()

                'ポインタを砂時計にする
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                strKonInf = ""
                strKonInf = "T_献立基本料理.献立原案番号  = {0} "
                strKonInf += "AND T_献立基本料理.献立年月 = {1} "
                strKonInf += "AND T_献立基本料理.時間区分 = {2} "
                strKonInf += "AND T_献立基本料理.食種区分 = {3} "
                strKonInf += "AND T_献立基本料理.献立枝番 = {4} "
                strKonInf += "AND T_献立基本料理.献立番号 ='{5}' "
                ' select_inf(0) to (5) carry the picked menu's six keys in the same order as
                ' subOvrRead's condition. The result is read in read_rcl_yti mode.
                strKonInf = String.Format(strKonInf, pro_srtPrmkey.select_inf(0), pro_srtPrmkey.select_inf(1), pro_srtPrmkey.select_inf(2), pro_srtPrmkey.select_inf(3), pro_srtPrmkey.select_inf(4), pro_srtPrmkey.select_inf(5))
                strSqlKon = String.Format(pro_EiyoSelectSql, "一人分量g1", "熱損耗フラグ")
                Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.k_gen3, strSqlKon, strKonInf)
                    subOvrKonRead(dt, e_konmei_read_mode.read_rcl_yti)
                    ' The copied dishes count as unsaved edits, so changing the key afterwards
                    ' prompts before discarding them.
                    subOvrSetEditFlg(True)
                End Using

            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Copies dishes from a planned or actual menu. kon_kind chooses the source dish table, the
    ''' data kind and the read mode together, so all three always refer to the same source.
    ''' </summary>
    Private Sub subRcycelJisi()

        Dim strSqlKon As String
        Dim strKonInf As String
        Dim strTrn As String

        Try
            pro_srtPrmkey.subSetPrmKey(True)

            pro_clsCom.subShowNextForm(Me, "frmListSelKon", pro_srtPrmkey, False)

            '選択されていたら画面へ表示
            If pro_srtPrmkey.selected = True Then

                Me.Invalidate()
                Me.Refresh()

                'ポインタを砂時計にする
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                strKonInf = ""
                strKonInf += "{0}.施設番号 = {1} "
                strKonInf += "AND {0}.時間区分 = {2} "
                strKonInf += "AND {0}.食種区分 = {3} "
                strKonInf += "AND {0}.献立枝番 = {4} "
                strKonInf += "AND {0}.献立日   ='{5}' "
                ' The source is keyed by facility number and menu date rather than original number
                ' and year-month. select_inf(0) to (4) give facility, time, meal type, branch and
                ' date.
                strKonInf = String.Format(strKonInf, If(pro_srtPrmkey.kon_kind = e_kon_kind.yotei, "T_献立予定料理", "T_献立実績料理"), pro_srtPrmkey.select_inf(0), pro_srtPrmkey.select_inf(1), pro_srtPrmkey.select_inf(2), pro_srtPrmkey.select_inf(3), pro_srtPrmkey.select_inf(4))
                strSqlKon = String.Format(pro_EiyoSelectSql, "一人分量g1", "熱損耗フラグ")

                Using dt As DataTable = pro_clsDb.fncGetTblData(If(pro_srtPrmkey.kon_kind = e_kon_kind.yotei, e_data_kind.k_yotei3, e_data_kind.k_jyis3), strSqlKon, strKonInf)
                    subOvrKonRead(dt, If(pro_srtPrmkey.kon_kind = e_kon_kind.yotei, e_konmei_read_mode.read_rcl_yotei, e_konmei_read_mode.read_rcl_jisi))
                    subOvrSetEditFlg(True)
                End Using

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
End Class
