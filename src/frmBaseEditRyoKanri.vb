''' <summary>
''' Manages dish records: the user picks one or more dishes in uscRyoriSel and then edits them,
''' moves them to free numbers in another 調理形態 category, deletes them, or attaches a picture. Each
''' dish travels as a tab-separated string whose fields follow e_ryori_ary. Its first five fields
''' form the key that fncGetBaseWhere turns into a WHERE clause for M_料理 and M_料理明細. Starting an
''' edit or a move copies the selection into pri_strSelRyoInf, disables the action buttons and shows
''' btnBack. btnBack, btnChange or a confirmed move puts uscRyoriSel back into kanri mode.
''' </summary>
Public Class frmBaseEditRyoKanri
    Inherits frmBaseEditOrg

    ''' <summary>
    ''' Column indexes of spdListRyoMoveA. They must match the order in which subOvrInitBefore adds
    ''' the columns (ｷｰ項目, No, 料理名), because the click handler and subSetSpdListRyoMoveA read and
    ''' write cells by these numbers.
    ''' </summary>
    Protected Enum e_col_no_movea
        key = 0
        no = 1
        ryo_nm = 2
    End Enum

    ''' <summary>
    ''' Field positions in a tab-separated dish record. dai through ryono are the five key parts
    ''' used in every WHERE clause. For example, splitting
    ''' "2&lt;tab&gt;5&lt;tab&gt;1&lt;tab&gt;0&lt;tab&gt;12&lt;tab&gt;..." gives "12" at ryono.
    ''' </summary>
    Protected Enum e_ryori_ary
        dai = 0
        sho = 1
        shokusyu = 2
        daigae = 3
        ryono = 4
        ryonm = 5
        image = 6
    End Enum

    ''' <summary>
    ''' Screen name. It is copied to pro_strGmnNm and shown as the title of every message box and
    ''' error display on this form.
    ''' </summary>
    Private pri_strGmnNm As String = "料理管理"
    ''' <summary>
    ''' Used here only for reads through fncGetTblData; all writes go through the inherited
    ''' pro_clsDb.fncDbExec.
    ''' </summary>
    Private clsDb As New clsDbMain
    ''' <summary>
    ''' 移動用の最大行数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const pri_conMoveAListMaxRow As Integer = 600

    ''' <summary>
    ''' Holds Nothing until the first name change or move starts. After that it keeps the last
    ''' selection, which btnChange_Click, the move-list click handler and subSetTrvMoveA read.
    ''' </summary>
    Private pri_strSelRyoInf As String() = Nothing
    Private pri_strImageFileNm As String = ""
    ''' <summary>
    ''' Passed unchanged to pro_srtPrmkey.subSetPrmKey when the picture form opens. No code in this
    ''' class assigns it after its initial False.
    ''' </summary>
    Private pri_blnPicSetFirst As Boolean = False       '初期画面で調理指示を読み込んでいなければTrue

    ''' <summary>
    ''' クラス新規定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.pro_strGmnNm = pri_strGmnNm
    End Sub


    ''' <summary>
    ''' Enables the four action buttons whenever the selector holds at least one row and disables
    ''' them when it is empty.
    ''' </summary>
    Private Sub uscRyoriSel_evtRowCountChanged(ByVal prm_row_count As Integer) Handles uscRyoriSel.evtRowCountChanged
        If prm_row_count > 0 Then
            subBtnEnabled(True)
        Else
            subBtnEnabled(False)
        End If
    End Sub

    ''' <summary>
    ''' Opens frmPicSet for the active dish. If the user confirms there, it stores the chosen image
    ''' through subUpdImageFile.
    ''' </summary>
    Private Sub btnPicSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPicSet.Click
        Try
            '画面設定
            Dim strNextFormNm As String = ""
            Dim strSelRyoInf As String = Nothing
            Dim imgActive As System.Drawing.Image
            Dim strPicId As String
            Dim strPicDir As String = ""
            ' The handler is bound only to btnPicSet, so this case is the one taken. Any other
            ' sender name would leave strNextFormNm empty.
            Select Case pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn)
                Case "btnPicSet"
                    strNextFormNm = "frmPicSet"
                    ' With no active dish (count 0) the method exits before opening a form. The
                    ' Finally block still resets the cursor.
                    If uscRyoriSel.fncGetActiveRyoInfo(strSelRyoInf) > 0 Then
                        imgActive = uscRyoriSel.fncGetActivePic()
                        ' strPicId takes the ryonm field (index 5) of the active record, not the
                        ' image field.
                        strPicId = strSelRyoInf.Split(vbTab)(e_ryori_ary.ryonm)
                        ' strPicDir joins the base picture directory with the image field of the
                        ' record.
                        strPicDir = pro_srtPrmkey.pic_dir & strSelRyoInf.Split(vbTab)(e_ryori_ary.image)
                        '添付ファイル連携用のパラメータ設定
                        pro_srtPrmkey.subSetPrmKey("R", strPicId, pri_blnPicSetFirst, imgActive)
                    Else
                        Exit Sub
                    End If
            End Select
            '画面遷移
            pro_clsCom.subShowNextForm(Me, strNextFormNm, pro_srtPrmkey, False, True, True, True)
            '画像ファイルの更新及び画像ファイル管理の更新
            If pro_srtPrmkey.selected = True Then
                ' The selected flag tells whether the user confirmed in the picture form. The
                ' first element of prm_ary_key is passed as the new image, and the record read
                ' before the form opened supplies the old key and old image ID.
                subUpdImageFile(strSelRyoInf, pro_srtPrmkey.prm_ary_key(0))
            End If
        Catch ex As clsShard.ThrowException
            ' Event handlers end the error chain here by showing the message. The private helpers
            ' below only add their route with subAddKeiro and rethrow.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            ' Wraps any unexpected exception so it is shown in the same way, with this class and
            ' method name and the remark "なし".
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Runs on the early Exit Sub as well, so the cursor never stays changed.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Opens the edit group for the selected dishes. It fills the "before" controls from the
    ''' database and pre-fills the "after" controls with the same values.
    ''' </summary>
    Private Sub btnRyoNmChg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRyoNmChg.Click
        Try
            Dim strSelRyoInfAry As String() = Nothing
            Dim strRyoInfAry As String() = Nothing
            Dim strWhere As String
            Dim dtRyori As DataTable

            '変更前のリセット
            uscRyoNmB.Prp_Text = ""
            uscRyoKanaB.Prp_Text = ""
            uscRyoMemoB.Prp_Text = ""
            ' Only the "before" combo is cleared here; the "after" combo is set further down in
            ' both branches.
            uscRyoKbnB.subItemClear()
            '変更後のリセット
            uscRyoNmA.Prp_Text = ""
            uscRyoKanaA.Prp_Text = ""
            uscRyoMemoA.Prp_Text = ""

            ' fncGetSelectRyoInfo fills the array with one record per selected dish and returns
            ' the count. With nothing selected the form does not change.
            If Me.uscRyoriSel.fncGetSelectRyoInfo(strSelRyoInfAry) > 0 Then
                pri_strSelRyoInf = strSelRyoInfAry      'フォーム全体で利用するため、選択中のセットをコピー
                ' Exactly one dish allows editing of the name, kana and memo. With several dishes
                ' only 料理区分 can change, because one name cannot be written to many dishes.
                If pri_strSelRyoInf.Length = 1 Then     '１件の時のみ料理名を変更可能
                    ' Re-initialises the combo's item list so that the 料理区分 value read below can
                    ' be selected.
                    uscRyoKbnB.subSetInit(pro_srtPrmkey, "", "指定なし", "", "")
                    strRyoInfAry = strSelRyoInfAry(0).Split(vbTab)
                    strWhere = fncGetBaseWhere(strRyoInfAry)
                    ' Reads the single M_料理 row that matches the five-part key. Rows(0) is read
                    ' without a count check, so the key is expected to exist.
                    dtRyori = clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryori, "", strWhere, "", "", "", clsEnum.e_db_kind.main)
                    Try
                        grpRyoNmChg.Visible = True
                        '変更前の設定
                        uscRyoNmB.Prp_Text = dtRyori.Rows(0).Item("料理名")
                        uscRyoKanaB.Prp_Text = dtRyori.Rows(0).Item("料理名かな")
                        uscRyoMemoB.Prp_Text = dtRyori.Rows(0).Item("メモ")
                        ' The "before" combo is selected by value. The "after" combo then copies
                        ' its index, so both show the same 区分.
                        uscRyoKbnB.Prp_SelectedValue = dtRyori.Rows(0).Item("料理区分")
                        '変更後の設定
                        uscRyoNmA.Prp_Text = uscRyoNmB.Prp_Text
                        uscRyoKanaA.Prp_Text = uscRyoKanaB.Prp_Text
                        uscRyoMemoA.Prp_Text = uscRyoMemoB.Prp_Text
                        uscRyoKbnA.Prp_SelectedIndex = uscRyoKbnB.Prp_SelectedIndex
                    Finally
                        ' Disposed in Finally so the table is released even if reading a column
                        ' fails.
                        If dtRyori IsNot Nothing Then dtRyori.Dispose()
                    End Try
                    uscRyoNmA.Enabled = True
                    uscRyoKanaA.Enabled = True
                    uscRyoMemoA.Enabled = True
                    uscRyoNmA.Focus()
                    lblComment2.Visible = False
                Else
                    '複数の場合は料理区分のみ
                    uscRyoNmA.Enabled = False
                    uscRyoKanaA.Enabled = False
                    uscRyoMemoA.Enabled = False
                    ' With several dishes the "after" combo starts at its first item. Whatever the
                    ' user picks there is written to every selected dish.
                    uscRyoKbnA.Prp_SelectedIndex = 0
                    lblComment2.Visible = True
                End If
                grpRyoNmChg.Visible = True
                ' The action buttons stay disabled until btnChange or btnBack closes the group.
                subBtnEnabled(False)
                ' Switches the selector to name-change mode. subSetVisible() then shows btnBack,
                ' hides lblComment1 and removes the selector from the tab order.
                Me.uscRyoriSel.Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_nmchg
                subSetVisible()
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the edit group after confirmation and returns the form to browsing mode.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Try
            ' The blank-name check applies only to a single dish. For example, with 3 dishes
            ' selected, Not (3 = 1) is True, so saving goes ahead even though the name box is
            ' disabled and empty.
            If Not pri_strSelRyoInf.Length = 1 OrElse uscRyoNmA.Prp_Text.Trim.Length > 0 Then
                '変更後の料理名が入力されていること
                If clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, "変更後の内容で更新します。よろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, "", False) = Windows.Forms.DialogResult.Yes Then
                    ' After writing, the form returns to kanri mode and reloads the selector so
                    ' the new values appear.
                    subUpdRyoriInfChg(pri_strSelRyoInf)
                    subBtnEnabled(True)
                    grpRyoNmChg.Visible = False
                    Me.uscRyoriSel.Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri
                    subSetVisible(False)
                    Me.uscRyoriSel.subRyoriReload(True)
                End If
            Else
                clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, "変更後の料理名を入力して下さい。", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' Starts a move. It opens the category tree and the 600-row number list on the category of the
    ''' first selected dish.
    ''' </summary>
    Private Sub btnRyoMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRyoMove.Click
        Dim strSelRyoInfAry As String() = Nothing
        Dim strRyoInfAry As String() = Nothing

        Try
            ' Repainting is suspended while the tree and list are built. The Finally block always
            ' turns it back on.
            pro_clsCom.subRedraw(Me, True)
            If Me.uscRyoriSel.fncGetSelectRyoInfo(strSelRyoInfAry) > 0 Then
                pri_strSelRyoInf = strSelRyoInfAry      'フォーム全体で利用するため、選択中のセットをコピー
                Me.uscRyoriSel.Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri_move
                ' Fields 0 and 1 of the first selected record (大分類 and 小分類) choose the node that
                ' subSetTrvMoveA selects first.
                strRyoInfAry = strSelRyoInfAry(0).Split(vbTab)
                subSetTrvMoveA(strRyoInfAry(0), strRyoInfAry(1))
                pnlMove.Visible = True
                subBtnEnabled(False)
                subSetVisible()

                ' Focuses the list so that clicking a row picks the destination number.
                spdListRyoMoveA.Focus()
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            pro_clsCom.subRedraw(Me, False)

        End Try
    End Sub

    ''' <summary>
    ''' Deletes every selected dish after confirmation, together with its detail rows and picture
    ''' rows.
    ''' </summary>
    Private Sub btnRyoDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRyoDel.Click
        Dim strSelRyoInfAry As String() = Nothing
        Dim strRyoInfAry As String() = Nothing
        Dim strDelMsg As String

        Try
            If Me.uscRyoriSel.fncGetSelectRyoInfo(strSelRyoInfAry) > 0 Then
                ' The buttons are disabled before the question and re-enabled here only on No.
                ' After a delete, the selector reload decides their state.
                subBtnEnabled(False)
                strDelMsg = ""
                ' The message shows the number of selected dishes, e.g. 3 gives "選択されている3料理を…".
                strDelMsg = String.Format("選択されている{0}料理を削除します。よろしいですか？", strSelRyoInfAry.Length) & vbNewLine
                If clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, strDelMsg, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, "", False) = Windows.Forms.DialogResult.Yes Then
                    ' Deletes master rows, detail rows and images first, then reloads the selector
                    ' so the removed dishes disappear.
                    subUpdRyoriDel(strSelRyoInfAry)
                    Me.uscRyoriSel.subRyoriReload(True)

                Else
                    subBtnEnabled(True)
                End If
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' Closes both the edit group and the move panel without saving. pri_strSelRyoInf keeps the
    ''' last selection.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Try
            subBtnEnabled(True)
            grpRyoNmChg.Visible = False
            pnlMove.Visible = False
            Me.uscRyoriSel.Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri
            subSetVisible(False)
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the action buttons when a dish is selected. A non-selection event changes
    ''' nothing, so buttons disabled by other handlers stay disabled.
    ''' </summary>
    Private Sub subListRyo_CellClick(ByVal prm_Key As clsShard.srtPrmKey) Handles uscRyoriSel.evtRyoriSelect
        Try
            If prm_Key.selected = True Then
                subBtnEnabled(True)
            Else
                '操作なし
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    ''' <summary>
    ''' Every selection in the move tree rebuilds the number list through subNodeSelectMoveA.
    ''' </summary>
    Private Sub trvTkt_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvTktMoveA.AfterSelect
        Try
            subNodeSelectMoveA(e.Node)
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Treats the clicked row as the first destination number. It checks that enough consecutive
    ''' rows are free, asks for confirmation, then moves all selected dishes there.
    ''' </summary>
    Private Sub spdListRyoMovea_evtCellClick(ByVal prm_row As Integer, ByVal prm_col As Integer, ByRef prm_cancel As Boolean) Handles spdListRyoMoveA.evtCellClick
        Try
            Dim strKeyAry() As String = Nothing
            Dim strKey As String
            Dim strRyoInfAry() As String = Nothing

            Dim strMsg As String
            Dim strRyoNmAry() As String
            Dim strRyoNm As String
            Dim strDai As String
            Dim strSho As String
            Dim i As Integer
            Dim intDai As Integer
            Dim intSho As Integer

            ' The key column holds dai, sho, shokusyu, "0" and the row's number, tab-separated, as
            ' written by subSetSpdListRyoMoveA.
            strKey = spdListRyoMoveA.fncGetText(prm_row, e_col_no_movea.key, True)
            strKeyAry = Split(strKey, vbTab)

            ' The selected node is expected to be a 小分類 child, so its parent's text gives the 大分類
            ' name shown in the message.
            strDai = trvTktMoveA.SelectedNode.Parent.Text
            strSho = trvTktMoveA.SelectedNode.Text
            ' Example: with 3 dishes selected and row 9 clicked, rows 9, 10 and 11 (No 10–12) are
            ' checked. A name in any of them, or a row above 599, aborts the move.
            For i = 0 To UBound(pri_strSelRyoInf)
                If Not spdListRyoMoveA.fncGetText(prm_row + i, e_col_no_movea.ryo_nm, True) = "" Then
                    '操作なし
                    clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, "移動先に既に料理が存在しています。", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
                    Exit Sub
                ElseIf prm_row + i > pri_conMoveAListMaxRow - 1 Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, "移動先の最大Noを超えています。", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
                    Exit Sub
                End If
            Next

            ' Erase resets the array to Nothing so that the loop below can grow it with ReDim
            ' Preserve starting at index 0.
            Erase strRyoNmAry
            For i = 0 To UBound(pri_strSelRyoInf)
                ' strRyoNm holds the destination row's key string, not a dish name. Entry i
                ' becomes the new key of selected dish i.
                strRyoNm = spdListRyoMoveA.fncGetText(prm_row + i, e_col_no_movea.key, True)
                ReDim Preserve strRyoNmAry(i)
                strRyoNmAry(i) = strRyoNm
            Next
            strMsg = ""
            strMsg = String.Format("選択されている{0}料理を ", pri_strSelRyoInf.Length) & vbNewLine & vbNewLine
            strMsg = strMsg & "調理形態大分類： " & strDai & vbNewLine
            strMsg = strMsg & "調理形態小分類： " & strSho & vbNewLine
            ' strKeyAry(4) is the clicked row's number, which is the first destination No.
            strMsg = strMsg & "料理Ｎｏ　： " & strKeyAry(4)
            If UBound(pri_strSelRyoInf) = 0 Then
                strMsg = strMsg & vbNewLine & vbNewLine
            Else
                ' With several dishes, the last destination No is appended as a range, e.g. "10  ～
                ' 12".
                strMsg = strMsg & "  ～  " & strRyoNmAry(UBound(pri_strSelRyoInf)).Split(vbTab)(e_ryori_ary.ryono) & vbNewLine & vbNewLine
            End If
            strMsg = strMsg & "に移動します。よろしいですか？" & vbNewLine & vbNewLine
            If clsShard.fncShowMessage(clsEnum.e_msg_no.any, Me.pro_strGmnNm, strMsg, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, "", False) = Windows.Forms.DialogResult.Yes Then
                ' Moves the dishes, then reads 大分類 and 小分類 from the first destination key so the
                ' selector reloads on the category the dishes now belong to.
                subUpdRyoriMove(pri_strSelRyoInf, strRyoNmAry)
                intDai = Integer.Parse(strRyoNmAry(0).Split(vbTab)(e_ryori_ary.dai))
                intSho = Integer.Parse(strRyoNmAry(0).Split(vbTab)(e_ryori_ary.sho))
                Me.uscRyoriSel.subRyoriReloadTkt(intDai, intSho)
                grpRyoNmChg.Visible = False
                Me.uscRyoriSel.Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.kanri
                pnlMove.Visible = False
                subSetVisible(False)
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As System.Exception
            Dim tex As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            tex.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds the form's menu, which holds only the quit item.
    ''' </summary>
    Protected Overrides Sub subOvrInitMenu()
        Try
            'メニュー作成
            ucpMenuStrip.subAddMenu(189, "終了(&Q)　Ctrl+Q", clsEnum.e_menu_kbn.file)
        Catch ex As clsShard.ThrowException
            ' Helpers do not show errors themselves. They append their class and method name to
            ' the exception's route and rethrow it to the calling event handler.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the form is shown. It resets the parameters, sets up the selector, hides both
    ''' panels and builds the move list columns and the 区分 combos.
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Try
            pro_srtPrmkey.subListPrmClr()
            ' subSetExecFlg(True) brackets the list setup, and the Finally block always sets it
            ' back to False, even when setup fails.
            spdListRyoMoveA.subSetExecFlg(True)
            '選択可能なスプレッド設定
            Me.uscRyoriSel.subSetInit(pro_srtPrmkey, 0, 0)
            grpRyoNmChg.Visible = False
            pnlMove.Visible = False
            subSetVisible(False)
            '各種スプレッドのClick位置検索用に列は追加
            spdListRyoMoveA.subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1.0F, -1, 20.0F, False, True, True, System.Drawing.Color.Empty, False, False, -1, True, False, True, True, False, 0, True, False, False, False, False)
            ' The three columns are added in e_col_no_movea order: hidden key, No, 料理名. The key
            ' column is what the click handler reads to learn the destination key.
            spdListRyoMoveA.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, System.Drawing.Color.Empty, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
            spdListRyoMoveA.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 30, True, True, System.Drawing.Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
            spdListRyoMoveA.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理名", 243, True, True, System.Drawing.Color.White, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "料理名", False, 0, False, System.Drawing.Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
            spdListRyoMoveA.subSetScrollvar(False, True)
            '調理区分のコンボボックス初期化
            uscRyoKbnB.subSetInit(pro_srtPrmkey, "", "指定なし", "", "")
            uscRyoKbnA.subSetInit(pro_srtPrmkey, "", "指定なし", "", "")
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            spdListRyoMoveA.subSetExecFlg(False)
        End Try
    End Sub


    ''' <summary>
    ''' 各種ボタンの使用可・不可設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subBtnEnabled(ByVal blnEnabled As Boolean)
        ' The four action buttons are always switched together, so no subset of them can be left
        ' enabled.
        Try
            btnRyoNmChg.Enabled = blnEnabled
            btnRyoMove.Enabled = blnEnabled
            btnRyoDel.Enabled = blnEnabled
            btnPicSet.Enabled = blnEnabled
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' Writes the edit group to M_料理, building one UPDATE per selected record and running them in a
    ''' single fncDbExec call.
    ''' </summary>
    Private Sub subUpdRyoriInfChg(ByVal prm_ryo_inf As String())
        Dim strUpdSqlAryBase() As String = Nothing
        Dim intSqlAryIdx As Integer = -1
        Dim strRyoninfAry() As String = Nothing
        Dim strOtherUpd As String
        Dim strWhere As String = ""

        Try
            ' The user name and update time are computed once, so every statement in the batch
            ' carries the same timestamp.
            strOtherUpd = String.Format(",更新ユーザー名='{0}', 更新日付='{1}' ", pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), pro_clsDb.fncGetUpdTime)
            ' Example: 2 selected dishes give 2 statements, each setting only 料理区分 plus the user
            ' and date, because the name fields are added only when one dish is selected.
            For i = 0 To prm_ryo_inf.Length - 1
                strRyoninfAry = prm_ryo_inf(i).Split(vbTab)
                intSqlAryIdx += 1
                ReDim Preserve strUpdSqlAryBase(intSqlAryIdx)
                strWhere = "WHERE " & fncGetBaseWhere(strRyoninfAry)
                ' The selected 料理区分 value is inserted without quotes.
                strUpdSqlAryBase(intSqlAryIdx) = String.Format("UPDATE M_料理 SET 料理区分={0}", uscRyoKbnA.Prp_SelectedValue)
                If prm_ryo_inf.Length = 1 Then      '料理名および関連項目（１件のみ
                    strUpdSqlAryBase(intSqlAryIdx) &= String.Format(",料理名='{0}',料理名かな='{1}',メモ='{2}'", pro_clsDb.fncStzSql(uscRyoNmA.Prp_Text), _
                                                        pro_clsDb.fncStzSql(uscRyoKanaA.Prp_Text), pro_clsDb.fncStzSql(uscRyoMemoA.Prp_Text))
                End If
                ' The shared user/date suffix comes before the WHERE clause built from the
                ' record's five-part key.
                strUpdSqlAryBase(intSqlAryIdx) &= strOtherUpd & strWhere

            Next
            pro_clsDb.fncDbExec(strUpdSqlAryBase, "", Nothing, 1, 10, clsEnum.e_db_kind.main)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves each old record to its new key by copying its detail and master rows under the new key
    ''' values and then deleting the originals, all in one fncDbExec call.
    ''' </summary>
    Private Sub subUpdRyoriMove(ByVal strOldRyoInfAry() As String, ByVal strNewRyoInfAry() As String)
        Dim intSqlAryIdx As Integer = -1
        Dim strNewRyoWhere As String = ""
        Dim strOldRyoSplAry() As String = Nothing
        Dim strNewRyoSplAry() As String = Nothing
        Dim strOldRyoWhere As String
        Dim strUpdTime As String = pro_clsDb.fncGetUpdTime
        Dim strSqlAryBase() As String = Nothing

        Try
            ' Index i pairs a selected dish with the destination key at the same index. The click
            ' handler builds both arrays with the same length.
            For i = LBound(strOldRyoInfAry) To UBound(strOldRyoInfAry)
                strOldRyoSplAry = strOldRyoInfAry(i).Split(vbTab)
                strNewRyoSplAry = strNewRyoInfAry(i).Split(vbTab)

                ' The source rows are found by the OLD key, prefixed with the RM alias. The new
                ' key values appear only in the SELECT list.
                strNewRyoWhere = fncGetBaseWhere(strOldRyoSplAry, "RM")  '同じsqlを使う構造に。
                intSqlAryIdx += 1
                ReDim Preserve strSqlAryBase(intSqlAryIdx)
                strSqlAryBase(intSqlAryIdx) = "INSERT INTO M_料理明細 "
                ' Placeholders {0}–{4} receive the destination key and {5}/{6} the user name and
                ' time. String.Format runs after the WHERE text is appended, which holds no
                ' braces.
                strSqlAryBase(intSqlAryIdx) &= "SELECT {0}"
                strSqlAryBase(intSqlAryIdx) &= "      ,{1}"
                strSqlAryBase(intSqlAryIdx) &= "      ,{2}"
                strSqlAryBase(intSqlAryIdx) &= "      ,{3}"
                strSqlAryBase(intSqlAryIdx) &= "      ,{4}"
                strSqlAryBase(intSqlAryIdx) &= "      ,明細番号"
                strSqlAryBase(intSqlAryIdx) &= "      ,個付番号"
                strSqlAryBase(intSqlAryIdx) &= "      ,個付フラグ"
                strSqlAryBase(intSqlAryIdx) &= "      ,個付内容量"
                strSqlAryBase(intSqlAryIdx) &= "      ,食品群"
                strSqlAryBase(intSqlAryIdx) &= "      ,食品コード"
                strSqlAryBase(intSqlAryIdx) &= "      ,食品枝番"
                strSqlAryBase(intSqlAryIdx) &= "      ,一人分量単位"
                strSqlAryBase(intSqlAryIdx) &= "      ,使用量単位"
                strSqlAryBase(intSqlAryIdx) &= "      ,一人分量1"
                strSqlAryBase(intSqlAryIdx) &= "      ,一人分量g1"
                strSqlAryBase(intSqlAryIdx) &= "      ,一人分量2"
                strSqlAryBase(intSqlAryIdx) &= "      ,一人分量g2"
                strSqlAryBase(intSqlAryIdx) &= "      ,単価"
                strSqlAryBase(intSqlAryIdx) &= "      ,熱損耗フラグ"
                strSqlAryBase(intSqlAryIdx) &= "      ,切り方コード"
                ' The last two columns are the update user and update time, given as literals.
                strSqlAryBase(intSqlAryIdx) &= "      ,'{5}','{6}'"
                strSqlAryBase(intSqlAryIdx) &= "FROM M_料理明細 RM "
                strSqlAryBase(intSqlAryIdx) &= "WHERE "
                strSqlAryBase(intSqlAryIdx) &= strNewRyoWhere
                strSqlAryBase(intSqlAryIdx) = String.Format(strSqlAryBase(intSqlAryIdx), _
                                                                  strNewRyoSplAry(e_ryori_ary.dai) _
                                                                , strNewRyoSplAry(e_ryori_ary.sho) _
                                                                , strNewRyoSplAry(e_ryori_ary.shokusyu) _
                                                                , strNewRyoSplAry(e_ryori_ary.daigae) _
                                                                , strNewRyoSplAry(e_ryori_ary.ryono) _
                                                                , pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm) _
                                                                , strUpdTime)
                ' The master row is copied with the same alias, WHERE clause and format arguments
                ' as the detail rows.
                intSqlAryIdx += 1
                ReDim Preserve strSqlAryBase(intSqlAryIdx)
                strSqlAryBase(intSqlAryIdx) = "INSERT INTO M_料理 "
                strSqlAryBase(intSqlAryIdx) &= "SELECT {0}"
                strSqlAryBase(intSqlAryIdx) &= "      ,{1}"
                strSqlAryBase(intSqlAryIdx) &= "      ,{2}"
                strSqlAryBase(intSqlAryIdx) &= "      ,{3}"
                strSqlAryBase(intSqlAryIdx) &= "      ,{4}"
                strSqlAryBase(intSqlAryIdx) &= "      ,材料区分"
                strSqlAryBase(intSqlAryIdx) &= "      ,料理区分"
                strSqlAryBase(intSqlAryIdx) &= "      ,料理名"
                strSqlAryBase(intSqlAryIdx) &= "      ,明細数"
                strSqlAryBase(intSqlAryIdx) &= "      ,料理名かな"
                strSqlAryBase(intSqlAryIdx) &= "      ,調理指示"
                strSqlAryBase(intSqlAryIdx) &= "      ,イメージファイル名"
                strSqlAryBase(intSqlAryIdx) &= "      ,メモ"
                strSqlAryBase(intSqlAryIdx) &= "      ,'{5}','{6}'"
                strSqlAryBase(intSqlAryIdx) &= "FROM M_料理 RM "
                strSqlAryBase(intSqlAryIdx) &= "WHERE "
                strSqlAryBase(intSqlAryIdx) &= strNewRyoWhere
                strSqlAryBase(intSqlAryIdx) = String.Format(strSqlAryBase(intSqlAryIdx), _
                                                                  strNewRyoSplAry(e_ryori_ary.dai) _
                                                                , strNewRyoSplAry(e_ryori_ary.sho) _
                                                                , strNewRyoSplAry(e_ryori_ary.shokusyu) _
                                                                , strNewRyoSplAry(e_ryori_ary.daigae) _
                                                                , strNewRyoSplAry(e_ryori_ary.ryono) _
                                                                , pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm) _
                                                                , strUpdTime)

                ' The deletes use the unprefixed old key because they have no table alias.
                strOldRyoWhere = fncGetBaseWhere(strOldRyoSplAry)  '同じsqlを使う構造に。
                intSqlAryIdx += 1
                ReDim Preserve strSqlAryBase(intSqlAryIdx)
                ' Inserts come before deletes for each dish. Example: 2 dishes give 8 statements:
                ' copy detail, copy master, delete detail, delete master, twice.
                strSqlAryBase(intSqlAryIdx) = "DELETE FROM M_料理明細 WHERE " & strOldRyoWhere
                intSqlAryIdx += 1
                ReDim Preserve strSqlAryBase(intSqlAryIdx)
                strSqlAryBase(intSqlAryIdx) = "DELETE FROM M_料理 WHERE " & strOldRyoWhere
            Next
            ' The whole move batch, inserts and deletes, goes to the main connection in one call.
            pro_clsDb.fncDbExec(strSqlAryBase, "", Nothing, 1, 10, clsEnum.e_db_kind.main)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes detail and master rows for each record, then deletes the image rows of those records
    ''' on the picture connection.
    ''' </summary>
    Private Sub subUpdRyoriDel(ByVal strRyoInfAry() As String)
        Dim intSqlAryIdx As Integer = -1
        Dim strRyoInfo As String
        Dim strSplRyoinfAry() As String
        Dim strWhere As String
        Dim strRyo As String()
        Dim strSqlAryBase() As String = Nothing
        Dim i As Integer
        Try
            strRyoInfo = ""
            For i = LBound(strRyoInfAry) To UBound(strRyoInfAry)
                '明細・料理マスタ情報
                strSplRyoinfAry = strRyoInfAry(i).Split(vbTab)
                strWhere = fncGetBaseWhere(strSplRyoinfAry)  '同じsqlを使う構造に。
                intSqlAryIdx += 1
                ReDim Preserve strSqlAryBase(intSqlAryIdx)
                ' Detail rows are deleted before the master row of the same key.
                strSqlAryBase(intSqlAryIdx) = "DELETE FROM M_料理明細 WHERE " & strWhere
                intSqlAryIdx += 1
                ReDim Preserve strSqlAryBase(intSqlAryIdx)
                strSqlAryBase(intSqlAryIdx) = "DELETE FROM M_料理 WHERE " & strWhere

                '画像ファイル管理
                '   画像ファイル一覧　作成
                If strSplRyoinfAry(e_ryori_ary.image).Length > 0 Then
                    ' Collects non-empty image IDs joined by tabs. For example, if only the first
                    ' and third of three dishes have IDs A and C, the result is "A<tab>C".
                    strRyoInfo &= If(strRyoInfo.Length = 0, "", vbTab) & strSplRyoinfAry(e_ryori_ary.image)
                End If

            Next
            ' The master deletes run first on the main connection. The image rows are removed
            ' afterwards in a second batch on clsShard.pub_CnStrPic.
            pro_clsDb.fncDbExec(strSqlAryBase, "", Nothing, 1, 10, clsEnum.e_db_kind.main)

            '   画像ファイル一括削除
            If strRyoInfo.Length > 0 Then
                strRyo = strRyoInfo.Split(vbTab)
                strSqlAryBase = Nothing
                intSqlAryIdx = -1
                For i = 0 To strRyo.Length - 1
                    intSqlAryIdx += 1
                    ReDim Preserve strSqlAryBase(intSqlAryIdx)
                    strSqlAryBase(intSqlAryIdx) = String.Format("DELETE FROM M_画像管理 WHERE ID = '{0}'", strRyo(i))
                Next
                pro_clsDb.fncDbExec(strSqlAryBase, clsShard.pub_CnStrPic, Nothing, 1, 10, clsEnum.e_db_kind.main)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' Builds the five-part key condition from a split record. An optional table alias prefixes
    ''' every column.
    ''' </summary>
    Private Function fncGetBaseWhere(ByVal prm_strRyoinf As String(), Optional ByVal prm_TblNm As String = "") As String
        Dim strWhere As String
        Try
            ' "RM" becomes "RM.", and an empty alias leaves the columns unprefixed.
            If prm_TblNm.Length > 0 Then prm_TblNm &= "."
            ' Example: record 2,5,1,0,12 with alias "RM" gives "RM.調理形態大分類 = 2 AND RM.調理形態小分類 = 5
            ' AND RM.食種区分 = 1 AND RM.代替番号 = 0 AND RM.料理番号 = 12 ". Values are unquoted.
            strWhere = "{0}調理形態大分類 = {1} "
            strWhere &= "AND {0}調理形態小分類 = {2} "
            strWhere &= "AND {0}食種区分 = {3} "
            strWhere &= "AND {0}代替番号 = {4} "
            strWhere &= "AND {0}料理番号 = {5} "
            strWhere = String.Format(strWhere, prm_TblNm, _
                                     prm_strRyoinf(e_ryori_ary.dai), _
                                     prm_strRyoinf(e_ryori_ary.sho), _
                                     prm_strRyoinf(e_ryori_ary.shokusyu), _
                                     prm_strRyoinf(e_ryori_ary.daigae), _
                                     prm_strRyoinf(e_ryori_ary.ryono))
            fncGetBaseWhere = strWhere
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the move tree from the category table: one parent per 大分類 with its 小分類 children. It
    ''' then selects the child matching the given codes and fills the number list for it.
    ''' </summary>
    Private Sub subSetTrvMoveA(ByVal prm_strDai As String, ByVal prm_strSho As String)
        Try
            Dim dtTkt As DataTable
            Dim intStartRow As Integer
            Dim intRow As Integer
            Dim strBeforeDaiKey As String
            Dim strDaiKey As String
            Dim intDaiPageNo As Integer
            Dim intShoPageNo As Integer
            Dim intTktTableIdx As Integer
            Dim intShoTableIdx As Integer

            trvTktMoveA.Nodes.Clear()
            ' o_ryo_sel returns the category rows read in order below.
            dtTkt = clsDb.fncGetTblData(clsEnum.e_data_kind.o_ryo_sel, "", "", "", "", "", clsEnum.e_db_kind.main)
            Try
                intStartRow = -1
                intShoTableIdx = 0
                ' Starts at "0", so the first row whose 大分類 differs from it opens the first parent
                ' node.
                strBeforeDaiKey = "0"
                strDaiKey = ""
                intDaiPageNo = 0
                intShoPageNo = 0
                intTktTableIdx = 0

                For intRow = 0 To dtTkt.Rows.Count - 1
                    'ノードを探す
                    strDaiKey = dtTkt.Rows(intRow).Item("調理形態大分類")
                    ' A new parent is added whenever 大分類 changes from the previous row, so each
                    ' 大分類 must be contiguous to fall under one node. intStartRow indexes the
                    ' current parent and intShoTableIdx its next child.
                    If strBeforeDaiKey <> strDaiKey Then
                        '未作成なら作成する
                        trvTktMoveA.Nodes.Add(dtTkt.Rows(intRow).Item("大分類表示名称").ToString)
                        intStartRow += 1
                        intShoTableIdx = 0
                    End If
                    trvTktMoveA.Nodes(intStartRow).Nodes.Add(dtTkt.Rows(intRow).Item("小分類表示名称").ToString)
                    'tag(調理大分類 & vbTab & 小分類コード)を設定しておく
                    trvTktMoveA.Nodes(intStartRow).Nodes(intShoTableIdx).Tag = strDaiKey & vbTab & dtTkt.Rows(intRow).Item("調理形態小分類").ToString

                    '選択状態の取得
                    If dtTkt.Rows(intRow).Item("調理形態大分類") = prm_strDai AndAlso dtTkt.Rows(intRow).Item("調理形態小分類") = prm_strSho Then
                        intDaiPageNo = intStartRow
                        intShoPageNo = intShoTableIdx
                    End If

                    intShoTableIdx += 1
                    strBeforeDaiKey = strDaiKey
                Next
                Dim nodx As TreeNode = trvTktMoveA.Nodes(intDaiPageNo)
                Dim idx As Integer
                For idx = 0 To nodx.Nodes.Count - 1
                    ' Split() with no argument splits on whitespace, which includes the tab, so
                    ' index sho (1) holds the 小分類 code.
                    Dim strKey() As String = nodx.Nodes(idx).Tag.ToString.Split()
                    If strKey(e_ryori_ary.sho) = prm_strSho Then
                        '該当ノードを選択 "=" は選択イベント起動（イベント起動で各スプレッドの内容が作成されるので必要なはず
                        '小分類のノードを選択し，children のイベントを起動する
                        subNodeSelectMoveA(nodx.Nodes(idx))
                        trvTktMoveA.SelectedNode = nodx.Nodes(idx)
                        ' Highlights the row of the first selected dish in its current category,
                        ' e.g. dish number 12 gives row 11.
                        spdListRyoMoveA.subSetActiveRow(Integer.Parse(pri_strSelRyoInf(0).Split(vbTab)(e_ryori_ary.ryono)) - 1)
                        Exit For
                    End If
                Next
                nodx = Nothing
            Finally
                If dtTkt IsNot Nothing Then dtTkt.Dispose()

            End Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' Handles a tree node selection. A parent empties the list, and a child loads its dishes into
    ''' the list.
    ''' </summary>
    Private Sub subNodeSelectMoveA(ByVal prm_node As TreeNode)
        Try
            Dim strKeyAry() As String
            ' Parent nodes have no Tag, so selecting one hides and empties the list and expands or
            ' collapses the node.
            If IsNothing(prm_node.Tag) Then
                spdListRyoMoveA.Visible = False
                spdListRyoMoveA.subSetListDataInit(0, -1, 0, 0, 0)
                prm_node.Toggle()
            Else                                                            '選択
                ' The Tag splits into 大分類 and 小分類, which select the category shown in the list.
                strKeyAry = prm_node.Tag.ToString.Split(vbTab)
                subSetSpdListRyoMoveA(strKeyAry(0), strKeyAry(1))
                spdListRyoMoveA.Visible = True
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the move list with 600 numbered rows for one category. Each row gets a destination
    ''' key, and rows whose number is already used get the dish's number and name.
    ''' </summary>
    Private Sub subSetSpdListRyoMoveA(ByVal prm_strDai As String, ByVal prm_strSho As String)
        Try
            Dim strRyoInf As String
            Dim dtRyori As DataTable
            Dim strWhere As String
            Dim intRow As Integer
            Dim intSaveRow As Integer
            Dim intListRow As Integer
            Dim dr As DataRow

            Try
                strWhere = "RM.調理形態大分類 = {0} "
                strWhere &= "AND RM.調理形態小分類 = {1} "
                strWhere &= "AND RM.食種区分 = {2} "
                strWhere &= "AND RM.代替番号 = {3} "
                ' Only dishes of the current shokusyu_kbn in pro_srtPrmkey with 代替番号 0 are listed,
                ' and destination keys use the same two values.
                strWhere = String.Format(strWhere, prm_strDai, prm_strSho, pro_srtPrmkey.shokusyu_kbn, "0")

                'スプレッド設定準備    'ディスプレイズーム及びスプレッドの設定
                spdListRyoMoveA.subSetExecFlg(True)
                '小分類情報の作成
                strRyoInf = prm_strDai
                strRyoInf &= vbTab & prm_strSho
                strRyoInf &= vbTab & pro_srtPrmkey.shokusyu_kbn
                strRyoInf &= vbTab & "0"
                dtRyori = clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryori, "", strWhere, "", "", "", clsEnum.e_db_kind.main)
                Try
                    '件数分行の作成
                    spdListRyoMoveA.subSetListDataInit(0, -1, 0, 0, 0)
                    spdListRyoMoveA.subSetListDataInit(pri_conMoveAListMaxRow, -1, 0, 0, 0)

                    '行ナンバー書式設定
                    spdListRyoMoveA.subSetAutoNo(1, 0)

                    'スプレッドのキー項目にラベルデータを設定
                    For intListRow = 0 To spdListRyoMoveA.Prp_RowCnt - 1
                        spdListRyoMoveA.subSetValue(intListRow, e_col_no_movea.key, strRyoInf & vbTab & (intListRow + 1).ToString)
                    Next

                    intSaveRow = 0
                    For intRow = 0 To dtRyori.Rows.Count - 1
                        dr = dtRyori.Rows(intRow)
                        ' Row index = 料理番号 − 1, so dish number 7 lands in row 6 and fills its No
                        ' and 料理名 cells. Only occupied rows have a non-empty 料理名, which the click
                        ' handler checks.
                        intSaveRow = dr("料理番号") - 1
                        strRyoInf = prm_strDai
                        strRyoInf &= vbTab & prm_strSho
                        strRyoInf &= vbTab & pro_srtPrmkey.shokusyu_kbn
                        strRyoInf &= vbTab & "0"
                        strRyoInf &= vbTab & dr("料理番号").ToString

                        spdListRyoMoveA.subSetValue(intSaveRow, e_col_no_movea.key, strRyoInf)
                        spdListRyoMoveA.subSetValue(intSaveRow, e_col_no_movea.no, dr("料理番号").ToString)
                        spdListRyoMoveA.subSetValue(intSaveRow, e_col_no_movea.ryo_nm, dr("料理名").ToString)
                        dr = Nothing
                    Next
                Finally
                    If dtRyori IsNot Nothing Then dtRyori.Dispose()
                End Try
            Catch ex As clsShard.ThrowException
                ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
                Throw
            Catch ex As System.Exception
                Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            End Try
        Finally
            ' The exec flag is cleared in the outer Finally, so it is reset even when the read
            ' fails.
            spdListRyoMoveA.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' Replaces a dish's picture. It points M_料理 at a new image ID (or none), deletes the old image
    ''' row, stores the new image bytes and reloads the selector.
    ''' </summary>
    Private Sub subUpdImageFile(ByVal prm_strRyoinf As String, ByVal prm_img As System.Drawing.Image)
        Dim strRyoinfAry() As String
        Dim intUpdSqlAryIdx As Integer
        Dim strNewPicId As String
        Dim strUpdSqlAry() As String
        Dim strWhere As String
        Dim ImageBuf As Byte()
        Dim sHexString As String

        Try
            strRyoinfAry = prm_strRyoinf.Split(vbTab)
            intUpdSqlAryIdx = -1
            '料理マスタ（イメージIDの更新)
            '   新規IDの採番
            strNewPicId = If(IsNothing(prm_img), "", pro_clsCom.fncGetImageId("R"))
            strUpdSqlAry = Nothing

            strWhere = fncGetBaseWhere(strRyoinfAry)
            intUpdSqlAryIdx += 1
            ReDim Preserve strUpdSqlAry(intUpdSqlAryIdx)
            strUpdSqlAry(intUpdSqlAryIdx) = "UPDATE M_料理 "
            strUpdSqlAry(intUpdSqlAryIdx) &= "SET  イメージファイル名 = '{0}'"
            strUpdSqlAry(intUpdSqlAryIdx) &= "    ,更新ユーザー名 = '" & pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm) & "'"
            strUpdSqlAry(intUpdSqlAryIdx) &= "    ,更新日付 = '" & pro_clsDb.fncGetUpdTime & "'"
            strUpdSqlAry(intUpdSqlAryIdx) &= "WHERE "
            strUpdSqlAry(intUpdSqlAryIdx) &= strWhere
            ' Only {0} (the new ID) is filled here. The user name and time were concatenated
            ' directly into the text.
            strUpdSqlAry(intUpdSqlAryIdx) = String.Format(strUpdSqlAry(intUpdSqlAryIdx), strNewPicId)
            ' The master row is updated on the main connection first. The picture rows are changed
            ' afterwards on clsShard.pub_CnStrPic.
            pro_clsDb.fncDbExec(strUpdSqlAry, "", Nothing, 1, 10, clsEnum.e_db_kind.main)

            '画像管理（画像バイナリの更新）
            '   旧の削除
            If strRyoinfAry(e_ryori_ary.image).Length > 0 Then      '現在のイメージセット
                strUpdSqlAry = Nothing
                ReDim strUpdSqlAry(0)
                strUpdSqlAry(0) = String.Format("DELETE FROM M_画像管理 WHERE ID = '{0}'", strRyoinfAry(e_ryori_ary.image))
                pro_clsDb.fncDbExec(strUpdSqlAry, clsShard.pub_CnStrPic, Nothing, 1, 10, clsEnum.e_db_kind.main)
            End If
            If strNewPicId.Length > 0 Then
                '新画像の登録
                ImageBuf = pro_clsCom.ImageToByteArray(prm_img)
                ' BitConverter writes bytes as hyphen-separated pairs. For example, bytes 1A and
                ' 2B become "1A-2B", then "1A2B" after the hyphens are removed.
                sHexString = BitConverter.ToString(ImageBuf).Replace("-", "")
                '画像管理（画像バイナリの登録）
                strUpdSqlAry = Nothing
                ReDim strUpdSqlAry(0)
                ' The hex string is inserted as a binary literal, e.g. 0x1A2B, next to the new ID.
                strUpdSqlAry(0) = String.Format("INSERT INTO M_画像管理 SELECT '{0}', 0x{1}", strNewPicId, sHexString)
                pro_clsDb.fncDbExec(strUpdSqlAry, clsShard.pub_CnStrPic, Nothing, 1, 10, clsEnum.e_db_kind.main)
            End If
            '画像データの再書き込み
            uscRyoriSel.subRyoriReload(False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' True (the default) is the edit/move layout: btnBack shown, lblComment1 hidden, selector out
    ''' of the tab order. False restores the browsing layout.
    ''' </summary>
    Private Sub subSetVisible(Optional ByVal prm_visible As Boolean = True)
        btnBack.Visible = prm_visible
        lblComment1.Visible = Not prm_visible
        uscRyoriSel.TabStop = Not prm_visible
    End Sub

End Class
