' Edits the dish list in spdList and the per-row counts in spdSsuSet for one key: the uscSisetuCmb
' and uscEdaCmb selections, the uscDate date, and the time_div and shokusyu_kbn values held in
' pro_srtPrmkey. Before a key control changes, its handler commits any pending spdList edit and
' asks whether to drop unsaved changes. After the change, uscSerch_Changed rebuilds pro_srtPrmkey,
' refetches shs_inf and shs_koduke_inf, and reloads; code that sets the controls itself raises
' pro_blnSerchListFlg so that each control does not trigger its own reload. subOvrRead fills
' spdList through subOvrKonRead and spdSsuSet through subReadSsu, and count edits flow back into
' pro_srtPrmkey and pro_clsKonEditOrg. Saving and printing both call subSetKonMem first and then
' rebuild the work tables with subMakeWkTbl. Event handlers show errors themselves, while the
' overridden routines rethrow them as ThrowException to the base form.
Imports System.Text

Public Class frmBaseEditKonAdjYti
    Inherits ComCalLib.frmBaseEditKonAdjOrg

    ''' <summary>
    ''' Screen title. The constructor copies it into pro_strGmnNm, and the edit-change confirmation
    ''' dialogs in this form use it as their caption.
    ''' </summary>
    Private pri_strGmnNm As String = "献立作成"

    ''' <summary>
    ''' The values are used directly as spdSsuSet column indexes. Their order must match the order
    ''' in which subOvrInitBefore adds columns (key, 学年, 実人数, 換算率, 換算人数), or reads and writes will
    ''' hit the wrong cells.
    ''' </summary>
    Protected Enum e_col_no_ssu
        key
        name
        jitu_nin
        kan_ritu
        kan_nin
    End Enum

    ''' <summary>
    ''' The values are compared with the tabMain index in subOvrTglClickSub, so kondate is 0 and
    ''' shokusu is 3. The test "prm_Index &lt; 3" that hides spdList depends on shokusu staying
    ''' last.
    ''' </summary>
    Protected Enum e_btn_no
        kondate
        eiyoka
        tyouri_siji
        shokusu
    End Enum

#Region "初期化"
    Public Sub New()
        InitializeComponent()

        ' This must run after InitializeComponent and before the base form uses pro_strGmnNm as
        ' the caption of its error messages.
        pro_strGmnNm = pri_strGmnNm
    End Sub

#End Region

