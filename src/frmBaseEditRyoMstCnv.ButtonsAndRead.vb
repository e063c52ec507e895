' Drives one grid-based editing screen: it builds the main list grid and the small unit grid,
' switches which controls are usable per screen pattern, and runs the read step and its follow-up.
' The search, edit, edit_end and end_exec patterns are all applied through subOvrSetGmnPtn, which
' the init, cancel and read-after paths all end in. pro_srtPrmkey is shared: it carries the result
' of the item selection form and also the key handed to the category combos. A rename step walks
' pri_srtRyoRename by advancing pri_ryo_now_cnt and handing the next position to
' subRyoriRenameShowNext. Errors below the button handlers are wrapped in clsShard.ThrowException
' and rethrown, and the handlers display them.
Partial Public Class frmBaseEditRyoMstCnv
    Inherits frmBaseEditOrgTl

    '表示

    Private Sub btnItiran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnItiran.Click
        ' Opens the frmListSelShn form through pro_clsCom.subShowNextForm with pro_srtPrmkey, then
        ' reads the selection back from pro_srtPrmkey right after the call returns.
        Try
            Dim strFormNm As String

            ' The unit grid is hidden first so it is not left open over the list while the other
            ' form is in use.
            If spdTani.Visible = True Then
                spdTani.Visible = False
            End If

            'フォーム名称を設定
            strFormNm = ""
            ' The empty string on the previous line is overwritten here, so only this form name is
            ' passed on.
            strFormNm = "frmListSelShn"

            'フォームを表示する
            pro_clsCom.subShowNextForm(Me, strFormNm, pro_srtPrmkey, False, True, True, True)

            ' Nothing changes on cancel. On a selection, element 3 of select_inf becomes the shown
            ' condition and the selector is set back to index 0.
            If pro_srtPrmkey.selected = True Then
                lblSerch.Text = pro_srtPrmkey.select_inf(3).ToString
                uscSelectSitei.Prp_BtnSelectedIdx = 0
            End If

        Catch ExThrow As clsShard.ThrowException
            ' A ThrowException keeps its own class, method and strBiko text. Any other exception
            ' is wrapped first, and "なし" is shown as its note.
            ExThrow.subErrMsgDisp(ExThrow.strClassName, ExThrow.strMethodName, pro_strGmnNm, ExThrow.Message, MessageBoxIcon.Error, ExThrow.strBiko)
        Catch ex As Exception
            Dim tExThrow As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
            tExThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Runs on success and on error, so the cursor never stays in a busy state after the
            ' form closes.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Only the shown text is cleared. The selector index set by btnItiran_Click is left as it is.
    ''' </summary>
    Private Sub btnSiteiClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSiteiClear.Click
        lblSerch.Text = ""
    End Sub

    Private Sub btnReadRyoShn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadRyoShn.Click
        ' All the work is in subReadRyoShn. This handler only turns its failures into a message,
        ' so nothing reaches the caller.
        Try

            ' Errors are shown here as an error message.
            subReadRyoShn()

        Catch ExThrow As clsShard.ThrowException
            ExThrow.subErrMsgDisp(ExThrow.strClassName, ExThrow.strMethodName, pro_strGmnNm, ExThrow.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim tExThrow As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
            tExThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally

        End Try
    End Sub

    Private Sub btnSubExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubExec.Click
        Try
            ' RTrim makes a name made only of spaces count as empty. For example, "   " becomes
            ' "", its length is 0, and the warning is shown with focus put back on the name box.
            If RTrim(uscRyoName.Prp_Text).Length = 0 Then
                Call clsShard.fncShowMessage( _
                                clsEnum.e_msg_no.any, _
                                pro_strGmnNm, _
                                "料理名を設定してください。", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning, _
                                MessageBoxDefaultButton.Button1, _
                                "", False _
                                )
                uscRyoName.Focus()
            Else
                ' The counter is advanced before the write, so the entry lands in the new slot.
                ' For example, with pri_ryo_now_cnt at 0, the name and kana go to index 1 and
                ' subRyoriRenameShowNext receives 2.
                pri_ryo_now_cnt = pri_ryo_now_cnt + 1
                ' Name and kana are stored trimmed on both sides, while the check above only trims
                ' the right side.
                pri_srtRyoRename(pri_ryo_now_cnt).strRyoNm = uscRyoName.Prp_Text.Trim
                pri_srtRyoRename(pri_ryo_now_cnt).strRyoKana = uscRyoKana.Prp_Text.Trim

                subRyoriRenameShowNext(pri_ryo_now_cnt + 1)
            End If

        Catch ExThrow As clsShard.ThrowException
            ExThrow.subErrMsgDisp(ExThrow.strClassName, ExThrow.strMethodName, pro_strGmnNm, ExThrow.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim tExThrow As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
            tExThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    Private Sub btnSubSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubSkip.Click
        Try
            ' A skip advances the counter exactly as btnSubExec_Click does, but it blanks the
            ' slot. Later positions therefore line up the same way whether an entry was renamed or
            ' skipped.
            pri_ryo_now_cnt = pri_ryo_now_cnt + 1
            pri_srtRyoRename(pri_ryo_now_cnt).strRyoNm = ""
            pri_srtRyoRename(pri_ryo_now_cnt).strRyoKana = ""

            subRyoriRenameShowNext(pri_ryo_now_cnt + 1)
        Catch ExThrow As clsShard.ThrowException
            ExThrow.subErrMsgDisp(ExThrow.strClassName, ExThrow.strMethodName, pro_strGmnNm, ExThrow.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim tExThrow As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
            tExThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    Private Sub btnSubCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubCancel.Click
        Try
            ' Going back to the edit pattern also hides pnlRename, because subOvrSetGmnPtn hides
            ' it for every pattern.
            subOvrSetGmnPtn(clsEnum.e_gmn_ptn.edit)
        Catch ExThrow As clsShard.ThrowException
            ExThrow.subErrMsgDisp(ExThrow.strClassName, ExThrow.strMethodName, pro_strGmnNm, ExThrow.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim tExThrow As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
            tExThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    Private Sub uscCmbChouriDai_evtSelectedIndexChanged() Handles uscCmbChouriDai.evtSelectedIndexChanged
        Try

            ' A value of 0 re-initializes the large-category combo itself with its "all" label and
            ' uses key 0 for the small-category combo.
            If uscCmbChouriDai.Prp_SelectedValue = 0 Then
                uscCmbChouriDai.subSetInit( _
                    pro_srtPrmkey, _
                    "", _
                    "全ての大分類", _
                    "", _
                    "")
                ' The key must be set before uscCmbChouriSho.subSetInit, because that call
                ' receives pro_srtPrmkey as it stands at that moment.
                pro_srtPrmkey.subSetPrmKey(0)
                uscCmbChouriSho.subSetInit( _
                    pro_srtPrmkey, _
                    "", _
                    "全ての小分類", _
                    "", _
                    "")
            Else
                ' Any other value is parsed to an Int32 and becomes the key for the small-category
                ' combo. A value that does not parse lands in the general catch and is shown as a
                ' message.
                pro_srtPrmkey.subSetPrmKey(Int32.Parse(uscCmbChouriDai.Prp_SelectedValue))
                uscCmbChouriSho.subSetInit( _
                    pro_srtPrmkey, _
                    "", _
                    "全ての小分類", _
                    "", _
                    "")
            End If

        Catch ExThrow As clsShard.ThrowException
            ExThrow.subErrMsgDisp(ExThrow.strClassName, ExThrow.strMethodName, pro_strGmnNm, ExThrow.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim tExThrow As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
            tExThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")

        End Try
    End Sub

    Protected Overrides Sub subOvrInitBefore()
        Try
            ' The change handler is called directly so both category combos are filled once before
            ' the user touches them.
            uscCmbChouriDai_evtSelectedIndexChanged()

            'ｂｔｎ
            pro_clsCom.subSetIconBtn(btnUpdate, My.Resources.shnconv, 0)

            ' Brought to the front so that, when shown, the unit grid sits above the main list.
            spdTani.BringToFront()

            pro_strGmnNm = pri_strGmnNm
            ' The separator is added only when the screen name is non-empty. With an empty
            ' pri_strGmnNm the title is just clsShard.pub_SysNm. The test reads pri_strGmnNm,
            ' which equals pro_strGmnNm after the line above.
            Me.Text = clsShard.pub_SysNm & If(pri_strGmnNm.Length > 0, " - ", "") & pro_strGmnNm

            ' The count display starts at zero until a read fills the grid.
            subSetListKensu(0)

            'ﾒｲﾝspd
            spdList.subSetExecFlg(True)
            ' Columns are added in call order, so each index used below depends on this order. 0–6
            ' are the numeric key/number columns, 7–13 the text columns, 14–18 the flag and sort
            ' columns, and 19 the check column. After that come 20–21 for the category labels, 22
            ' 料理番号, 23 料理名, 24 料理名かな, 25 食品名, 26 変換名, 27 一人分量, 28 単位 and 29 一人分ｇ.
            With spdList
                .subSetInit(clsEnum.e_spd_op_mode.nomal, False, 0, True, False, -1, -1, -1.0F, 2, 18.0F, True, True, True, Nothing, True, False, -1, True, False, True, True, False, 0, True, False, False, True)
                ' The two numbers before the trailing "0" format give each column's input range.
                ' For example, 0 to 99 here and 0 to 9999 for 料理番号KEY.
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "調理形態大分類KEY", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 99, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "調理形態小分類KEY", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 99, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "食種区分", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 999, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "代替番号", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 99, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理番号KEY", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 9999, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "明細番号", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 99, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "個付番号", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 99, 0, False, 1D, "0")

                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品ｺｰﾄﾞ", 82, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品単位名", 82, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品換算", 82, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品単価", 82, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品変換 更新KEY", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "修正料理名", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "修正料理名かな", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)

                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "個付フラグ", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 99, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "ソート大分類", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 9999, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "ソート小分類", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 9999, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "ソート料理番号", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 9999, 0, False, 1D, "0")
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "ソート明細番号", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 999, 0, False, 1D, "0")

                Dim hhh = Color.White

                .subSetInfCheck(-1, -1, clsEnum.e_spd_inf_act.column_add, " ", 28, False, True, Nothing, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, False)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "調理形態" & vbTab & "大分類", 70, True, True, hhh, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "調理形態" & vbTab & "小分類", 110, True, True, hhh, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                ' Joins the header cell over columns 20 and 21, the two category columns whose
                ' titles carry a tab between 調理形態 and the sub-title.
                .subAddColumnSpanCell(0, 20, 1, 2, True, "", 0)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理番号", 40, True, True, hhh, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理名", 211, True, True, hhh, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理名かな", 150, True, False, hhh, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品名", 201, True, True, hhh, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "変換名", 201, True, True, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
                ' The upper limit of this column comes from pro_conDisp_Hb_Max rather than from a
                ' literal like the other columns.
                spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "一人分量", 40, True, True, Color.White, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 2, pro_conDisp_Hb_Max, 0, False, 1D, "")
                spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "単位", 25, True, True, Color.White, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
                spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "一人分ｇ", 56, False, True, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 2, 999999999999.99, 0, False, 1D, "")

                ' Column 26 is the 変換名 column added above. Its header text is set again here.
                .subSetColHeadInf(0, 26, "変換食品名", Nothing, Nothing, 0, 0.0F, Nothing, False)

                ' Columns 23 to 26, from 料理名 to 変換名, are the only ones made resizable.
                .subSetColResizeble(23, True)
                .subSetColResizeble(24, True)
                .subSetColResizeble(25, True)
                .subSetColResizeble(26, True)

                ' Freezing is set at index 25, the 食品名 column.
                .subSetFrozonCol(25)
            End With

            'tanispd
            spdTani.subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1.0F, 0, 20.0F, False, True, True, Nothing, False, False, -1, True, False, True, True, False, 0, True, False, False, False)

            spdTani.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdTani.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "単位", 25, True, True, clsShard.fncGetColor(clsEnum.e_color.tani_back_yti), clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdTani.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "換算", 100, True, True, clsShard.fncGetColor(clsEnum.e_color.tani_back_yti), clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdTani.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "単価", 102, True, True, clsShard.fncGetColor(clsEnum.e_color.tani_back_yti), clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            'コントロール初期化
            uscSelectSitei_evtCheckedChanged(0)
            ' Reset after the selector handler runs, before the first screen pattern is applied.
            pri_blnRyoKanaShow = False

            '画面状態遷移
            subOvrSetGmnPtn(clsEnum.e_gmn_ptn.serch)

        Catch ExThrow As clsShard.ThrowException
            ' An exception from init is passed up, not shown here. Only a non-ThrowException is
            ' wrapped with this method's class and name.
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' The exec flag set before building spdList is cleared even when init fails partway.
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    Protected Overrides Sub subOvrSetGmnPtn(ByVal prm_gmn_ptn As clsEnum.e_gmn_ptn)
        Try
            ' blnEnableE turns on undo, the edit menu and btnUpdate, and only the edit pattern
            ' sets it True. blnGridWrite is False only for end_exec, where it disables btnEnd and
            ' the exit entries.
            Dim blnEnableE As Boolean = False
            Dim blnGridWrite As Boolean = True

            Select Case prm_gmn_ptn
                Case clsEnum.e_gmn_ptn.serch
                    '条件指定可能
                    'spd
                    spdList.subSetListDataInit(0, -1, 0, 0, 0)

                    'ツールメニュー
                    subSetListKensu(0)

                    'コントロール
                    grpSerch.Enabled = True

                    'btn
                    btnRead.Enabled = True
                    pnlEdit.Enabled = False
                    btnSelect.Enabled = False
                    btnChkAllOn.Enabled = False
                    btnChkAllOff.Enabled = False
                    uscChkRyoNmEdit.Enabled = False

                    blnEnableE = False
                Case clsEnum.e_gmn_ptn.edit
                    '条件指定不可能

                    '内容編集可能	ＯＫ　ルール条件選択不可
                    'コントロール
                    grpSerch.Enabled = False

                    'btn
                    btnRead.Enabled = False
                    pnlEdit.Enabled = True
                    btnSelect.Enabled = True
                    ' btnCopy, btnPaste, btnClear and btnReadRyoShn are enabled only here and
                    ' disabled only in edit_end. The serch and end_exec patterns leave them in
                    ' whatever state they already had.
                    btnCopy.Enabled = True
                    btnPaste.Enabled = True
                    btnClear.Enabled = True
                    btnReadRyoShn.Enabled = True
                    btnChkAllOn.Enabled = True
                    btnChkAllOff.Enabled = True
                    uscChkRyoNmEdit.Enabled = True

                    blnEnableE = True
                Case clsEnum.e_gmn_ptn.edit_end
                    '条件指定不可能
                    '戻る　--⇒条件選択	ＯＫ

                    'コントロール
                    grpSerch.Enabled = False

                    'btn
                    btnRead.Enabled = False
                    pnlEdit.Enabled = True
                    btnSelect.Enabled = True
                    btnChkAllOn.Enabled = False
                    btnChkAllOff.Enabled = False
                    uscChkRyoNmEdit.Enabled = False

                    blnEnableE = False

                    btnCopy.Enabled = False
                    btnPaste.Enabled = False
                    btnClear.Enabled = False
                    btnReadRyoShn.Enabled = False

                    ' These three are already disabled a few lines above in this same case.
                    btnChkAllOn.Enabled = False
                    btnChkAllOff.Enabled = False
                    uscChkRyoNmEdit.Enabled = False

                    ' Locks the whole grid range, from row 0 and column 0 to the last row and
                    ' column, so nothing can be typed after editing ends.
                    spdList.subSetLock(0, 0, spdList.Prp_RowCnt - 1, spdList.Prp_ColCnt - 1, True, Nothing, Nothing)

                Case clsEnum.e_gmn_ptn.end_exec
                    '条件指定不可能
                    '閉じる　--⇒処理を抜けない

                    'コントロール
                    grpSerch.Enabled = False

                    'btn
                    btnRead.Enabled = False
                    pnlEdit.Enabled = False
                    btnSelect.Enabled = False
                    btnChkAllOn.Enabled = False
                    btnChkAllOff.Enabled = False
                    uscChkRyoNmEdit.Enabled = False

                    blnEnableE = False
                    blnGridWrite = False

            End Select

            ' Every pattern except edit passes the check column, index 19, to subSetLeftCol.
            If prm_gmn_ptn <> clsEnum.e_gmn_ptn.edit Then
                'ロック
                spdList.subSetLeftCol(19)
            End If

            'ツールバー
            subToolMenuEnableSet(pro_menu_id.exec_torikeshi, blnEnableE)   '元に戻す
            'ﾒﾆｭｰバー
            subMenuEnableSet(pro_menu_id.exec_torikeshi, blnEnableE)   '元に戻す
            subMenuEnableSet(pro_menu_id.ttl_edit, blnEnableE)   '編集
            '右側ボタン
            btnUpdate.Enabled = blnEnableE

            btnEnd.Enabled = blnGridWrite
            'ツールバー
            subToolMenuEnableSet(pro_menu_id.f_exit, blnGridWrite)   '終了 
            'ﾒﾆｭｰバー
            subMenuEnableSet(pro_menu_id.f_exit, blnGridWrite)   '終了 

            ' Both the unit grid and the rename panel are hidden on every pattern change,
            ' including the cancel from the rename panel.
            spdTani.Visible = False
            pnlRename.Visible = False

            'フォーカス
            Select Case prm_gmn_ptn
                ' Focus is moved only for the serch and edit patterns. In edit it goes to row 0 of
                ' the check column.
                Case clsEnum.e_gmn_ptn.serch
                    uscCmbChouriDai.Focus()

                Case clsEnum.e_gmn_ptn.edit
                    Call spdList.Focus()
                    spdList.subSetActiveCell(0, 19, clsEnum.e_focus_set.fcs_none)
            End Select

        Catch ExThrow As clsShard.ThrowException
            ' The exception gets this method's class and name added through subAddKeiro before it
            ' is rethrown unchanged, so the caller sees the path it took.
            ExThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Protected Overrides Sub subOvrRead()
        Try
            spdList.subSetExecFlg(True)

            ' Reset before each read, so a count left by an earlier read is never subtracted from
            ' the new row total.
            pri_hiden_row_count = 0

            ' Each read starts with uscChkRyoNmEdit unchecked.
            uscChkRyoNmEdit.Prp_Checked = False

            subReadRyouri()

        Catch ExThrow As clsShard.ThrowException
            ExThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' The Finally clears the exec flag and updates the count even if subReadRyouri fails.
            spdList.subSetExecFlg(False)

            ' The shown count is the grid's rows minus pri_hiden_row_count as left by
            ' subReadRyouri. For example, 120 rows with 20 counted gives 100.
            subSetListKensu(spdList.Prp_RowCnt - pri_hiden_row_count)
        End Try
    End Sub

    Protected Overrides Sub subOvrReadAfter()
        Try
            ' The default next pattern is edit. Only an empty grid changes it.
            Dim e_msg_ptn_purp As clsEnum.e_gmn_ptn = clsEnum.e_gmn_ptn.edit

            ' With no rows, the i_no_data message is shown and the screen goes back to search. The
            ' Yes/No answer is not read, so both buttons lead to the same result.
            If spdList.Prp_RowCnt = 0 Then
                Call clsShard.fncShowMessage(
                            clsEnum.e_msg_no.i_no_data,
                            pro_strGmnNm,
                            "",
                            MessageBoxButtons.YesNo,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1,
                            "",
                            False
                            )
                ' Switching to serch here also clears the grid and counts through
                ' subOvrSetGmnPtn's search case.
                e_msg_ptn_purp = clsEnum.e_gmn_ptn.serch

            Else

            End If

            '編集画面に移る
            subOvrSetGmnPtnMain(e_msg_ptn_purp)

            '実行フラグの保持を解除
            pro_blnExecFlg = False

        Catch ExThrow As clsShard.ThrowException
            ExThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Class