#Region "イベント"
    ''' <summary>
    ''' One handler serves all three key controls. Setting prm_Cancel to True keeps the old
    ''' facility, branch or date, so the reload in uscSerch_Changed does not run and unsaved edits
    ''' survive.
    ''' </summary>
    Private Sub uscSerch_BeforeChanged(ByRef prm_Cancel As Boolean) Handles uscSisetuCmb.evtBeforeSelectedIndexChanged, uscEdaCmb.evtBeforeSelectedIndexChanged, uscDate.evtBeforeYmdChanged
        Try
            ' The prompt is skipped while the form is executing or while code sets the controls
            ' itself (pro_blnSerchListFlg). This stops uscDate_evtSelected and the f_change menu
            ' from asking a second time after they have already confirmed.
            If pro_blnExecFlg = False And pro_blnSerchListFlg = False Then
                ' A cell still in edit mode is committed first, so fncOvrGetEditFlg sees the value
                ' just typed and the user is asked about it.
                If spdList.fncGetEditMode = True Then
                    spdList.Focus()
                    spdList.subSetCellEditing(False, True)
                End If
                If fncOvrGetEditFlg() = True Then
                    ' Only a No answer cancels the change. Yes lets it go ahead and the reload
                    ' replaces the unsaved data.
                    If fncShowMessage(clsEnum.e_msg_no.q_edit_change, Me.pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = DialogResult.No Then
                        prm_Cancel = True
                    End If
                End If
            End If

        Catch ex As ThrowException
            'エラーメッセージを表示し終了
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            'エラーメッセージを表示し終了
            Dim exTrp As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            exTrp.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds pro_srtPrmkey from the current controls with the kind fixed to yotei. It refetches
    ''' the shs_inf and shs_koduke_inf arrays for that key, gives the updated key to
    ''' pro_clsKonEditOrg, and reloads everything through subOvrReadMain. The same steps must stay
    ''' in this order, because subReadSsu and the count edits index into the refreshed arrays.
    ''' </summary>
    Private Sub uscSerch_Changed() Handles uscSisetuCmb.evtSelectedIndexChanged, uscEdaCmb.evtSelectedIndexChanged, uscDate.evtYmdChanged
        Try
            If pro_blnExecFlg = False And pro_blnSerchListFlg = False Then
                ' The date goes into the key as yyyyMMdd text. For example, 2 April of a year
                ' becomes its four-digit year followed by "0402", which matches the form used in
                ' the WHERE clauses of subOvrRead.
                pro_srtPrmkey.subSetKey(Nothing, uscSisetuCmb.Prp_SelectedValue, uscDate.Prp_FromDate.ToString("yyyyMMdd"), Nothing, Nothing, uscEdaCmb.Prp_SelectedValue, Nothing, clsEnum.e_kon_kind.yotei, CType(Nothing, clsEnum.e_gmn_prt_no), CType(Nothing, System.Drawing.Color), CType(Nothing, System.Drawing.Size), CType(Nothing, Boolean), Nothing, Nothing)
                pro_clsCom.subGetShsKbn(CInt(pro_srtPrmkey.sisetu), CInt(pro_srtPrmkey.time_div), CInt(pro_srtPrmkey.shokusyu_kbn), CInt(pro_srtPrmkey.eda), pro_srtPrmkey.kon_day, pro_srtPrmkey.shs_inf, pro_srtPrmkey.shs_koduke_inf, clsEnum.e_kon_kind.yotei)
                pro_clsKonEditOrg.subSetParamKey(pro_srtPrmkey)
                subOvrReadMain(True)
            End If

        Catch ex As ThrowException
            'エラーメッセージを表示し終了
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            'エラーメッセージを表示し終了
            Dim exTrp As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            exTrp.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the caller's prmkey with the current facility, date and branch, so the list form that
    ''' opens next starts from the current selection. The f_read2 menu also calls this directly and
    ''' reads prm_Cancel to decide whether to open frmListSelKon.
    ''' </summary>
    Private Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey, ByRef prm_Cancel As Boolean) Handles uscDate.evtBtnClick
        Try
            If fncOvrGetEditFlg() = True Then
                If fncShowMessage(clsEnum.e_msg_no.q_edit_change, Me.pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = DialogResult.No Then
                    prm_Cancel = True
                    ' Leaving here keeps prmkey unchanged, so a refused confirmation does not
                    ' overwrite the key the caller passed in.
                    Exit Sub
                End If
            End If
            prmkey.subSetKey(Nothing, uscSisetuCmb.Prp_SelectedValue, uscDate.Prp_FromDate.ToString("yyyyMMdd"), Nothing, Nothing, uscEdaCmb.Prp_SelectedValue, Nothing, CType(Nothing, clsEnum.e_kon_kind), CType(Nothing, clsEnum.e_gmn_prt_no), CType(Nothing, System.Drawing.Color), CType(Nothing, System.Drawing.Size), CType(Nothing, Boolean), Nothing, Nothing)

        Catch ex As ThrowException
            'エラーメッセージを表示し終了
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            'エラーメッセージを表示し終了
            Dim exTrp As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            exTrp.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' Applies a key chosen in the list form. select_inf(0), (3) and (4) supply the facility, the
    ''' branch and the yyyyMMdd date, which fncSetYmdSlash turns into a slashed string that CDate
    ''' can parse.
    ''' </summary>
    Private Sub uscDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.evtSelected
        Dim exTrp As ThrowException
        Try
            ' While this flag is True, the three control assignments below do not each ask for
            ' confirmation or reload. A single explicit uscSerch_Changed call follows instead.
            pro_blnSerchListFlg = True
            uscSisetuCmb.Prp_SelectedValue = CInt(prmkey.select_inf(0))
            uscEdaCmb.Prp_SelectedValue = CInt(prmkey.select_inf(3))
            Dim strDate As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)

            uscDate.Prp_FromDate = CDate(strDate)
            ' The flag has to be cleared before uscSerch_Changed, because that handler does
            ' nothing while pro_blnSerchListFlg is True.
            pro_blnSerchListFlg = False
            Call uscSerch_Changed()

        Catch ex1 As ThrowException
            'エラーメッセージを表示し終了
            ex1.subErrMsgDisp(ex1.strClassName, ex1.strMethodName, Me.pro_strGmnNm, ex1.Message, MessageBoxIcon.Error, ex1.strBiko)
        Catch ex2 As Exception
            'エラーメッセージを表示し終了
            exTrp = New ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            exTrp.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex2.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Clears the flag again even when a conversion above throws, so later user changes to
            ' the key controls are not silently ignored.
            pro_blnSerchListFlg = False
        End Try
    End Sub

    ''' <summary>
    ''' When there are edits and the user answers No, the click does nothing. Otherwise the edit
    ''' flag is cleared if there were no edits, frmEditShs opens with gmn_prt_no set to
    ''' g_kon_tyosei_yti, and afterwards uscSerch_Changed reloads the counts and dishes from the
    ''' database, which discards any edits the user agreed to drop.
    ''' </summary>
    Private Sub btnShokusuu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShokusuu.Click
        If fncOvrGetEditFlg() = True Then
            If fncShowMessage(clsEnum.e_msg_no.q_edit_change, Me.pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = DialogResult.No Then
                Exit Sub
            End If
        Else
            Call subOvrSetEditFlg(False)    '編集状況をクリア
        End If
        pro_srtPrmkey.subSetKey(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, CType(Nothing, clsEnum.e_kon_kind), clsEnum.e_gmn_prt_no.g_kon_tyosei_yti, CType(Nothing, System.Drawing.Color), CType(Nothing, System.Drawing.Size), CType(Nothing, Boolean), Nothing, Nothing)
        pro_clsCom.subShowNextForm(CType(Me, frmBaseOrg), "frmEditShs", pro_srtPrmkey, True, True, True, True)

        Call uscSerch_Changed()

    End Sub

    Private Sub btnHitoriConv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHitoriConv.Click
        ' The three buttons reuse the menu dispatcher by passing the menu id as a string, so
        ' button and menu run the same code in subOvrMenuOther.
        Call subOvrMenuOther(CStr(pro_menu_id.t_hitori_cnv))
    End Sub

    Private Sub btnPfc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPfc.Click
        Call subOvrMenuOther(CStr(pro_menu_id.p_print_pfc))
    End Sub

    Private Sub btnShnKosei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShnKosei.Click
        Call subOvrMenuOther(CStr(pro_menu_id.p_print_shoks))
    End Sub

    ''' <summary>
    ''' Runs when a count cell leaves edit mode (and for pastes). The edited 実人数 is multiplied by
    ''' the row's 換算率 and rounded through fncHasuShori (mode sisyagonyu, argument 2). The result is
    ''' written to the 換算人数 cell, and both differences are applied to the row's shs_inf entry, to
    ''' its shs_koduke_inf group and to the total in shs_inf(0).
    ''' </summary>
    Private Sub spdSsuSet_evtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdSsuSet.evtEditModeOff
        Dim jituNinDif As Integer
        Dim kanNinDif As Decimal
        ' The key column's tag holds the index into pro_srtPrmkey.shs_inf that subReadSsu stored,
        ' because grid rows skip the entries that are not shown.
        Dim intIdx As Integer = CInt(spdSsuSet.fncGetTag(prm_intRow, e_col_no_ssu.key))
        Dim kanRitu As Decimal = CDec(spdSsuSet.fncGetValue(prm_intRow, e_col_no_ssu.kan_ritu, True))
        ' Example: with 30 entered and a 換算率 of 0.85, kanNin is 25.5 before rounding.
        Dim kanNin As Decimal = CDec(prm_edit_value * kanRitu)

        kanNin = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, kanNin, 2)
        spdSsuSet.subSetValue(prm_intRow, e_col_no_ssu.kan_nin, kanNin)

        Dim intNo As Integer = 0
        Dim decNo As Decimal = 0

        Dim kodukeNo As Integer = 0
        With pro_srtPrmkey.shs_inf(intIdx)
            ' The differences are taken against the stored old values before they are overwritten.
            ' Example: if 30 becomes 32 with a rate of 0.8, jituNinDif is 2 and kanNinDif is 25.60
            ' minus 24.00, which is 1.60.
            jituNinDif = CInt(prm_edit_value - .jitu_nin)
            kanNinDif = kanNin - .kan_nin
            .jitu_nin = CInt(prm_edit_value)
            .kan_nin = kanNin
            kodukeNo = .koduke_no
        End With

        ' The row's koduke_no selects its group in shs_koduke_inf. Only the 実人数 difference is
        ' added there; the group keeps no 換算人数.
        With pro_srtPrmkey.shs_koduke_inf(kodukeNo)
            .jitu_nin += jituNinDif
        End With

        ' Entry 0 of shs_inf holds the running totals. Adding the differences keeps it equal to
        ' the sum of the shown rows without summing them again.
        With pro_srtPrmkey.shs_inf(0)
            .jitu_nin += jituNinDif
            .kan_nin += kanNinDif
        End With

        ' Refreshes the total labels. pro_clsKonEditOrg then receives the updated key and
        ' recomputes every dish's usage from the new counts before the form is marked as edited.
        Call subSetSsuTtl()

        Call pro_clsKonEditOrg.subSetParamKey(pro_srtPrmkey)
        Call pro_clsKonEditOrg.subCalcUseRyoAll()

        Call subOvrSetEditFlg(True)

    End Sub

    'スプレッド貼付時
    Protected Sub spdSsuSet_evtPasteChange(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdSsuSet.evtPasteChange
        ' Locked cells are skipped, so a paste cannot change computed columns such as 換算人数 through
        ' the edit path.
        If spdSsuSet.fncGetCellLock(prm_intRow, prm_intCol) = False Then
            Call spdSsuSet_evtEditModeOff(prm_intRow, prm_intCol, prm_edit_value)
        End If
    End Sub

    Private Sub uscGyouji_evtTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uscGyouji.evtTextChanged
        ' Text that the program sets during a load (pro_blnExecFlg True) does not count as a user
        ' edit.
        If pro_blnExecFlg = False Then
            Call subOvrSetEditFlg(True)
        End If
    End Sub

#End Region

#Region "メニュー"
    ''' <summary>
    ''' メニュー作成
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitMenu()
        ' Registers the file, edit, print and navigation entries whose ids subOvrMenuOther
        ' dispatches. f_change is added both through subAddMenuDic and through subAddMenu, and the
        ' other ids through subAddMenuDic or subAddToolMenu.
        Try
            'サブメニューの作成
            Call subAddMenuDic(pro_menu_id.f_read2, "献立読込", clsEnum.e_menu_kbn.file, clsEnum.e_tool_menu_kind.tool_read2, False)
            Call subAddMenuDic(pro_menu_id.f_change, "学校・枝番・献立日の変更", clsEnum.e_menu_kbn.file, clsEnum.e_tool_menu_kind.tool_any, False) 'ツールバーは非表示
            Call subAddMenuDic(pro_menu_id.f_recycle, "過去の献立再利用", clsEnum.e_menu_kbn.file, clsEnum.e_tool_menu_kind.tool_recycle, False)

            Call subAddToolMenu(pro_menu_id.f_new, clsEnum.e_tool_kind.tool, False, "", "", False, Nothing, False)
            Call subAddMenu(pro_menu_id.f_change, "学校・枝番・献立日変更", clsEnum.e_menu_kbn.file, clsEnum.e_tool_menu_kind.tool_any)
            Call subAddToolMenu(pro_menu_id.f_read2, clsEnum.e_tool_kind.tool, False, "献立読込", "", False, Nothing, False)
            Call subAddToolMenu(pro_menu_id.f_recycle, clsEnum.e_tool_kind.tool, False, "過去の献立再利用", "", False, Nothing, False)
            Call subAddMenu(Nothing, "-", clsEnum.e_menu_kbn.file, clsEnum.e_tool_menu_kind.tool_any)
            Call subAddToolMenu(pro_menu_id.f_save, clsEnum.e_tool_kind.tool, False, "", "", False, Nothing, False)
            Call subAddToolMenu(pro_menu_id.e_ryo_del, clsEnum.e_tool_kind.tool, True, "", "", False, Nothing, False)

            Call subAddMenu(Nothing, "-", clsEnum.e_menu_kbn.edit, clsEnum.e_tool_menu_kind.tool_any)
            Call subAddToolMenu(pro_menu_id.e_line_ins, clsEnum.e_tool_kind.tool, True, "", "", False, Nothing, False)
            Call subAddToolMenu(pro_menu_id.e_line_del, clsEnum.e_tool_kind.tool, False, "", "", False, Nothing, False)
            Call subAddToolMenu(pro_menu_id.e_line_clr, clsEnum.e_tool_kind.tool, False, "", "", False, Nothing, False)
            Call subAddToolMenu(pro_menu_id.t_hitori_cnv, clsEnum.e_tool_kind.tool, True, "", "", False, Nothing, False)

            Call subAddToolMenu(pro_menu_id.p_print_pfc, clsEnum.e_tool_kind.tool, True, "", "", False, Nothing, False)
            Call subAddToolMenu(pro_menu_id.p_print_shoks, clsEnum.e_tool_kind.tool, False, "", "", False, Nothing, False)

            Call subAddToolMenu(pro_menu_id.f_exit, clsEnum.e_tool_kind.tool, True, "", "", False, Nothing, False)

            Call subAddMenu(pro_menu_id.t_to_ryomst, "", clsEnum.e_menu_kbn.par, clsEnum.e_tool_menu_kind.tool_any)
            Call subAddMenu(pro_menu_id.t_to_shnmst, "", clsEnum.e_menu_kbn.par, clsEnum.e_tool_menu_kind.tool_any)

            Call subAddMenu(pro_menu_id.t_eiyoka, "", clsEnum.e_menu_kbn.par, clsEnum.e_tool_menu_kind.tool_any)

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' Errors here are not shown. A ThrowException gets this method added to its path
            ' through subAddKeiro and is rethrown, and any other exception is wrapped in a new
            ' ThrowException, so the caller decides how to display it.
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

    ''' <summary>
    ''' メニュー時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrMenuSelect(ByVal toolkind As clsEnum.e_tool_menu_kind, ByVal blnMsg As Boolean, ByVal strMenuId As String)
        Try
            ' A null ActiveControl maps to an empty name, which matches neither case. The menu
            ' action then runs with no commit.
            Select Case If(Me.ActiveControl Is Nothing, "", Me.ActiveControl.Name)
                Case "spdList"
                    ' A pending cell edit in whichever grid has focus is committed before the base
                    ' class runs the menu action. Saving or printing then sees the value being
                    ' typed, and a spdSsuSet commit also goes through spdSsuSet_evtEditModeOff.
                    If spdList.fncGetEditMode = True Then
                        spdList.Focus()
                        spdList.subSetCellEditing(False, True)
                    End If
                Case "spdSsuSet"
                    If spdSsuSet.fncGetEditMode = True Then
                        spdSsuSet.Focus()
                        spdSsuSet.subSetCellEditing(False, True)
                    End If
            End Select
            MyBase.subOvrMenuSelect(toolkind, blnMsg, strMenuId)

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

#End Region

#Region "データ読み込み"
    ''' <summary>
    ''' フォームの初期表示を行う
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try
            ' Must be set before clsKonEdit is built below, because the constructor receives
            ' pro_SetTaniCnt.
            pro_SetTaniCnt = 2

            uscSisetuCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.sisetu, "", "", "")
            uscEdaCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.eda, "", "", "")
            uscDate.subSetInit(pro_srtPrmkey, pro_srtPrmkey.kon_day)

            spdList.BringToFront()
            lblLine.BringToFront()
            spdTani.BringToFront()
            ' The totals panel starts at x 442 when sys_inf.netu is set and at 417 otherwise. The
            ' unit-price panel follows 236 pixels to its right, so both move together.
            pnlTtlg.Location = New System.Drawing.Point(If(pro_srtPrmkey.sys_inf.netu, 442, 417), pnlTtlg.Location.Y)
            pnlTtlTanka.Location = New System.Drawing.Point(pnlTtlg.Location.X + 236, pnlTtlg.Location.Y)

            ' pro_clsKonEditOrg shares spdList, spdTani, spdListTotal, uscEiyokaMain and the total
            ' labels with this form and works in yotei_yti mode. It has to exist before
            ' subOvrRead, which hands it the loaded rows.
            pro_clsKonEditOrg = New clsKonEdit(Me, spdList, spdTani, spdListTotal, uscEiyokaMain, pro_srtPrmkey, clsEnum.e_kon_edit_mode.yotei_yti, pro_DefRowCnt, pro_SetTaniCnt, pro_HitoribunColCnt, pro_UseColCnt _
                                               , lblHitorigTtl, lblHitoriTanka, lblTtlPlice, lblTtlPliceTax, True)

            ' shs_inf and shs_koduke_inf are filled here before any count row is built; subReadSsu
            ' and spdSsuSet_evtEditModeOff index into both arrays.
            Call pro_clsCom.subGetShsKbn(CInt(pro_srtPrmkey.sisetu), CInt(pro_srtPrmkey.time_div), CInt(pro_srtPrmkey.shokusyu_kbn), CInt(pro_srtPrmkey.eda), pro_srtPrmkey.kon_day, pro_srtPrmkey.shs_inf, pro_srtPrmkey.shs_koduke_inf, clsEnum.e_kon_kind.yotei)
            pro_clsKonEditOrg.subSetParamKey(pro_srtPrmkey)

            ' Passes this form's e_col_no layout to the base form so that the shared code
            ' addresses the same spdList columns.
            Call subSetColNo(e_col_no.key, e_col_no.ryo_shn_inf, e_col_no.s_tani_no, e_col_no.s_tani_name, e_col_no.s_tani_kanzan, e_col_no.s_tani_tanka _
                             , e_col_no.k_h_g, e_col_no.k_naiyo, e_col_no.k_tanka, e_col_no.no, e_col_no.ryo_ico, e_col_no.shn_ico, e_col_no.ryo_no, e_col_no.name _
                             , e_col_no.kozuke, e_col_no.netusonn, e_col_no.haiki, e_col_no.h_bun1_start, e_col_no.eiyoka_hitori, e_col_no.eiyoka_start _
                             , e_col_no.cut_cd, e_col_no.cut_name, e_col_no.gyo_cd, e_col_no.gyo_name, e_col_no.tanka, e_col_no.tanka_tani _
                             , e_col_no.tyouri_siji_txt, e_col_no.tyouri_siji_btn _
                             , -99, -99, -99, -99, -99, -99 _
                             )

            '単位グリッド
            spdTani.subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1, 0, 20, False, True, True, Nothing, False, False, -1, True, False, True, True, False, 0, True, False, False, False, False)

            '行
            spdTani.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, ImeMode.On)
            '単位名１
            spdTani.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "単位", 25, True, True, clsShard.fncGetColor(clsEnum.e_color.tani_back_yti), clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, ImeMode.On)
            '単位換算１
            spdTani.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "換算", 100, True, True, clsShard.fncGetColor(clsEnum.e_color.tani_back_yti), clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, ImeMode.On)
            '単位単価
            spdTani.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "単価", 102, True, True, clsShard.fncGetColor(clsEnum.e_color.tani_back_yti), clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, ImeMode.On)

            'トータルグリッド
            spdListTotal.subSetInit(clsEnum.e_spd_op_mode.read_only, False, 0, True, False, -1, -1, -1, 0, 20, True, True, True, Nothing, False, False, -1, True, False, True, True, False, 0, True, False, False, False, False)

            Call spdListTotal.subSetListDataInit(1, -1, 0, 0, 0)

            '食数設定グリッド
            spdSsuSet.subSetInit(clsEnum.e_spd_op_mode.nomal, False, 0, True, False, -1, -1, 25, 1, 28, True, True, True, Nothing, True, False, 1, True, False, True, True, False, 0, True, False, False, False, False)

            '行ヘッダ
            spdSsuSet.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "key", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
            '学年
            spdSsuSet.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "学年", 80, True, True, Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 12, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            '実人数
            spdSsuSet.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "実人数", 80, False, True, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 12, "", False, 0, False, Nothing, 0, 9999, 0, False, 1, "0")
            '換算率
            spdSsuSet.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "換算率", 80, True, True, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 12, "", False, 0, False, Nothing, 2, 99, 0, False, 1, "0")
            '換算人数
            spdSsuSet.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "換算人数", 80, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 12, "", False, 0, False, Nothing, 2, 99, 0, False, 1, "0")

            '食数設定料理マスタ
            spdKonRyo.subSetInit(clsEnum.e_spd_op_mode.read_only, False, 0, True, False, -1, -1, 28, 1, 28, True, True, True, Nothing, False, False, -1, True, False, True, True, False, 0, True, False, False, False, False)

            '列ヘッダ
            Call spdKonRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 40, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, ImeMode.On)
            '料理名１
            Call spdKonRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料　理　名", 280, True, True, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 12, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, ImeMode.On)
            '形態

            Call spdKonRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "調　理　形　態", 110, True, True, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 12, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, ImeMode.On)
            Call spdKonRyo.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "", 110, True, True, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 12, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, ImeMode.On)

            ' The spdKonRyo columns are filled on the shokusu tab: column 1 gets the dish name,
            ' and columns 2 and 3 get display names looked up by 調理形態大分類 and 調理形態小分類.
            Call spdKonRyo.subAddColumnSpanCell(0, 2, 1, 2, True, "", 0)

            Call spdKonRyo.subSetListDataInit(12, -1, 0, 0, 0)
            Call spdKonRyo.subSetAutoNo(0, 0)
            Call spdKonRyo.subSetExecFlg(False)

            '栄養価列数取得
            pro_EiyokaCnt = pro_clsKonEditOrg.fncAddColEiyoka(False, False)

            '料理名までを固定する(栄養価タブの合計行はその右から一覧と同じ列を並べる)
            Call spdList.subSetFrozonCol(e_col_no.kozuke)
            Call spdListTotal.subSetFrozonCol(0)

            ' The data is read only after every grid and pro_clsKonEditOrg are set up, because
            ' subOvrRead writes to all of them.
            Call subOvrRead()

            ' Places the cursor on the first count row's 実人数 column, the first cell a user can
            ' edit in spdSsuSet.
            Call spdSsuSet.subSetActiveCell(0, e_col_no_ssu.jitu_nin, clsEnum.e_focus_set.fcs_none)

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

    ''' <summary>
    ''' データをスプレットに読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrRead()
        Dim strSelect As String
        Dim dt As DataTable
        Dim strWhere As String

        Try
            strWhere = ""

            ' The five key conditions are filled in with String.Format below. Values come from the
            ' controls and are put straight into the SQL text, and the date is quoted as yyyyMMdd.
            strWhere = "T_献立予定料理.施設番号 = {0} "
            strWhere += "AND T_献立予定料理.時間区分 = {1} "
            strWhere += "AND T_献立予定料理.食種区分 = {2} "
            strWhere += "AND T_献立予定料理.献立枝番 = {3} "
            strWhere += "AND T_献立予定料理.献立日   ='{4}' "

            strWhere = String.Format(strWhere, uscSisetuCmb.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue, uscDate.Prp_FromDate.ToString("yyyyMMdd"))

            'SQL文取得
            pro_EiyoSelectSql = pro_clsKonEditOrg.fncOvrGetEiyoSelectSql()

            ' Fills the first two placeholders of the select template with the column names
            ' "一人分量g1" and "熱損耗フラグ".
            strSelect = String.Format(pro_EiyoSelectSql, "一人分量g1", "熱損耗フラグ")
            dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_kon3, strSelect, strWhere, "", "", "", Nothing)
            ' The inner Finally disposes the table even if subOvrKonRead throws, and the outer
            ' Catch still wraps and rethrows the error.
            Try
                Call subOvrKonRead(dt, clsEnum.e_konmei_read_mode.read_kon)
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            End Try

            ' The same WHERE is reused for the count grid. subReadSsu removes the table prefix
            ' itself.
            Call subReadSsu(strWhere)

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

    ''' <summary>
    ''' Loads "行事メモ" into uscGyouji and rebuilds spdSsuSet from pro_srtPrmkey.shs_inf, which must
    ''' already be fetched for the same key. Entries with shokuin_flg set or a gakunen_no of 0 or
    ''' less are left out, and each shown row keeps its shs_inf index in its tag.
    ''' </summary>
    Protected Sub subReadSsu(ByVal prm_where As String)
        Dim dt As DataTable
        Dim intIdx As Integer
        Dim kodukeNo As Integer
        Dim jitu_nin As Integer
        Dim kan_nin As Decimal
        Try
            ' The k_kon8 query does not use the T_献立予定料理 alias, so the prefix is removed. For
            ' example, "T_献立予定料理.施設番号 = 3" becomes "施設番号 = 3".
            prm_where = prm_where.Replace("T_献立予定料理.", "")

            '全データ読込（マスタ示名、表示順を抽出）
            dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_kon8, "", prm_where, "", "", "", Nothing)
            Try
                ' With no row the memo is cleared, so a key with no stored header does not show
                ' the previous key's memo.
                If dt.Rows.Count > 0 Then
                    uscGyouji.Prp_Text = CStr(dt.Rows(0)("行事メモ"))
                Else
                    uscGyouji.Prp_Text = ""
                End If
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            End Try

            ' Resets the grid to a fixed size first. subSetRowCnt later cuts it to the number of
            ' rows actually filled.
            spdSsuSet.subSetListDataInit(13, -1, 0, 0, 0)

            kodukeNo = 0
            jitu_nin = 0
            kan_nin = 0

            For intIdx = 0 To pro_srtPrmkey.shs_inf.Length - 1
                With pro_srtPrmkey.shs_inf(intIdx)
                    ' Example: if shs_inf holds entries 0 to 4 and only 2 and 4 pass this test,
                    ' grid rows 0 and 1 get tags 2 and 4. Entry 0, used as the total by
                    ' spdSsuSet_evtEditModeOff, appears as a row only if it passes the test.
                    If .shokuin_flg = False And .gakunen_no > 0 Then

                        spdSsuSet.subSetTag(kodukeNo, e_col_no_ssu.key, intIdx)

                        spdSsuSet.subSetText(kodukeNo, e_col_no_ssu.key, .gakunen_no)
                        spdSsuSet.subSetText(kodukeNo, e_col_no_ssu.name, .gakunen_name)
                        spdSsuSet.subSetText(kodukeNo, e_col_no_ssu.jitu_nin, .jitu_nin)
                        spdSsuSet.subSetText(kodukeNo, e_col_no_ssu.kan_ritu, .kan_ritu)
                        spdSsuSet.subSetText(kodukeNo, e_col_no_ssu.kan_nin, .kan_nin)

                        kodukeNo += 1
                        jitu_nin += .jitu_nin
                        kan_nin += .kan_nin
                    End If

                End With
            Next

            ' kodukeNo now equals the number of shown rows, so no empty editable rows are left
            ' below the data.
            spdSsuSet.subSetRowCnt(kodukeNo)
            spdSsuSet.subSetExecFlg(False)

            Call subSetSsuTtl()

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

    ''' <summary>
    ''' Central dispatcher for menu and button actions; strMenuId is the menu id as a string. The
    ''' Finally resets the cursor, so the wait cursor set by the print branch is cleared even when
    ''' the error check exits early.
    ''' </summary>
    Protected Overrides Sub subOvrMenuOther(ByVal strMenuId As String)
        Dim blnOk As Boolean
        Dim intSno As Integer
        Dim strList As String
        Dim intIdx As Integer
        Dim strWhere As String
        Dim strSisetu As String
        Try
            Select Case strMenuId

                ' f_change moves the current dish list to another facility, branch or date. The
                ' chosen key's counts are loaded, but the dishes are kept in memory and the form
                ' is marked as edited, so they are written under the new key only when saved.
                Case CStr(pro_menu_id.f_change)
                    blnOk = True

                    If fncOvrGetEditFlg() = True Then
                        If fncShowMessage(clsEnum.e_msg_no.q_edit_change, Me.pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = DialogResult.No Then
                            blnOk = False
                        End If
                    End If

                    If blnOk = True Then
                        '料理選択画面表示
                        strList = ""
                        intSno = 0
                        ' Row 0 is skipped, and only rows that fncOvrGetRowKind reports as dish
                        ' rows are used. Their names are joined with tabs, for example "A" and "B"
                        ' become "A" + vbTab + "B", and passed to frmSelectChange.
                        For intIdx = 1 To spdList.Prp_RowCnt - 1
                            If Me.fncOvrGetRowKind(intIdx) = clsEnum.e_kon_row_kind.ryo Then
                                strList = strList & If(intSno > 0, vbTab, "") & spdList.fncGetText(intIdx, e_col_no.name, True)
                                intSno += 1
                            End If
                        Next

                        pro_srtPrmkey.subSetPrmKey(strList)
                        pro_clsCom.subShowNextForm(CType(Me, frmBaseOrg), "frmSelectChange", pro_srtPrmkey, False, True, True, True)

                        If pro_srtPrmkey.selected = True Then

                            '施設・日にち画面反映
                            strWhere = ""
                            ' The flag suppresses the confirm and reload handlers while the key
                            ' controls are set to the chosen values. A reload would replace the
                            ' dish list this branch is meant to keep.
                            pro_blnSerchListFlg = True
                            uscSisetuCmb.Prp_SelectedValue = CInt(pro_srtPrmkey.sisetu)

                            uscEdaCmb.Prp_SelectedValue = CInt(pro_srtPrmkey.eda)
                            uscDate.Prp_FromDate = CDate(pro_clsDate.fncSetYmdSlash(pro_srtPrmkey.kon_day, True))

                            pro_blnSerchListFlg = False

                            '授乳婦献立取得
                            pro_clsCom.subGetShsKbn(CInt(pro_srtPrmkey.sisetu), CInt(pro_srtPrmkey.time_div), CInt(pro_srtPrmkey.shokusyu_kbn), CInt(pro_srtPrmkey.eda), pro_srtPrmkey.kon_day, pro_srtPrmkey.shs_inf, pro_srtPrmkey.shs_koduke_inf, clsEnum.e_kon_kind.yotei)
                            pro_clsKonEditOrg.subSetParamKey(pro_srtPrmkey)

                            strWhere = "T_献立予定料理.施設番号 = {0} "
                            strWhere += "AND T_献立予定料理.時間区分 = {1} "
                            strWhere += "AND T_献立予定料理.食種区分 = {2} "
                            strWhere += "AND T_献立予定料理.献立枝番 = {3} "
                            strWhere += "AND T_献立予定料理.献立日   ='{4}' "

                            ' Unlike subOvrRead, this WHERE takes its values from pro_srtPrmkey,
                            ' which frmSelectChange has just set, and kon_day is used as stored.
                            strWhere = String.Format(strWhere, pro_srtPrmkey.sisetu, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, pro_srtPrmkey.eda, pro_srtPrmkey.kon_day)

                            Call subReadSsu(strWhere)
                            ' After the new counts are loaded, the dish details are reset with -1
                            ' and usage is recomputed, so quantities match the new key's counts.
                            pro_clsKonEditOrg.subKodukeMeiReset(-1)
                            pro_clsKonEditOrg.subCalcUseRyoAll()

                            Call subOvrSetEditFlg(True)

                            'frmEditKonAdjOrg用計算メソッド
                            pro_clsKonEditOrg.subSetEiyoTtlCalc()

                        End If
                    End If

                Case CStr(pro_menu_id.f_read2)
                    ' subSetPrmKey(False) prepares the key for the list form. uscDate_evtBtnClick
                    ' is reused for the unsaved-changes prompt and to fill in the current
                    ' selection, and blnCol comes back True if the user refused.
                    Dim blnCol As Boolean = False
                    pro_srtPrmkey.subSetPrmKey(False)
                    Call uscDate_evtBtnClick(clsEnum.e_from_to.date_from, pro_srtPrmkey, blnCol)
                    If blnCol = False Then
                        pro_clsCom.subShowNextForm(CType(Me, frmBaseOrg), "frmListSelKon", pro_srtPrmkey, False, True, True, True)
                        If pro_srtPrmkey.selected = True Then
                            Call uscDate_evtSelected(clsEnum.e_from_to.date_from, pro_srtPrmkey)
                        End If
                    End If

                Case CStr(pro_menu_id.f_recycle)
                    Call subRcycel()
                    ' subRcycel may have switched kon_kind to the kind chosen in the list. It is
                    ' set back to yotei so that later reads and saves use the yotei tables.
                    pro_srtPrmkey.kon_kind = clsEnum.e_kon_kind.yotei

                Case CStr(pro_menu_id.e_ryo_del)
                    Call subRyoLineDel()

                Case CStr(pro_menu_id.t_hitori_cnv)

                    Call subSetKonMem()
                    Call subHitoriCnv()
                    Call pro_clsKonEditOrg.subCalcUseRyoAll()

                ' Both print menus first capture the grids in memory and check for errors. They
                ' then rebuild the work tables, because the graph classes read from the key
                ' prepared here rather than from the grids.
                Case CStr(pro_menu_id.p_print_pfc), CStr(pro_menu_id.p_print_shoks)
                    Call subSetKonMem()

                    blnOk = fncOvrUpdErrChk()

                    If blnOk = False Then
                        Exit Sub
                    End If

                    Me.Cursor = Cursors.WaitCursor
                    Call subMakeWkTbl()
                    ' The first three characters of the facility combo text are dropped before it
                    ' goes to the report. This requires the text to be at least three characters
                    ' long.
                    strSisetu = uscSisetuCmb.fncGetSelectedText.Substring(3, uscSisetuCmb.fncGetSelectedText.Length - 3)

                    ' strMenuId is numeric text, so CDbl lets it be compared with the menu id
                    ' value to choose between the two graph types.
                    If CDbl(strMenuId) = pro_menu_id.p_print_pfc Then
                        pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_PfcGraph

                        Dim pfc_graph As New clsPrintPFCGraph(Me, 68, clsEnum.e_youshi.a4, pro_srtPrmkey, pro_clsDb)
                        Call pfc_graph.subSetCondition(CInt(pro_srtPrmkey.sisetu), strSisetu, CInt(pro_srtPrmkey.eda), uscEdaCmb.fncGetSelectedText,
                                                      pro_srtPrmkey.kon_day, pro_srtPrmkey.kon_day, clsEnum.e_kon_kind.yotei, "予定献立", clsEnum.e_zanshoku.no)

                        Call pfc_graph.subPreviewMain()

                    Else
                        pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_KouseiGraph

                        Dim pro_shn_graph As New clsPrintShnKsiGraph(Me, 68, clsEnum.e_youshi.a4, pro_srtPrmkey, pro_clsDb)
                        Call pro_shn_graph.subSetCondition(CInt(pro_srtPrmkey.sisetu), strSisetu, CInt(pro_srtPrmkey.eda), uscEdaCmb.fncGetSelectedText,
                                                      pro_srtPrmkey.kon_day, pro_srtPrmkey.kon_day, clsEnum.e_kon_kind.yotei, "予定献立", clsEnum.e_zanshoku.no, 0)
                        Call pro_shn_graph.subPreviewMain()

                    End If

                Case CStr(pro_menu_id.t_to_ryomst)
                    ' After the master edit form closes, subUpdShnInfo refreshes the data in
                    ' pro_clsKonEditOrg so that master changes reach the open list.
                    Call pro_clsCom.subShowNextForm(CType(Me, frmBaseOrg), "frmEditRyo", pro_srtPrmkey, False, True, True, True)
                    Call pro_clsKonEditOrg.subUpdShnInfo()

                Case CStr(pro_menu_id.t_to_shnmst)
                    Call pro_clsCom.subShowNextForm(CType(Me, frmBaseOrg), "frmEditShn", pro_srtPrmkey, False, True, True, True)
                    Call pro_clsKonEditOrg.subUpdShnInfo()

                Case CStr(pro_menu_id.t_eiyoka)
                    Call subOvrEiyokaSelect()
                Case Else

            End Select

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' フォームの初期表示を行う
    ''' </summary>
    '''  <remarks></remarks>
    Protected Overrides Sub subOvrInitPkg()
        ' Goes through spdList columns from e_col_no.no to the last column and calls subSetBtnCol
        ' with row numbers 0 to 2 by column group. Select Case uses the first matching range, so a
        ' column in two ranges only gets the first treatment.
        Dim intCol As Integer
        Dim intRow As Integer
        Dim col_max_eiyo As Integer

        Try
            ' The first range ends four columns past h_bun1_start. Example: if h_bun1_start were
            ' 10, col_max_eiyo would be 14.
            col_max_eiyo = e_col_no.h_bun1_start + 3 + 2 - 1

            For intCol = e_col_no.no To spdList.Prp_ColCnt - 1
                Select Case intCol
                    Case e_col_no.no, e_col_no.ryo_no, e_col_no.name
                        For intRow = 0 To 2
                            Call subSetBtnCol(intRow, intCol)
                        Next
                    Case e_col_no.ryo_ico To col_max_eiyo, e_col_no.gyo_cd To e_col_no.tanka_tani
                        Dim bln As Boolean
                        ' The netusonn column gets no setup when sys_inf.netu is off, matching the
                        ' narrower spdList width used for that setting on the kondate tab.
                        If intCol = e_col_no.netusonn AndAlso pro_srtPrmkey.sys_inf.netu = False Then
                            bln = False
                        Else
                            bln = True
                        End If
                        If bln = True Then
                            Call subSetBtnCol(0, intCol)
                        End If
                    Case e_col_no.cut_cd To e_col_no.tyouri_siji_btn
                        Call subSetBtnCol(2, intCol)

                    ' The upper bound grows with pro_EiyokaCnt, so nutrient columns added in
                    ' subOvrInitBefore are all included.
                    Case e_col_no.eiyoka_hitori To e_col_no.eiyoka_start + pro_EiyokaCnt - 1
                        Call subSetBtnCol(1, intCol)

                End Select

            Next

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

#End Region

#Region "データ更新"
    ''' <summary>
    ''' データ更新のため、データを編集
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrUpdateBefore()
        Try
            ' The grid contents are copied into pro_srtPrmkey.kon through subSetKonMem here,
            ' before fncSetWorkTbl and subMakeWkTbl turn that copy into SQL.
            Call subSetKonMem()
        Catch ex As ThrowException
            'エラーメッセージを表示し終了
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

    ''' <summary>
    ''' データ更新
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrUpdateMain(Optional ByVal blnMsg As Boolean = True, Optional ByRef prm_ret_err_chk As Boolean = True)
        ' Saves in this order: capture the grids, check for errors, build the work tables, then
        ' open frmEditKonSave with the memo text. A failed check or a False from fncSetWorkTbl
        ' stops the save with nothing shown to frmEditKonSave.
        Dim strKey As String

        Try
            Call subOvrUpdateBefore()
            If fncOvrUpdErrChk() = False Then
                Exit Sub
            End If
            If fncSetWorkTbl() = False Then
                Exit Sub
            End If

            strKey = "frmEditKonSave"
            pro_srtPrmkey.subSetPrmKey(uscGyouji.Prp_Text)
            pro_clsCom.subShowNextForm(CType(Me, frmBaseOrg), strKey, pro_srtPrmkey, False, True, True, True)
            ' reload is set whether or not the user confirmed in the save form.
            pro_srtPrmkey.reload = True

            '保存された場合は改めて読込直し
            If pro_srtPrmkey.selected = True Then
                uscSisetuCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.sisetu, "", "", "")
                uscEdaCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.eda, "", "", "")
                uscDate.subSetInit(pro_srtPrmkey, pro_srtPrmkey.kon_day)

                Call subOvrSetEditFlg(False)
                pro_srtPrmkey.saved = True

                Call pro_clsCom.subGetShsKbn(CInt(pro_srtPrmkey.sisetu), CInt(pro_srtPrmkey.time_div), CInt(pro_srtPrmkey.shokusyu_kbn), CInt(pro_srtPrmkey.eda), pro_srtPrmkey.kon_day, pro_srtPrmkey.shs_inf, pro_srtPrmkey.shs_koduke_inf, clsEnum.e_kon_kind.yotei)
                pro_clsKonEditOrg.subSetParamKey(pro_srtPrmkey)
                'データ読込
                Call subOvrReadMain(True)
            End If

        Catch ex As ThrowException
            'エラーメッセージを表示し終了
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try

    End Sub

    ''' <summary>
    ''' データ更新のための作業用テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncSetWorkTbl() As Boolean
        fncSetWorkTbl = False

        Dim intNo As Integer
        Dim strSelect As String
        Dim strSql() As String
        Dim strUpdWhere As String
        Dim strWhere As String
        Dim strWhereKoduke As String
        Dim strWhereRenban As String
        Dim strShnTbl As String
        Dim dt As DataTable
        Dim i As Integer
        Dim dt1 As DataTable
        Dim j As Integer
        Dim dr As DataRow
        Dim dr1 As DataRow

        Try
            Call subMakeWkTbl()

            strSelect = ""
            strShnTbl = pub_strWkPlace & "T_献立予定食品"
            strSql = Nothing
            intNo = -1
            strUpdWhere = ""

            '------------------------------------------------------------------
            '共通部分WHERE作成
            '------------------------------------------------------------------
            strWhere = "{0}施設番号={1} AND {0}時間区分={2} AND {0}食種区分={3} AND {0}献立枝番={4} AND {0}献立日='{5}' "
            ' Formatting "{0}" into placeholder 0 keeps a {0} slot for a table prefix, while the
            ' other placeholders are filled with the key values. Formatting with "" later gives a
            ' plain condition; strWhereKoduke then adds new {0} and {1} slots for 連番 and 個付番号.
            strWhere = String.Format(strWhere, "{0}", uscSisetuCmb.Prp_SelectedValue, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, uscEdaCmb.Prp_SelectedValue, pro_srtPrmkey.kon_day)
            strWhereKoduke = String.Format(strWhere, "") & " AND 連番={0} AND 個付番号={1} "
            strWhereRenban = String.Format(strWhere, "") & " AND 連番={0} "

            '----------------------------------------------------------------------------------------
            '発注情報をワークへ反映
            '----------------------------------------------------------------------------------------
            strSelect = "SELECT * FROM T_献立予定食品 WHERE " & String.Format(strWhere, "") & " ORDER BY 料理番号,料理内表示番号,個付番号"
            ' Each stored row is matched to its work row by 連番 and 個付番号, and its 納品日, 発注量, 備考 and
            ' the other listed columns are copied over, so a save from this form keeps them.
            ' Stored rows with no matching work row change nothing.
            dt = pro_clsDb.fncGetQueryData(strSelect, "", Nothing)
            Try
                For i = 0 To dt.Rows.Count - 1
                    intNo += 1
                    ReDim Preserve strSql(intNo)
                    dr = dt.Rows(i)
                    strUpdWhere = String.Format(strWhereKoduke, dr("連番"), dr("個付番号"))
                    strSql(intNo) = "UPDATE " & strShnTbl
                    strSql(intNo) &= " SET 納品日 ='" & pro_clsDb.fncStzSql(dr("納品日").ToString) & "' "
                    strSql(intNo) &= "  , 納品時刻 = '" & pro_clsDb.fncStzSql(dr("納品時刻").ToString) & "' "
                    strSql(intNo) &= "  , 発注量 = " & dr("発注量")
                    strSql(intNo) &= "  , 発注量単位 = " & dr("発注量単位")
                    strSql(intNo) &= "  , 発注量単価 = " & dr("発注量単価")
                    strSql(intNo) &= "  , 編集発注量 = " & dr("編集発注量")
                    strSql(intNo) &= "  , 産地コード = " & dr("産地コード")
                    strSql(intNo) &= "  , 備考 = '" & pro_clsDb.fncStzSql(CStr(dr("備考"))) & "' "
                    strSql(intNo) &= "  , 一括合算 = " & dr("一括合算")
                    strSql(intNo) &= "  , 発注グループ年 = '" & pro_clsDb.fncStzSql(dr("発注グループ年").ToString) & "' "
                    strSql(intNo) &= "  , 発注グループ番号 = " & dr("発注グループ番号")
                    strSql(intNo) &= "  , 発注登録区分 = " & dr("発注登録区分")
                    ' The boolean 購入実績フラグ is written as 1 or 0 because the SQL text needs a
                    ' number.
                    strSql(intNo) &= "  , 購入実績フラグ = " & If(dr("購入実績フラグ") = True, 1, 0)
                    strSql(intNo) &= " WHERE " & strUpdWhere
                    dr = Nothing
                Next

                'SQL実行
                If Not IsNothing(strSql) Then
                    Call pro_clsDb.fncDbExec(strSql, "", Nothing, 1, 10, Nothing)
                End If
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            End Try

            '----------------------------------------------------------------------------------------
            '個付のステータスをワークへ反映
            '----------------------------------------------------------------------------------------
            strSelect = "SELECT 連番, ステータス FROM " & strShnTbl & " WHERE " & String.Format(strWhere, "") & " AND 個付番号=0 AND 個付フラグ=1  ORDER BY 料理番号, 料理内表示番号, 個付番号 "
            dt1 = pro_clsDb.fncGetQueryData(strSelect, "", Nothing)
            Try
                intNo = -1
                strSql = Nothing
                For j = 0 To dt1.Rows.Count - 1
                    intNo += 1
                    ReDim Preserve strSql(intNo)
                    dr1 = dt1.Rows(j)
                    strUpdWhere = String.Format(strWhereRenban, dr1("連番"))
                    strSql(intNo) = "UPDATE " & strShnTbl
                    strSql(intNo) &= " SET ステータス ='" & pro_clsDb.fncStzSql(dr1("ステータス").ToString) & "' "
                    strSql(intNo) &= " WHERE " & strUpdWhere & " AND 個付番号>0 "
                    dr1 = Nothing
                Next

                'SQL実行
                If Not IsNothing(strSql) Then
                    Call pro_clsDb.fncDbExec(strSql, "", Nothing, 1, 10, Nothing)
                End If
            Finally
                If dt1 IsNot Nothing Then
                    dt1.Dispose()
                End If
            End Try

            fncSetWorkTbl = True

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Function

#End Region

    ''' <summary>
    ''' レベル毎の共通項目読込
    ''' </summary>
    ''' <param name="dt">読込データ</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrKonRead(ByVal dt As DataTable, ByVal prm_read_mode As clsEnum.e_konmei_read_mode)
        Dim intMeiCnt As Integer
        Dim intColNext As Integer
        Dim drs() As DataRow
        Dim sno As Integer

        Dim i As Integer
        Dim intRow As Integer
        Dim tblRyo As DataTable
        Dim intSaveRyoNo As Integer
        Dim blnReset As Boolean
        Dim dr As DataRow
        Dim drx As DataRow
        Try
            i = 0

            intSaveRyoNo = 0

            ' Counts the rows needed: each change of 料理番号 adds 明細数 + 1. Example: dishes with 明細数 2
            ' and 3 give i = 3 + 4 = 7.
            For j As Integer = 0 To dt.Rows.Count - 1
                If intSaveRyoNo <> dt.Rows(j)("料理番号") Then
                    i = i + (dt.Rows(j)("明細数") + 1)
                    intSaveRyoNo = dt.Rows(j)("料理番号")
                End If
            Next

            pro_max_mei_no = pro_clsCom.fncGetMaxMeiNo(CInt(pro_srtPrmkey.sisetu), CInt(pro_srtPrmkey.time_div), CInt(pro_srtPrmkey.shokusyu_kbn), CInt(pro_srtPrmkey.eda), pro_srtPrmkey.kon_day, "T_献立予定食品")

            ' The grid gets at least pro_DefRowCnt rows plus one. Example: with pro_DefRowCnt 20,
            ' i = 7 gives 21 rows and i = 25 gives 27.
            pro_clsKonEditOrg.subListInit(If(i < pro_DefRowCnt, pro_DefRowCnt, i + 1) + 1)

            intRow = 0
            blnReset = True
            intColNext = 1
            sno = 0
            Do Until sno >= dt.Rows.Count
                ' The loop also stops when the last dish read had exactly pro_DefRowCnt detail
                ' rows.
                If intMeiCnt = pro_DefRowCnt Then
                    Exit Do
                End If
                dr = dt.Rows(sno)
                Call subSetRyoriList(intColNext, CStr(dr("調理形態大分類")), CStr(dr("調理形態小分類")), CStr(dr("料理名")), CStr(dr("料理名かな")), CStr(dr("調理指示")))

                If prm_read_mode = clsEnum.e_konmei_read_mode.read_kon Then
                    spdList.subSetText(intColNext, e_col_no.key, dr("料理番号"))
                End If
                spdList.subSetText(intColNext, e_col_no.ryo_no, dr("料理番号"))
                intMeiCnt = dr("明細数")

                tblRyo = dt.Clone
                ' Collects this dish's detail rows in 連番 order into a clone of the table, for
                ' subSetRyoriMei to write below the dish row.
                drs = dt.Select("料理番号 = " & dr("料理番号") & " AND 連番 > 0 ", "連番")
                Dim j As Integer = 0
                Do While j < drs.Length
                    drx = drs(j)
                    tblRyo.ImportRow(drx)
                    j = j + 1
                Loop

                dr = Nothing
                intColNext += 1

                Call pro_clsKonEditOrg.subSetRyoriMei(tblRyo, prm_read_mode, intColNext)

                ' The next dish starts after this dish's 明細数 rows. Example: a dish at row 1 with
                ' 明細数 2 fills rows 2 and 3, and the next dish goes on row 4.
                intColNext = intColNext + intMeiCnt
                ' Skips the dish rows just handled by the number of collected detail rows. If a
                ' dish's own first row has 連番 0, it is also the next row read.
                sno = sno + tblRyo.Rows.Count
            Loop

            ' The visible row count is set to the same size the list was initialised with.
            spdList.subSetRowCnt(If(i < pro_DefRowCnt, pro_DefRowCnt, i + 1) + 1)
            spdList.subSetTopRow(1)

            Call subSetThoSijiAll()
            spdList.subSetAutoNo(e_col_no.no, 1)

            subOvrSetIconCol(clsEnum.e_spd_inf_act.column_set)
            spdList.subSetActiveCell(0, 0, clsEnum.e_focus_set.fcs_none)

            Call subOvrTtlSet(False)
            Call subOvrTglClickMain(tabMain.SelectedIndex, False, False)

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        Finally
            ' The Finally clears the exec flags and the cursor even after an error, so the grids
            ' accept input again.
            spdList.subSetExecFlg(False)
            spdListTotal.subSetExecFlg(False)
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the tab changes. On the shokusu tab it turns off the add, delete, insert and clear
    ''' actions and hides spdList; the one-person conversion is on only for the kondate tab. Each
    ''' tab gets its own spdList width, position and first editable column.
    ''' </summary>
    Protected Overrides Sub subOvrTglClickSub(ByVal prm_Index As Integer)
        Dim blnTyouriAdd As Boolean
        Dim blnHitoriCnv As Boolean

        Dim intIdx As Integer
        Dim dt As DataTable
        Try

            With Me
                Select Case prm_Index
                    Case e_btn_no.shokusu
                        blnTyouriAdd = False
                    Case Else
                        blnTyouriAdd = True
                End Select

                .subMenuEnableSet(pro_menu_id.f_new, blnTyouriAdd)
                .subMenuEnableSet(pro_menu_id.e_ryo_del, blnTyouriAdd)
                .subMenuEnableSet(pro_menu_id.e_line_clr, blnTyouriAdd)
                .subMenuEnableSet(pro_menu_id.e_line_ins, blnTyouriAdd)
                .subMenuEnableSet(pro_menu_id.e_line_del, blnTyouriAdd)

                .subToolMenuEnableSet(pro_menu_id.f_new, blnTyouriAdd)
                .subToolMenuEnableSet(pro_menu_id.e_ryo_del, blnTyouriAdd)
                .subToolMenuEnableSet(pro_menu_id.e_line_clr, blnTyouriAdd)
                .subToolMenuEnableSet(pro_menu_id.e_line_ins, blnTyouriAdd)
                .subToolMenuEnableSet(pro_menu_id.e_line_del, blnTyouriAdd)

                If Not prm_Index = e_btn_no.kondate Then
                    blnHitoriCnv = False
                Else
                    blnHitoriCnv = True
                End If
                .subMenuEnableSet(pro_menu_id.t_hitori_cnv, blnHitoriCnv)
                .subToolMenuEnableSet(pro_menu_id.t_hitori_cnv, blnHitoriCnv)
                btnHitoriConv.Enabled = blnHitoriCnv

                Dim x As Integer = .tabMain.Location.X
                Dim y As Integer = .tabMain.Location.Y

                .spdList.Visible = prm_Index < 3
                .lblLine.Visible = prm_Index = e_btn_no.eiyoka

                Select Case prm_Index
                    Case e_btn_no.kondate
                        ' Width is 920 with sys_inf.netu and 895 without, 25 pixels apart, the
                        ' same gap as the totals panel positions in subOvrInitBefore.
                        .spdList.Width = If(pro_srtPrmkey.sys_inf.netu = True, 920, 895)
                        .spdList.Location = New Point(x + 40, y + 32)
                        .spdList.subSetEditStartColNo(e_col_no.ryo_ico)
                    Case e_btn_no.eiyoka
                        .spdList.Width = 996
                        .spdList.Location = New Point(x + 4, y + 32)
                        ' lblLine is placed 3 pixels above the bottom edge of spdList on the
                        ' eiyoka tab, the only tab where it is visible.
                        .lblLine.Location = New Point(spdList.Location.X, spdList.Location.Y + spdList.Height - 3)
                        .spdList.subSetEditStartColNo(e_col_no.ryo_no)
                    Case e_btn_no.tyouri_siji
                        .spdList.Width = 851
                        .spdList.Location = New Point(x + 80, y + 45)
                        .spdList.subSetEditStartColNo(e_col_no.ryo_no)

                    Case e_btn_no.shokusu
                        ' spdKonRyo is rebuilt from the current spdList each time the shokusu tab
                        ' opens, so it reflects unsaved dish edits.
                        Call spdKonRyo.subSetListDataInit(12, -1, 0, 0, 0)
                        Call spdKonRyo.subSetAutoNo(0, 0)

                        Dim Cnt As Integer = 0
                        Dim strWhere As String = "調理形態大分類={0} and 調理形態小分類 ={1}"
                        dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chouri, "", "", "", "", "", Nothing)
                        Try
                            Dim daibunrui As String = ""
                            Dim shoubunrui As String = ""
                            Dim sstr As String = ""
                            For intIdx = 1 To spdList.Prp_RowCnt - 1
                                If Me.fncOvrGetRowKind(intIdx) = clsEnum.e_kon_row_kind.ryo Then

                                    spdKonRyo.subSetText(Cnt, 1, spdList.fncGetText(intIdx, e_col_no.name, True))
                                    ' The key column's tag is tab-separated text; element 0 is
                                    ' taken as 調理形態大分類 and element 1 as 調理形態小分類.
                                    daibunrui = spdList.fncGetTag(intIdx, e_col_no.key).Split(vbTab)(0)

                                    Dim i As Integer

                                    For i = 0 To dt.Rows.Count - 1
                                        ' Column 2 gets the display name of the master row with
                                        ' this 大分類 and 小分類 0, and column 3 gets the row matching
                                        ' both parts. If there is no match, the cell stays empty.
                                        If dt.Rows(i)("調理形態大分類") = daibunrui _
                                          AndAlso dt.Rows(i)("調理形態小分類") = 0 Then

                                            spdKonRyo.subSetText(Cnt, 2, dt.Rows(i)("調理形態表示名"))
                                            Exit For
                                        End If
                                    Next

                                    shoubunrui = spdList.fncGetTag(intIdx, e_col_no.key).Split(vbTab)(1)
                                    For i = 0 To dt.Rows.Count - 1
                                        If dt.Rows(i)("調理形態大分類") = daibunrui _
                                          AndAlso dt.Rows(i)("調理形態小分類") = shoubunrui Then

                                            spdKonRyo.subSetText(Cnt, 3, dt.Rows(i)("調理形態表示名"))
                                            Exit For
                                        End If
                                    Next

                                    Cnt += 1
                                End If
                            Next
                        Finally
                            If dt IsNot Nothing Then
                                dt.Dispose()
                            End If
                        End Try

                        Call spdKonRyo.subSetExecFlg(False)

                End Select
            End With

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub


    ''' <summary>
    ''' 再利用読込
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subRcycel()
        Dim strWhere As String
        Dim dt As DataTable

        Try
            pro_srtPrmkey.subSetPrmKey(True)
            pro_clsCom.subShowNextForm(Me, "frmListSelKon", pro_srtPrmkey, False, True, True, True)
            If pro_srtPrmkey.selected = True Then

                ' Repaints the form after the list dialog closes and before the possibly long read
                ' under the wait cursor.
                Me.Invalidate()
                Me.Refresh()

                Me.Cursor = Cursors.WaitCursor

                strWhere = ""

                strWhere += "{0}.施設番号 = {1} "
                strWhere += "AND {0}.時間区分 = {2} "
                strWhere += "AND {0}.食種区分 = {3} "
                strWhere += "AND {0}.献立枝番 = {4} "
                strWhere += "AND {0}.献立日   ='{5}' "

                strWhere = String.Format(strWhere, If(pro_srtPrmkey.kon_kind = clsEnum.e_kon_kind.yotei, "T_献立予定料理", "T_献立実績料理"), pro_srtPrmkey.select_inf(0), pro_srtPrmkey.select_inf(1), pro_srtPrmkey.select_inf(2), pro_srtPrmkey.select_inf(3), pro_srtPrmkey.select_inf(4))

                'SQL文取得
                Dim strSelect As String
                ' pro_EiyoSelectSql is the template stored by subOvrRead, so at least one normal
                ' read must have run first.
                strSelect = String.Format(pro_EiyoSelectSql, "一人分量g1", "熱損耗フラグ")
                dt = pro_clsDb.fncGetTblData(If(pro_srtPrmkey.kon_kind = clsEnum.e_kon_kind.yotei, clsEnum.e_data_kind.k_kon3, clsEnum.e_data_kind.j_kon3), strSelect, strWhere, "", "", "", Nothing)
                Try
                    Call subOvrKonRead(dt, If(pro_srtPrmkey.kon_kind = clsEnum.e_kon_kind.yotei, clsEnum.e_konmei_read_mode.read_kon, clsEnum.e_konmei_read_mode.read_jis))
                    Call subOvrSetEditFlg(True)

                Finally
                    If dt IsNot Nothing Then
                        dt.Dispose()
                    End If
                End Try

            End If

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

    ''' <summary>
    ''' データ保存前の作業用テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subMakeWkTbl()
        Dim strTxt As New StringBuilder
        Dim intNo As Integer
        Dim strData As String
        Dim strSql() As String
        Dim j As Integer
        Dim k As Integer
        Dim r As Integer
        Dim ryo_no As Integer

        Try
            strSql = Nothing
            intNo = -1

            ' Indexes 0 to 2 are the header, dish and food work tables. The INSERTs below refer to
            ' them by these positions.
            Dim strTbls As String() = {pub_strWkPlace & "T_献立予定", pub_strWkPlace & "T_献立予定料理", pub_strWkPlace & "T_献立予定食品"}
            Dim intIdx As Integer

            'ワーク用に一人分量・使用量を格納
            Dim strData1 As String() = New String(4) {}

            strData = ""
            ryo_no = 0
            Dim strNewTime As String = pro_clsDb.fncGetUpdTime()

            '------------------------------------------------------------------
            '作業用テーブルを全て削除
            '------------------------------------------------------------------
            For intIdx = 0 To strTbls.Length - 1
                intNo += 1
                ReDim Preserve strSql(intNo)
                strSql(intNo) = String.Format("DELETE FROM {0}", strTbls(intIdx))
            Next

            '------------------------------------------------------------------
            '共通部分WHERE作成
            '------------------------------------------------------------------
            Dim Where As String = ""

            '=================================================================
            '[T_予定献立]登録
            '-----------------------------------------------------------------
            Where = " {0}  [施設番号] "
            Where += ", {1}  [時間区分] "
            Where += ", {2}  [食種区分] "
            Where += ", {3}  [献立枝番] "
            Where += ",'{4}' [献立日] "
            ' The key combines facility and branch from pro_srtPrmkey with the date from uscDate,
            ' formatted yyyyMMdd.
            Where = String.Format(Where, pro_srtPrmkey.sisetu, pro_srtPrmkey.time_div, pro_srtPrmkey.shokusyu_kbn, pro_srtPrmkey.eda, uscDate.Prp_FromDate.ToString("yyyyMMdd"))

            intNo += 1
            ReDim Preserve strSql(intNo)
            strSql(intNo) = String.Format("INSERT INTO {0} ", strTbls(0))
            strSql(intNo) += "SELECT {0} "
            strSql(intNo) += ", {1} [料理数] "
            strSql(intNo) += ",'' [イメージファイル] "
            strSql(intNo) += ",1 [実施フラグ] "
            strSql(intNo) += ",'{2}','{3}' "
            ' 料理数 is the number of entries in kon, so an empty dish list stores 0 and the loop
            ' below adds no rows.
            strSql(intNo) = String.Format(strSql(intNo), Where, pro_srtPrmkey.kon.Length, pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strNewTime)

            For j = 0 To pro_srtPrmkey.kon.Length - 1

                With pro_srtPrmkey.kon(j)

                    '=================================================================
                    '[T_予定献立料理]登録
                    '=================================================================

                    intNo += 1
                    ReDim Preserve strSql(intNo)

                    ' Setting Length to 0 and calling Clear both empty the builder, so nothing
                    ' from the previous statement remains.
                    strTxt.Length = 0
                    strTxt.Clear()
                    strTxt.Append(String.Format("INSERT INTO {0} ", strTbls(1)))
                    strTxt.Append("SELECT {0} ")
                    strTxt.Append(", {1} [料理番号] ")
                    strTxt.Append(", {2} [明細数] ")
                    strTxt.Append(", {3} [調理形態大分類] ")
                    strTxt.Append(", {4} [調理形態小分類] ")
                    strTxt.Append(",'{5}' [料理名] ")
                    strTxt.Append(",'{6}' [料理名かな] ")
                    strTxt.Append(",'{7}' [調理指示] ")
                    strTxt.Append(",'{8}','{9}' ")
                    strSql(intNo) = String.Format(strTxt.ToString, Where, .ryo_no, .mei_cnt, .t_dai, .t_sho _
                                                  , pro_clsDb.fncStzSql(.name), pro_clsDb.fncStzSql(.kana) _
                                                  , pro_clsDb.fncStzSql(.tyori_siji) _
                                                  , pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strNewTime _
                                                  )

                    '----------------------------------------------------------------
                    '料理単位ループ
                    '----------------------------------------------------------------
                    ryo_no = .ryo_no

                    For k = 0 To .shn.Length - 1

                        With .shn(k)

                            'ワーク用に個付の単位使用量が格納された栄養価を取り出す
                            strData = ",{0},{1},{2} "
                            ' Only hitori(0) and hitori(1) are written. Each produces
                            ' ",h_bun,h_g,u_vol ", so placeholder {11} expands to six values in
                            ' the column list.
                            For r = 0 To 1
                                strData1(r) = String.Format(strData, .hitori(r).h_bun, .hitori(r).h_g, .hitori(r).u_vol)
                            Next

                            intNo += 1
                            ReDim Preserve strSql(intNo)

                            strTxt.Length = 0
                            strTxt.Clear()
                            strTxt.Append(String.Format("INSERT INTO {0} ", strTbls(2)))
                            strTxt.Append("SELECT {0}")
                            strTxt.Append(", {1} [連番] ")
                            strTxt.Append(", {2} [個付番号] ")
                            strTxt.Append(", {3} [料理番号] ")
                            strTxt.Append(", {4} [個付フラグ], {5} [個付内容量] ")
                            strTxt.Append(", {6} [食品群],{7} [食品コード],'{8}' [食品枝番] ")
                            strTxt.Append(", {9} [一人分量単位], {10} [使用量単位] ")
                            strTxt.Append("  {11} ")
                            strTxt.Append(", {12} [使用量単価] ")
                            strTxt.Append(", {13} [熱損耗フラグ] ")
                            strTxt.Append(", {14} [切り方コード] ")
                            strTxt.Append(", '','',0,0,0,{15} [発注業者コード],0,0,'',0,'',0,0,0 ")
                            strTxt.Append(", {16} [ステータス] ")
                            strTxt.Append(", {17} [料理内表示番号] ")
                            strTxt.Append(",'{18}','{19}' ")
                            strSql(intNo) = String.Format(strTxt.ToString, Where _
                                                          , .mei_no, .koduke_no, ryo_no, .koduke_flg, .koduke_naiyo _
                                                          , .shnGun, .shnCode, pro_clsDb.fncStzSql(.shnEda) _
                                                          , .h_tani, .u_tani _
                                                          , strData1(0) + strData1(1) _
                                                          , .tanka, .netu, .cut_cd _
                                                          , .gyo_cd _
                                                          , Integer.Parse(CStr(CInt(.edit_mode))).ToString _
                                                          , .disp_no _
                                                          , pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strNewTime _
                                                          )
                        End With
                    Next
                End With
            Next

            'SQL実行
            Call pro_clsDb.fncDbExec(strSql, "", Nothing, 1, 10, Nothing)
            ' reload tells later code that the work tables were rebuilt from memory.
            pro_srtPrmkey.reload = True

        Catch ex As ThrowException
            'キーロックを解除
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim ex_th As New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw ex_th
        End Try
    End Sub

    ''' <summary>
    ''' Sums 実人数 and 換算人数 over the same shs_inf entries that subReadSsu shows. Example: 87 and 123.5
    ''' give "   87" (width 5) and "  123.50" (width 8).
    ''' </summary>
    Private Sub subSetSsuTtl()

        Dim intIdx As Integer
        Dim jitu_nin As Integer = 0
        Dim kan_nin As Decimal = 0
        For intIdx = 0 To pro_srtPrmkey.shs_inf.Length - 1
            With pro_srtPrmkey.shs_inf(intIdx)
                If .shokuin_flg = False AndAlso .gakunen_no > 0 Then
                    jitu_nin += .jitu_nin
                    kan_nin += .kan_nin
                End If
            End With
        Next

        Me.lblJituNin.Text = jitu_nin.ToString.PadLeft(5)
        Me.lblKanNin.Text = kan_nin.ToString("####0.00").PadLeft(8)
    End Sub

End Class
