

''' <summary>
''' Edits the user master as an 11-column grid (spdList), with a one-column popup grid (spdSel) that
''' acts as a drop-down for the facility and administrator-level columns. subOvrInitBefore builds
''' both grids and then loads the data; subOvrRead fills 99 rows with the users whose facility
''' number is above zero. In each row the visible text shows names, while the cell tags hold the
''' facility number, the level number and the password. Cell clicks, the Delete key, popup picks and
''' the password dialog change those tags and set pro_blnEditFlg. fncOvrUpdErrChk checks the grid,
''' and subOvrUpdate deletes every such user and reinserts the non-blank grid rows, finding the
''' logged-in user's row by its position. The lock state set in subChkKengenMain, and the count
''' pri_UserMstCnt set by the read, limit what may be edited or deleted.
''' </summary>
Public Class frmBaseEditUserKanri

    ''' <summary>
    ''' Each value equals a grid column index, in the same order that subOvrInitBefore appends the
    ''' columns: key is 0 and use_sts is 10. Reordering members without reordering those setup calls
    ''' would send every read and write to the wrong column, and subDeleteList relies on the literal
    ''' indexes 2 to 10 matching this order.
    ''' </summary>
    Protected Enum e_col_no
        key
        no
        user_name
        sisetu_rname
        kanri_level
        password
        kengen_shn
        kengen_ryo
        kengen_hsyu
        use_sts_Kaijo
        use_sts
    End Enum
    ''' <summary>
    ''' Menu ids passed to subAddMenu. subOvrMenuOther compares the incoming id string with
    ''' CStr(user_del), so the string "461" selects the user delete action.
    ''' </summary>
    Protected Enum pri_menu_id
        user_kaijo = 460
        user_del = 461
    End Enum

    Private Enum e_Menu_Kind
        UserDel
        SiyouchuKaijyo
    End Enum

    ''' <summary>
    ''' Screen title handed to the base as pro_strGmnNm, and used as the caption of the warning and
    ''' confirmation messages in validation and delete.
    ''' </summary>
    Private Const pri_strGmnNm As String = "ユーザー管理設定"

    ''' <summary>
    ''' The array index is the stored administrator level. subOvrRead shows
    ''' pri_kanri_level_lst(level), and subMakeSelList tags each choice with its array index, so
    ''' level 0 reads "ユーザー" and level 1 reads "システム".
    ''' </summary>
    Private pri_kanri_level_lst() As String = New String() {"ユーザー", "システム"}    '管理レベル
    ''' <summary>
    ''' Number of users loaded by the last subOvrRead. Grid rows 0 to this value minus 1 hold
    ''' database users, and subOvrDelete refuses any row past that range.
    ''' </summary>
    Private pri_UserMstCnt As Integer
    ''' <summary>
    ''' Text of the cell the cursor last moved into, captured in spdList_evtLeaveCell and emptied by
    ''' subDeleteList.
    ''' </summary>
    Private pri_ActiveCellText As String

    Public Sub New()
        InitializeComponent()
        Me.pro_strGmnNm = pri_strGmnNm
        Me.Prp_UpdReload = True
    End Sub

    '***************************************************************************
    ''' <summary>メニュー行の初期表示を行います（上書き用）</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Sub subOvrInitMenu()
        Try
            ' Save and exit are the standard entries. The tool entry for user deletion comes back
            ' through subOvrMenuOther under id 461.
            subAddMenu(pro_menu_id.f_save, "", e_menu_kbn.par, e_tool_menu_kind.tool_any)
            subAddMenu(pro_menu_id.f_exit, "", e_menu_kbn.par, e_tool_menu_kind.tool_any)
            subAddMenu(pri_menu_id.user_del, "ユーザー削除", e_menu_kbn.tool, e_tool_menu_kind.tool_any)

        Catch ex As ThrowException
            ' A ThrowException already carries its details, so only this class and method are
            ' added to its route before it is rethrown. Any other exception is wrapped once into a
            ' ThrowException that names this method. The same pattern repeats in every overridden
            ' method below.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>イベント設定を追加します（上書き用）</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Sub subOvrAddHandler()
        Try

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>            
    ''' [設定]ボタン押下時の処理を行います
    ''' </summary>
    ''' <param name="prm_intRow">y(row)座標</param>
    ''' <param name="prm_intCol">x(col)座標</param>
    ''' <param name="prm_btn_kind">ボタン種別(デザイナーで設定した値)</param>
    ''' <param name="prm_on">true=ON , false=OFF</param>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub spdList_evtButtonClicked(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_btn_kind As e_spd_cell_type, ByVal prm_on As Boolean) Handles spdList.evtButtonClicked
        Dim strpassWord As String

        Try
            ' Column 5 is e_col_no.password. Its cell text is only the button caption "設定"; the
            ' password itself lives in the cell tag.
            Select Case prm_intCol
                Case 5
                    '"ﾊﾟｽﾜｰﾄﾞ"の設定ボタンがクリックされたとき
                    strpassWord = spdList.fncGetTag(prm_intRow, prm_intCol)

                    ' The first call empties every key slot, so no value left from an earlier use
                    ' of pro_srtPrmkey reaches the dialog. The second call puts the current
                    ' password into slot 0 for frmPassChange.
                    pro_srtPrmkey.subSetKey(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False, Nothing, Nothing) 'キー情報クリア
                    pro_srtPrmkey.subSetKey(strpassWord, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False, Nothing, Nothing) '旧パスワード設定

                    ' Reset before the dialog opens, so a True value afterwards can only come from
                    ' this run of the dialog.
                    pro_srtPrmkey.changed = False

                    Dim cls As New clsCommon
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.g_user_kanri
                    cls.subShowNextForm(Me, "frmPassChange", pro_srtPrmkey, False, True, True, True)
                    ' When the dialog reports a change, slot 0 of prm_ary_key holds the new
                    ' password. That value replaces the tag and is what subOvrUpdate later writes.
                    ' On cancel the old tag stays.
                    If pro_srtPrmkey.changed = True Then
                        'パスワード変更されていれば

                        spdList.subSetTag(prm_intRow, prm_intCol, pro_srtPrmkey.prm_ary_key(0))

                        pro_blnEditFlg = True

                    End If

            End Select

        Catch ex As ThrowException
            ' Event handlers have no caller to rethrow to, so errors are shown to the user here
            ' instead. The Exception branch below first wraps the error so it can be shown the
            ' same way.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim exThrow As New ThrowException(ex.Message, ex, _
            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod().Name, "")
            exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                  Reflection.MethodBase.GetCurrentMethod().Name, _
                                  pro_strGmnNm, _
                                  ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '***************************************************************************
    ''' <summary>            
    ''' セルクリック
    ''' </summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub spdList_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) _
    Handles spdList.evtCellClick
        Dim intListCnt As Integer
        Dim idx As Integer

        Try
            ' Any click first closes an open drop-down. This way at most one list is shown, and a
            ' list is never left attached to a cell other than the one being clicked.
            If spdSel.Visible = True Then
                spdSel.Visible = False
            End If

            ' While another session holds the lock, clicks neither open lists nor mark the screen
            ' as edited.
            If pro_sts_lock = e_sts_lock.other_lock Then
                Exit Sub
            End If

            Const LIST_MAX As Integer = 40
            idx = LIST_MAX
            intListCnt = 0

            Select Case prm_intCol
                ' The facility list is read from the database on each click. Picking an item
                ' stores the facility number in this cell's tag.
                Case e_col_no.sisetu_rname
                    '施設名                    
                    Call subMakeSelListSisetu(prm_intRow, prm_intCol, 100, e_alm_hzn.left, 0)

                Case e_col_no.kanri_level
                    '管理者レベル
                    intListCnt = pri_kanri_level_lst.Length
                    ' The level list has 2 entries and all of them are shown, so the popup is 2 ×
                    ' 20 + 4 = 44 pixels high.
                    Call subMakeSelList(pri_kanri_level_lst, intListCnt, intListCnt, prm_intRow, prm_intCol, 100, e_alm_hzn.left, 0)

                ' The check box columns toggle on a click, so the click alone counts as an edit.
                Case e_col_no.kengen_shn
                    pro_blnEditFlg = True
                Case e_col_no.kengen_ryo
                    pro_blnEditFlg = True
                Case e_col_no.kengen_hsyu
                    pro_blnEditFlg = True
                Case e_col_no.use_sts_Kaijo
                    pro_blnEditFlg = True
            End Select

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim exThrow As New ThrowException(ex.Message, ex, _
            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod().Name, "")
            exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                  Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '***************************************************************************
    ''' <summary>選択リストのクリックイベント</summary>
    ''' <param name="prm_intRow">行</param>
    ''' <param name="prm_intCol">列</param>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub spdSel_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) _
                                   Handles spdSel.evtCellClick
        Try
            Dim intSelCode As Integer
            Dim strSelVal As String

            Dim intRow As Integer
            Dim intCol As Integer

            ' The popup row tag is the value to store: a facility number from the facility list,
            ' or the array index from the level list. The row text is what the main grid will
            ' display.
            intSelCode = spdSel.fncGetTag(prm_intRow, 0)

            strSelVal = spdSel.fncGetText(prm_intRow, 0, True)
            ' The value goes to spdList's active cell. That is still the cell whose click opened
            ' the popup, because any other click, scroll or key on spdList closes the popup first.
            intRow = spdList.fncGetActiveRowIndex
            intCol = spdList.fncGetActiveColIndex
            Call spdList.subSetText(intRow, intCol, strSelVal)
            Call spdList.subSetTag(intRow, intCol, intSelCode)

            ' Closing the list and raising the edit flag means the pick is included in the next
            ' save.
            spdSel.Visible = False
            pro_blnEditFlg = True

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim exThrow As New ThrowException(ex.Message, ex,
            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
            Reflection.MethodBase.GetCurrentMethod().Name, "")
            exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                  Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>スプレッド編集終了</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub spdList_evtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtEditModeOff
        Try

            ' For the user name column, the typed text is copied into the tag, but only when it is
            ' not blank, so clearing a name keeps the previous tag. subOvrDelete shows that tag in
            ' its confirmation.
            If prm_intCol = e_col_no.user_name Then
                Dim strKakakuCode As String
                strKakakuCode = spdList.fncGetText(prm_intRow, prm_intCol, True)

                If Not IsDBNull(strKakakuCode) AndAlso _
                        strKakakuCode.Trim <> "" Then
                    spdList.subSetTag(prm_intRow, prm_intCol, strKakakuCode)
                End If
            End If

            ' Any finished edit, in any column, marks the screen as edited, even when the value
            ' did not change.
            pro_blnEditFlg = True

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim exThrow As New ThrowException(ex.Message, ex, _
            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod().Name, "")
            exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                  Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
        End Try

    End Sub

    '***************************************************************************
    ''' <summary>ActiveCellの文字を保持</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub spdList_evtLeaveCell(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                             ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtLeaveCell
        Try

            ' Records the text of the destination cell (the new row and column), not of the cell
            ' being left.
            pri_ActiveCellText = spdList.fncGetText(prm_intNewRow, prm_intNewCol, True)


        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim exThrow As New ThrowException(ex.Message, ex, _
            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod().Name, "")
            exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                  Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally

        End Try

    End Sub


    '***************************************************************************
    ''' <summary>スプレッドスクロール</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub spdList_evtTopChange(ByVal prm_intRow As Integer) Handles spdList.evtTopChange
        Try

            ' The popup was placed using the cell rectangle from before the scroll, so it would no
            ' longer line up with its cell. It is hidden instead.
            If spdSel.Visible = True Then
                spdSel.Visible = False
            End If

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim exThrow As New ThrowException(ex.Message, ex, _
            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod().Name, "")
            exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                  Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
        End Try
    End Sub


    '***************************************************************************
    ''' <summary>スプレッド検証時の処理</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub spdList_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles spdList.Validating
        Try
            ' Focus moving into the popup must not close it. Otherwise a click on a list item
            ' would hide the list before spdSel_evtCellClick could read the choice.
            If Not ActiveControl.Name = "spdSel" Then

                spdSel.Visible = False

            End If

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim exThrow As New ThrowException(ex.Message, ex, _
            Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod().Name, "")
            exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                  Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>            
    ''' キーダウンをキャッチします
    ''' </summary>
    ''' <param name="e">キーダウン情報</param>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Sub spdList_evtKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs) Handles spdList.evtKeyDown

        ' Every key closes the drop-down first, even on a read-only screen and even for Ctrl+Q.
        spdSel.Visible = False

        ' Ctrl+Q skips all of the handling below.
        If e.Control = True AndAlso e.KeyCode = Keys.Q Then
        Else
            ' On read-only screens, keys do nothing beyond closing the list.
            If pro_GmnPtn = e_gmn_ptn.read_only Then Exit Sub

            Try
                Dim intRow As Integer
                Dim intCol As Integer,
                    sel() As srtListSelection

                intRow = spdList.fncGetActiveRowIndex()
                intCol = spdList.fncGetActiveColIndex()
                sel = spdList.fncGetSelection()

                Select Case intCol
                    ' Only the two list-driven columns respond to Delete. Both text and tag are
                    ' cleared, so validation then sees the facility as 0 and the level text as
                    ' empty.
                    Case e_col_no.sisetu_rname, e_col_no.kanri_level

                        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
                            'Deleteキーが押された場合
                            spdList.subSetText(intRow, intCol, "")
                            spdList.subSetTag(intRow, intCol, Nothing)

                            pro_blnEditFlg = True

                        End If
                End Select

            Catch ex As ThrowException
                ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")

            Catch ex As Exception
                Dim exThrow As New ThrowException(ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
                exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                      Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
            Finally
                spdList.subSetExecFlg(False)
            End Try
        End If
    End Sub

    '***************************************************************************
    ''' <summary>            
    ''' 起動時処理(子フォームロード前)
    ''' </summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Sub subOvrInitBefore()

        Try
            ' Reset before the reload, so a read that fails leaves no stale count for
            ' subOvrDelete.
            pri_UserMstCnt = 0

            ' The column calls below must follow e_col_no order exactly. Each call appends a
            ' column with column_add, and its position becomes its index.
            spdList.subSetInit(clsEnum.e_spd_op_mode.cell_single_select, False, 0, True, False, -1, -1, -1, -1, 20, True, True, True, Nothing, False, False, 2, True, False, True, True, False, 0, True, False, False, False, False)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, e_alm_hzn.left, e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "No", 25, True, True, Color.AntiqueWhite, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "ユーザー名", 300, False, True, Nothing, e_alm_hzn.left, e_alm_vcl.center, 0, "", False, 0, False, Nothing, 30, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "施設名", 120, True, True, Nothing, e_alm_hzn.left, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "管理者ﾚﾍﾞﾙ", 120, True, True, Nothing, e_alm_hzn.left, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            ' Password is a button column; its clicks reach spdList_evtButtonClicked as column 5.
            spdList.subSetInfBtn(-1, -1, e_spd_inf_act.column_add, "ﾊﾟｽﾜｰﾄﾞ", 100, False, True, Nothing, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Nothing)
            spdList.subSetInfCheck(-1, -1, e_spd_inf_act.column_add, "食品登録", 100, False, True, Nothing, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Nothing, False)
            spdList.subSetInfCheck(-1, -1, e_spd_inf_act.column_add, "料理登録", 100, False, True, Nothing, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Nothing, False)
            spdList.subSetInfCheck(-1, -1, e_spd_inf_act.column_add, "ﾃﾞｰﾀ管理", 100, False, True, Nothing, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Nothing, False)
            ' The 使用中解除 check box is read by subOvrUpdate to delete that user's T_ステータス管理 rows.
            ' Column 10 after it shows the 使用中状態 text.
            spdList.subSetInfCheck(-1, -1, e_spd_inf_act.column_add, "使用中解除", 85, False, False, Nothing, e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Nothing, False)
            spdList.subSetInfText(-1, -1, e_spd_inf_act.column_add, "使用中状態", 100, True, False, Nothing, e_alm_hzn.left, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            ' spdSel is a single-column list with row selection, used only as the drop-down. Its
            ' row count, size, position and contents are set again each time it opens.
            spdSel.subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1, 0, 20, False, False, True, Nothing, False, False, -1, True, False, True, True, False, 0, True, False, False, False, False)
            spdSel.subSetInfText(-1, -1, e_spd_inf_act.column_add, "", 100, True, True, clsShard.fncGetColor(e_color.tani_back_yti), e_alm_hzn.center, e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            ' Data is loaded only after both grids have their columns, since the read writes into
            ' those column indexes.
            subOvrReadMain(True)

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
        End Try

    End Sub

    '***************************************************************************
    ''' <summary>再表示処理(上書き)</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Sub subOvrRead()
        Try
            With spdList
                ' The grid is sized to 99 rows. Rows beyond the loaded users are blank rows where
                ' new users can be typed in.
                .subSetListDataInit(99, -1, 0, 0, 0)
                ' シートの自動連番
                .subSetAutoNo(e_col_no.no, 0)
                Dim c As Integer
                ' All 99 rows get the button caption, filled or not; a password value exists only
                ' in the tag.
                For c = 0 To 98
                    '99行データ表示

                    .subSetCellText(c, e_col_no.password, "設定", Nothing, 0, 99, 99, Nothing, Nothing, "", False, -1)
                Next

                ' Only users whose facility number is above zero are read. subOvrUpdate deletes
                ' and rewrites exactly this set, so users with other facility numbers are neither
                ' shown nor touched.
                Dim dtbuff As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_user2, "", "M_施設.施設番号>0", "", "", "", Nothing) 'M_ユーザー

                Try
                    ' Grid row i receives database row i. subOvrUpdate runs the same query and
                    ' depends on this order to find the logged-in user's row by position.
                    pri_UserMstCnt = dtbuff.Rows.Count
                    Dim i As Integer

                    For i = 0 To pri_UserMstCnt - 1
                        Dim row As DataRow = dtbuff.Rows(i)

                        .subSetText(i, e_col_no.user_name, CStr(row("ユーザー名")))
                        .subSetTag(i, e_col_no.user_name, row("ユーザー名"))
                        .subSetText(i, e_col_no.sisetu_rname, CStr(row("施設略称")))
                        .subSetTag(i, e_col_no.sisetu_rname, row("施設番号"))
                        ' The level serves both as the index into pri_kanri_level_lst for the text
                        ' and as the raw tag. For example, 管理者レベル 1 shows "システム" with tag 1.
                        .subSetText(i, e_col_no.kanri_level, pri_kanri_level_lst(CInt(row("管理者レベル"))))
                        .subSetTag(i, e_col_no.kanri_level, row("管理者レベル"))
                        ' The password is stored only as a tag; the cell text stays "設定".
                        .subSetTag(i, e_col_no.password, row("パスワード"))
                        .subSetValue(i, e_col_no.kengen_shn, row("食品登録"))
                        .subSetValue(i, e_col_no.kengen_ryo, row("料理登録"))
                        .subSetValue(i, e_col_no.kengen_hsyu, row("ユーティリティ登録"))
                        .subSetText(i, e_col_no.use_sts, CStr(row("使用中状態")))
                        row = Nothing
                    Next
                Finally
                    ' The inner Finally disposes the table even when filling a row throws, before
                    ' the outer handlers run.
                    If Not dtbuff Is Nothing Then dtbuff.Dispose()
                End Try


            End With

            ' The cursor starts on the first user name.
            spdList.subSetActiveCell(0, e_col_no.user_name, e_focus_set.fcs_first)

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally

            spdList.subSetExecFlg(False)

        End Try

    End Sub

    '***************************************************************************
    ''' <summary>更新前のエラーチェック(上書き)</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Function fncOvrUpdErrChk() As Boolean
        ' Starts as False, so every early Return reports failure. It becomes True only after all
        ' checks pass.
        Dim blnErrCheck As Boolean = False

        Const strEMPTY_TXT = ""
        Dim strUserNm As String = String.Empty
        Dim strUserNm2 As String = String.Empty
        Dim strPass As String = String.Empty
        Dim strPass2 As String = String.Empty

        Dim intSisetu As Integer = 0
        Dim strKanri As String = ""
        Dim bolSystem As Boolean = False
        Dim bolUse_sts As Boolean = False

        Try

            Dim intLoop As Integer

            ' Walks every grid row, including blank ones. Blank rows pass the per-row checks
            ' because all four required values are empty.
            For intLoop = 0 To spdList.Prp_RowCnt - 1
                strUserNm = spdList.fncGetText(intLoop, e_col_no.user_name, True)
                ' The password comes from the tag, since the cell text is only the button caption.
                strPass = spdList.fncGetTag(intLoop, e_col_no.password)
                strPass = If(IsNothing(strPass), "", strPass)

                ' Facility number from the tag; an empty tag counts as 0, meaning no facility.
                intSisetu = spdList.fncGetTag(intLoop, e_col_no.sisetu_rname)
                intSisetu = If(IsNothing(intSisetu), 0, intSisetu)

                ' The level is checked for presence by its text. The system-level test just below
                ' uses the tag instead.
                strKanri = spdList.fncGetText(intLoop, e_col_no.kanri_level, True)

                ' A single row with the system level tag, anywhere in the grid, is enough for the
                ' administrator check after the loop.
                If spdList.fncGetTag(intLoop, e_col_no.kanri_level) = e_kanri_level.system Then
                    bolSystem = True
                End If

                bolUse_sts = spdList.fncGetCheck(intLoop, e_col_no.use_sts_Kaijo)

                '異常チェック 
                '--1)ユーザー名に「一重引用符（’分離記号」が入力されている
                If InStr(strUserNm, "'", CompareMethod.Binary) > 0 Then
                    '「ユーザー名に使用できない文字が含まれています。
                    Call fncShowMessage(e_msg_no.any, pri_strGmnNm, "ユーザー名に使用できない文字が含まれています。", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
                    ' Each of these two failures focuses the grid, selects the offending name cell
                    ' and returns False.
                    spdList.subSetFocus()

                    spdList.subSetActiveCell(intLoop, e_col_no.user_name, e_focus_set.fcs_none)
                    Return blnErrCheck

                ElseIf strUserNm = pub_LocalUserName Then
                    '「ユーザー名「LOCAL」は使用できません。
                    Call fncShowMessage(e_msg_no.any, pri_strGmnNm, "ユーザー名「LOCAL」は使用できません。", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
                    spdList.subSetFocus()

                    spdList.subSetActiveCell(intLoop, e_col_no.user_name, e_focus_set.fcs_none)
                    Return blnErrCheck
                End If

                '必須チェック
                If (strUserNm.Length > 0 OrElse intSisetu > 0 OrElse strKanri.Length > 0 OrElse strPass.Length > 0) AndAlso _
                   (strUserNm.Length = 0 OrElse intSisetu = 0 OrElse strKanri.Length = 0 OrElse strPass.Length = 0) Then
                    ' A row is checked only when it is partly filled: at least one of name,
                    ' facility, level or password is set, and at least one is missing. The first
                    ' missing item, in that order, is reported. For example, a row with a name and
                    ' facility but no level or password reports 管理者. Check boxes play no part in
                    ' this test.
                    If strUserNm.Length = 0 Then
                        '「ユーザー名を入力してください。」
                        Call subMustErrSet(intLoop, e_col_no.user_name, "ユーザー名")
                        Return False
                    ElseIf intSisetu = 0 Then

                        '「施設を入力してください。」
                        Call subMustErrSet(intLoop, e_col_no.sisetu_rname, "施設")
                        Return False
                    ElseIf strKanri.Length = 0 Then
                        '「管理者を入力してください。」
                        Call subMustErrSet(intLoop, e_col_no.kanri_level, "管理者")
                        Return False
                    ElseIf strPass.Length = 0 Then
                        '「パスワードを入力してください。」
                        Call subMustErrSet(intLoop, e_col_no.password, "パスワード")
                        Return False
                    End If
                End If

            Next

            '必須チェック（管理者権限）
            If bolSystem = False Then
                ' Runs only after every row has passed. If no row had the system level tag, saving
                ' is refused and the cursor goes to the level cell of row 0.
                Call fncShowMessage(e_msg_no.any, pri_strGmnNm, "何れかに管理者権限の設定が必要です。", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
                Call spdList.subSetActiveCell(0, e_col_no.kanri_level, e_focus_set.fcs_none)
                Return blnErrCheck
            End If

            Dim intLoop2 As Integer
            ' Each non-blank trimmed name is compared with every other row's name, so "abc" and
            ' "abc " count as the same name. The earlier row of the first duplicate pair is
            ' focused. With 99 rows this makes up to 99 × 98 comparisons.
            For intLoop = 0 To spdList.Prp_RowCnt - 1
                strUserNm = spdList.fncGetText(intLoop, e_col_no.user_name, True)
                ' Nothing from the grid becomes "", so Trim and the comparisons always work on a
                ' string.
                If IsNothing(strUserNm) Then strUserNm = ""
                If Not (IsDBNull(strUserNm) Or Trim(strUserNm) = strEMPTY_TXT) Then
                    For intLoop2 = 0 To spdList.Prp_RowCnt - 1
                        If intLoop <> intLoop2 Then
                            strUserNm2 = spdList.fncGetText(intLoop2, e_col_no.user_name, True)
                            If IsNothing(strUserNm2) Then strUserNm2 = ""
                            If Not (IsDBNull(strUserNm2) Or Trim(strUserNm2) = strEMPTY_TXT) Then
                                If Trim(strUserNm) = Trim(strUserNm2) Then
                                    '同一のユーザー名を複数登録することはできません。
                                    Call fncShowMessage(e_msg_no.any, pri_strGmnNm, "同一のユーザー名を複数登録することはできません。", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
                                    Call spdList.subSetActiveCell(intLoop, e_col_no.user_name, e_focus_set.fcs_none)
                                    Return blnErrCheck
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' Reached only when no check returned early.
            blnErrCheck = True

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return blnErrCheck

    End Function

    '***************************************************************************
    ''' <summary>更新処理(上書き)</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Sub subOvrUpdate()
        Try

            Dim arySQL() As String = Nothing
            Dim intSQLIdx As Integer = -1
            Dim strUpdDate As String = ""
            ' A single update time from the database helper is used for every INSERT in this save.
            Dim strDate As String = pro_clsDb.fncGetUpdTime()


            ' Each blnKey_ flag records whether the matching pro_srtPrmkey field must change after
            ' the save. The strKey_, intKey_ and *_bln variables hold the new values. All of these
            ' concern only the logged-in user's own row.
            Dim blnKey_UserNm As Boolean = False    'ユーザー名
            Dim blnKey_Sisetu As Boolean = False    '施設番号
            Dim blnKey_Kanri As Boolean = False     '管理者レベル
            Dim blnKey_Shjkm As Boolean = False     '食品登録
            Dim blnKey_Ryori As Boolean = False     '料理登録
            Dim blnKey_Utility As Boolean = False   'ユーティリティー
            Dim intDbNow As Integer = 0
            Dim intFromKey As Integer = 0

            Dim strUserNm As String = String.Empty
            Dim intSisetu As Integer = 0
            Dim intKanri As Integer = 0
            Dim blnSyoku As Boolean = False
            Dim blnRyouri As Boolean = False
            Dim blnTool As Boolean = False
            Dim bolUse_sts As Boolean = False

            Dim strKey_UserNm As String = String.Empty
            Dim intKey_Sisetu As Integer = 0
            Dim intKey_Kanri As Integer = 0
            Dim blnKey_Shjkm_bln As Boolean = False
            Dim blnKey_Ryori_bln As Boolean = False
            Dim blnKey_Utility_bln As Boolean = False

            arySQL = Nothing

            ' With no edits, no SQL is built. arySQL stays Nothing, so nothing is executed and
            ' nothing is copied back to pro_srtPrmkey.
            If pro_blnEditFlg = True Then

                ' Same query and filter as subOvrRead, so database row positions line up with the
                ' grid rows filled there.
                Dim dtbuff As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_user2, "", "M_施設.施設番号>0", "", "", "", Nothing) 'M_ユーザー
                Try

                    Dim intRowCnt As Integer
                    For intRowCnt = 0 To dtbuff.Rows.Count - 1
                        ' intDbNow counts from 1. If the logged-in user is the third row read,
                        ' intFromKey is 3, which matches grid row index 2 below. If the user is
                        ' not found, intFromKey stays 0 and no grid row matches.
                        intDbNow += 1
                        Dim row As DataRow = dtbuff.Rows(intRowCnt)
                        If row("ユーザー名") = pro_srtPrmkey.user_nm Then
                            intFromKey = intDbNow
                            Exit For
                        End If
                        row = Nothing
                    Next
                Finally
                    If Not dtbuff Is Nothing Then dtbuff.Dispose()
                End Try

                '--- 更新前削除
                intSQLIdx += 1
                ReDim Preserve arySQL(intSQLIdx)
                ' The rewrite starts by deleting every user with a facility number above zero.
                ' Each non-blank grid row is then inserted again, so a cleared or blanked row is
                ' simply not reinserted and is removed that way.
                arySQL(intSQLIdx) = "DELETE FROM M_ユーザー " & vbNewLine
                arySQL(intSQLIdx) += "WHERE 施設番号>0" & vbNewLine
                '--- 追加更新
                Dim intRow As Integer

                For intRow = 0 To spdList.Prp_RowCnt - 1

                    ' キー情報書き込み
                    strUserNm = Trim(spdList.fncGetText(intRow, e_col_no.user_name, True))
                    If IsNothing(strUserNm) Then strUserNm = ""

                    ' The facility and level tags hold the stored numbers; a cleared tag reads as
                    ' 0.
                    intSisetu = spdList.fncGetTag(intRow, e_col_no.sisetu_rname)
                    intKanri = spdList.fncGetTag(intRow, e_col_no.kanri_level)

                    blnSyoku = spdList.fncGetCheck(intRow, e_col_no.kengen_shn)
                    blnRyouri = spdList.fncGetCheck(intRow, e_col_no.kengen_ryo)
                    blnTool = spdList.fncGetCheck(intRow, e_col_no.kengen_hsyu)
                    bolUse_sts = spdList.fncGetCheck(intRow, e_col_no.use_sts_Kaijo)

                    ' A blank name means no INSERT for this row.
                    If IsDBNull(strUserNm) OrElse Trim(strUserNm) = "" Then

                        ' If the blanked row is the logged-in user's own row, each session key
                        ' that these conditions find different is queued to become empty, 0 or
                        ' False.
                        If (intRow + 1 = intFromKey) And (Not (RTrim(strUserNm) = pro_srtPrmkey.user_nm)) Then
                            blnKey_UserNm = True
                            strKey_UserNm = ""
                        End If
                        If (intRow + 1 = intFromKey) And (Not intSisetu = pro_srtPrmkey.user_sisetu) Then
                            blnKey_Sisetu = True
                            intKey_Sisetu = 0
                        End If
                        If (intRow + 1 = intFromKey) And (Not intKanri = pro_srtPrmkey.user_kanri_level) Then
                            blnKey_Kanri = True
                            intKey_Kanri = 0
                        End If
                        If (intRow + 1 = intFromKey) And (Not blnKey_Shjkm_bln = pro_srtPrmkey.user_kahi_shn) Then
                            blnKey_Shjkm = True
                            blnKey_Shjkm_bln = False
                        End If
                        If (intRow + 1 = intFromKey) And (Not blnKey_Ryori_bln = pro_srtPrmkey.user_kahi_ryo) Then
                            blnKey_Ryori = True
                            blnKey_Ryori_bln = False
                        End If
                        If (intRow + 1 = intFromKey) And (Not blnKey_Utility_bln = pro_srtPrmkey.user_kahi_uty) Then
                            blnKey_Utility = True
                            blnKey_Utility_bln = False
                        End If
                    Else
                        '
                        If (intRow + 1 = intFromKey) And (Not (RTrim(strUserNm) = pro_srtPrmkey.user_nm)) Then
                            blnKey_UserNm = True
                            strKey_UserNm = strUserNm
                        End If
                        If (intRow + 1 = intFromKey) And (Not intSisetu = pro_srtPrmkey.user_sisetu) Then
                            blnKey_Sisetu = True
                            intKey_Sisetu = intSisetu
                        End If
                        If (intRow + 1 = intFromKey) And (Not intKanri = pro_srtPrmkey.user_kanri_level) Then
                            blnKey_Kanri = True
                            intKey_Kanri = intKanri
                        End If
                        If (intRow + 1 = intFromKey) And (Not blnSyoku = pro_srtPrmkey.user_kahi_shn) Then
                            blnKey_Shjkm = True
                            blnKey_Shjkm_bln = blnSyoku
                        End If
                        If (intRow + 1 = intFromKey) And (Not blnRyouri = pro_srtPrmkey.user_kahi_ryo) Then
                            blnKey_Ryori = True
                            blnKey_Ryori_bln = blnRyouri
                        End If
                        If (intRow + 1 = intFromKey) And (Not blnTool = pro_srtPrmkey.user_kahi_uty) Then
                            blnKey_Utility = True
                            blnKey_Utility_bln = blnTool
                        End If

                        ' 更新データ
                        intSQLIdx += 1
                        ReDim Preserve arySQL(intSQLIdx)
                        ' The two trailing columns carry the logged-in user's name and the save
                        ' time, both as quoted string literals.
                        strUpdDate = String.Format(",'{0}','{1}'", pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strDate)
                        arySQL(intSQLIdx) = "INSERT INTO M_ユーザー " & vbNewLine
                        ' Placeholders {0} to {10} are filled by the String.Format below. Because
                        ' the INSERT names no columns, the SELECT values must follow the column
                        ' order of M_ユーザー.
                        arySQL(intSQLIdx) += "SELECT '{0}' [ユーザー名]  " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{1} [施設番号] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{2} [管理者レベル] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,'{3}' [パスワード] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{4} [食品登録] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{5} [料理登録] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{6} [ユーティリティ登録] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{7} [見積合算編集] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{8} [統一発注編集] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{9} [献立原案作成] " & vbNewLine
                        arySQL(intSQLIdx) += "      ,{10} [表示順] " & vbNewLine

                        ' Braces in the appended text are doubled so that a { or } in the user
                        ' name or date is not taken as a placeholder by the String.Format that
                        ' follows.
                        arySQL(intSQLIdx) += strUpdDate.Replace("{", "{{").Replace("}", "}}")

                        ' Name, facility, level and password pass through fncStzSql, each check
                        ' box becomes 1 or 0, and the last four columns are always written as 0.
                        arySQL(intSQLIdx) = String.Format(arySQL(intSQLIdx),
                                                          pro_clsDb.fncStzSql(Trim(spdList.fncGetText(intRow, e_col_no.user_name, True))),
                                                          pro_clsDb.fncStzSql(spdList.fncGetTag(intRow, e_col_no.sisetu_rname)),
                                                          pro_clsDb.fncStzSql(spdList.fncGetTag(intRow, e_col_no.kanri_level)),
                                                          pro_clsDb.fncStzSql(spdList.fncGetTag(intRow, e_col_no.password)),
                                                          IIf(spdList.fncGetValue(intRow, e_col_no.kengen_shn, True) = True, 1, 0),
                                                          IIf(spdList.fncGetValue(intRow, e_col_no.kengen_ryo, True) = True, 1, 0),
                                                          IIf(spdList.fncGetValue(intRow, e_col_no.kengen_hsyu, True) = True, 1, 0),
                                                          "0",
                                                          "0",
                                                          "0",
                                                          "0")
                        ' A checked 使用中解除 on a saved row adds a DELETE of that user's T_ステータス管理
                        ' rows. It runs in the same batch, right after that row's INSERT.
                        If bolUse_sts = True Then
                            '使用中解除の場合、T_ステータス管理を削除
                            intSQLIdx += 1
                            ReDim Preserve arySQL(intSQLIdx)

                            Dim strUser_nm As String = spdList.fncGetText(intRow, e_col_no.user_name, True).Trim
                            Dim strWhere As String
                            strWhere = String.Format("WHERE T_ステータス管理.ユーザー名='{0}'", pro_clsDb.fncStzSql(strUser_nm))
                            ' For the logged-in user, the entry whose table name is M_ユーザー is
                            ' kept. That is the table name subSetStatuTYP registers for this
                            ' screen.
                            If strUser_nm = pro_srtPrmkey.user_nm.Trim Then
                                strWhere &= "  AND T_ステータス管理.テーブル名 <> 'M_ユーザー'"
                            End If
                            arySQL(intSQLIdx) = "DELETE FROM T_ステータス管理 " & vbNewLine
                            arySQL(intSQLIdx) += strWhere

                        End If
                    End If
                Next
            End If

            If Not IsNothing(arySQL) Then
                ' All statements go to the database in one call, in array order: the bulk DELETE
                ' first, then each row's INSERT and any status DELETE.
                Call pro_clsDb.fncDbExec(arySQL, "", Nothing, 1, 10, Nothing)
            End If

            ' Session keys change only after fncDbExec returns; if it throws, they keep their old
            ' values.
            If blnKey_UserNm Then pro_srtPrmkey.user_nm = strKey_UserNm
            If blnKey_Sisetu Then pro_srtPrmkey.user_sisetu = intKey_Sisetu
            If blnKey_Kanri Then pro_srtPrmkey.user_kanri_level = intKey_Kanri
            If blnKey_Shjkm Then pro_srtPrmkey.user_kahi_shn = blnKey_Shjkm_bln
            If blnKey_Ryori Then pro_srtPrmkey.user_kahi_ryo = blnKey_Ryori_bln
            If blnKey_Utility Then pro_srtPrmkey.user_kahi_uty = blnKey_Utility_bln

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>メニューボタンその他処理(上書き)</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Sub subOvrMenuOther(ByVal strMenuId As String)
        Try
            ' The exec flag stays raised for the whole menu action and is lowered in Finally, even
            ' when the action fails.
            spdList.subSetExecFlg(True)

            Select Case strMenuId
                Case CStr(pri_menu_id.user_del)
                    subOvrDelete()

            End Select

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>削除処理(上書き)</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Sub subOvrDelete()
        Try
            Dim lngRow As Integer = 0 '削除index
            Dim strCell As String = String.Empty

            lngRow = spdList.fncGetActiveRowIndex()
            ' Rows past the loaded users are blank entry rows and are ignored without a message.
            ' For example, with 3 users loaded, row index 3 or higher is ignored.
            If lngRow + 1 > pri_UserMstCnt Then
                Exit Sub
            Else
                strCell = spdList.fncGetText(lngRow, e_col_no.user_name, True)

                ' When the name text is not blank, the tag is shown instead. The tag holds the
                ' name as loaded, or as last set by spdList_evtEditModeOff. Otherwise the blank
                ' text is used.
                If IsDBNull(strCell) = False AndAlso strCell.Trim <> "" Then
                    strCell = spdList.fncGetTag(lngRow, e_col_no.user_name)
                End If

                ' The default button is No (Button2). Answering No leaves the row untouched.
                If fncShowMessage(e_msg_no.any, pri_strGmnNm, "『" & strCell.Trim & "』を削除します。よろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, "", False) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If

                ' Only the grid row is cleared here. The user leaves the database on the next
                ' save, because the blank row is not reinserted after the bulk DELETE.
                subDeleteList(lngRow)
                pro_blnEditFlg = True
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>ステータス管理情報を設定します(上書き)</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Protected Overrides Sub subSetStatuTYP()
        Try

            ' Replaces any earlier entries with exactly one: table M_ユーザー for the logged-in user.
            pro_status_kanri = Nothing
            ReDim pro_status_kanri(0)

            With pro_status_kanri(0)
                .table_nm = "M_ユーザー"
                .user_nm = pro_srtPrmkey.user_nm
            End With

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


    '***************************************************************************
    ''' <summary>権限によるコントロール制御処理(上書き)</summary>
    ''' <remarks>権限(画面パターン)による画面の制御をする時に使用する</remarks>
    '***************************************************************************
    Protected Overrides Sub subOvrSetGmnPtn(ByVal prm_gmn_ptn As e_gmn_ptn)
        Try
            ' In read-only mode, save, the two time display menus and btnUpdate are disabled; any
            ' other pattern enables them.
            Dim bolEnabled As Boolean = If(prm_gmn_ptn = clsEnum.e_gmn_ptn.read_only, False, True)
            subMenuEnableSet(pro_menu_id.f_save, bolEnabled)
            subMenuEnableSet(pro_menu_id.t_time_disp, bolEnabled)
            subMenuEnableSet(pro_menu_id.t_time_disp_all, bolEnabled)
            If prm_gmn_ptn = clsEnum.e_gmn_ptn.read_only Then
                Dim ColorLock As Color
                ' Every cell is locked. ColorLock is left at the default Color value and is passed
                ' for both colour arguments.
                spdList.subSetLock(0, 0, spdList.Prp_RowCnt - 1, spdList.Prp_ColCnt - 1, True, ColorLock, ColorLock)
            End If
            btnUpdate.Enabled = bolEnabled

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>保存権限の検査処理(上書き)</summary>
    ''' <remarks>
    ''' 共通処理である、保存権限の検査処理をオーバーライドする場合に使用する。
    ''' </remarks>
    '***************************************************************************
    Protected Overrides Sub subChkKengenMain(ByRef prm_gmn_ptn As e_gmn_ptn)
        ' Receives from fncSetStatusTBL the names that hold locks, if any.
        Dim aryLocktable_nm() As String = Nothing
        '使用中チェックは、subChkKengenMainで行う。

        If fncChkSaveKengen() = True Then
            'M_ステータス管理テーブルにロック用レコード作成
            pro_sts_lock = fncSetStatusTBL(aryLocktable_nm)
            ' A lock whose holder name equals the logged-in user's name is treated as the user's
            ' own lock, not as another session's.
            If Not IsNothing(aryLocktable_nm) Then

                Dim intLoop As Integer
                For intLoop = 0 To aryLocktable_nm.Length - 1
                    If aryLocktable_nm(intLoop) = pro_srtPrmkey.user_nm.Trim Then
                        pro_sts_lock = e_sts_lock.owner_lock
                        Exit For
                    End If
                Next
            End If


            ' A lock held by another user makes the screen read-only and sets pro_lock_msg to the
            ' shared in-use message.
            If pro_sts_lock = e_sts_lock.other_lock Then
                '並列起動によって、既に使用されている場合'既に使用されています。

                Call fncShowMessage(e_msg_no.w_use_other_user, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                prm_gmn_ptn = clsEnum.e_gmn_ptn.read_only
                pro_lock_msg = pub_msg_used_db
            Else
                pro_lock_msg = ""
            End If

        Else
            ' Without save permission the screen becomes read-only and no lock is taken.
            prm_gmn_ptn = clsEnum.e_gmn_ptn.read_only
        End If


    End Sub

    ''' <summary>
    ''' Fills spdSel from an array and opens it beside the given cell. prm_list is late-bound, so it
    ''' must support indexing and Length, and its elements must have Length.
    ''' </summary>
    Private Sub subMakeSelList(ByVal prm_list As Object, _
                                ByVal prm_list_cnt As Integer, _
                                ByVal prm_disp_row_cnt As Integer, _
                                ByVal prm_row As Integer, _
                                ByVal prm_col As Integer, _
                                ByVal prm_col_width As Double, _
                                ByVal prm_alm_hzn As clsEnum.e_alm_hzn, _
                                Optional ByVal prm_start_index As Integer = 0)
        Try
            Dim intCodeCol As Integer

            Dim dblHeight As Double
            Dim intIdx2 As Integer
            Dim intLeft As Integer

            Dim recCell As Rectangle
            Dim intSelIdx As Integer

            ' The cell's current tag is the index to preselect. This matches how
            ' spdSel_evtCellClick stores the index.
            intSelIdx = spdList.fncGetTag(prm_row, prm_col)

            intCodeCol = 0

            ' Each list row is counted as 20 pixels, plus 4 overall; prm_disp_row_cnt rows are
            ' visible.
            dblHeight = (prm_disp_row_cnt * 20) + 4

            ' The exec flag on both grids stays raised while the popup is rebuilt and is lowered
            ' in Finally.
            spdList.subSetExecFlg(True)

            spdSel.subSetListDataInit(prm_list_cnt, -1, 0, 0, 0)
            spdSel.subSetColWidth(0, 0, prm_col_width)
            spdSel.Height = dblHeight

            ' The width adds the vertical scrollbar, so the text column keeps its full
            ' prm_col_width.
            spdSel.Width = prm_col_width + spdSel.fncGetVclSrlBarWidth


            spdSel.subClearSelection()       '選択解除

            For intIdx2 = prm_start_index To prm_list.length - 1
                ' Nothing or empty entries are skipped, so list row numbers (intCodeCol) can
                ' differ from array indexes. The tag keeps the array index.
                If Not IsNothing(prm_list(intIdx2)) AndAlso prm_list(intIdx2).Length > 0 Then        'リストデータにセットされていれば

                    spdSel.subSetText(intCodeCol, 0, prm_list(intIdx2))
                    spdSel.subSetTag(intCodeCol, 0, intIdx2)

                    If intSelIdx = intIdx2 Then
                        spdSel.subSetSelection(intCodeCol, 0, 1, 1)
                    End If

                    intCodeCol += 1
                End If

            Next

            recCell = spdList.fncGetCellRectangle(prm_row, prm_col)

            ' The popup sits to the left of the cell, overlapping the cell's left edge by 3
            ' pixels. For example, a grid at X 10, a cell at X 200 and a popup 117 wide give left
            ' 10 + 200 − 117 + 3 = 96.
            intLeft = spdList.Location.X + recCell.X - spdSel.Width + 3

            '左寄せ（指定がない場合は、データ種別に応じて自動設定)

            spdSel.subSetColHznAliment(0, 0, prm_alm_hzn)

            ' The top of the popup lines up with the top of the cell.
            spdSel.Location = New Point(intLeft, spdList.Location.Y + recCell.Y)

            spdSel.Visible = True

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            spdList.subSetExecFlg(False)
            spdSel.subSetExecFlg(False)
        End Try

    End Sub

    '***************************************************************************
    ''' <summary>選択リスト作成（施設）</summary>
    ''' <param name="prm_row">TR番号</param>
    ''' <param name="prm_col">列</param>
    ''' <param name="prm_col_width">幅</param>
    ''' <param name="prm_alm_hzn">左寄せ</param>
    ''' <param name="prm_start_index">default=0:開始コード</param>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub subMakeSelListSisetu(ByVal prm_row As Integer, _
                                ByVal prm_col As Integer, _
                                ByVal prm_col_width As Double, _
                                ByVal prm_alm_hzn As clsEnum.e_alm_hzn, _
                                Optional ByVal prm_start_index As Integer = 0)

        Try
            ' All facilities are read each time the list opens, so changes made elsewhere appear
            ' without reloading the screen.
            Dim dtbuff As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_sisetsu, "", "", "", "", "", Nothing)
            Try

                Dim intSelList_CNT As Integer = dtbuff.Rows.Count

                ' With no facilities, a message is shown and nothing opens. Both Finally blocks
                ' still dispose the table and lower the exec flags.
                If intSelList_CNT = 0 Then
                    '一件もデータがありません。
                    Call fncShowMessage(e_msg_no.i_no_data, "", "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                    Exit Sub
                End If


                Dim intCodeCol As Integer

                Dim setRowCnt As Integer
                Dim dblHeight As Double
                Dim intIdx2 As Integer
                Dim intLeft As Integer

                Dim recCell As Rectangle
                Dim intSelIdx As Integer

                intSelIdx = spdList.fncGetTag(prm_row, prm_col)

                intCodeCol = 0

                ' At most 5 rows are visible. For example, 8 facilities give 5 × 20 + 4 = 104
                ' pixels, and the rest scroll.
                setRowCnt = If(intSelList_CNT > 5, 5, intSelList_CNT)

                dblHeight = (setRowCnt * 20) + 4

                spdList.subSetExecFlg(True)

                spdSel.subSetListDataInit(intSelList_CNT, -1, 0, 0, 0)
                spdSel.subSetColWidth(0, 0, prm_col_width)
                spdSel.Height = dblHeight

                spdSel.Width = prm_col_width + spdSel.fncGetVclSrlBarWidth


                spdSel.subClearSelection()       '選択解除

                ' prm_start_index skips leading facility rows. The row tag is the facility number,
                ' so a pick stores that number in the grid cell's tag.
                For intIdx2 = prm_start_index To intSelList_CNT - 1
                    Dim row As DataRow = dtbuff.Rows(intIdx2)
                    If Not IsNothing(row("施設略称")) AndAlso row("施設略称").Length > 0 Then        'リストデータにセットされていれば

                        ' spdSelのコントロールを移動させて選択
                        spdSel.subSetText(intCodeCol, 0, row("施設略称"))
                        spdSel.subSetTag(intCodeCol, 0, row("施設番号"))

                        ' Preselects the facility that the cell already holds.
                        If intSelIdx = row("施設番号") Then
                            spdSel.subSetSelection(intCodeCol, 0, 1, 1)
                        End If

                        intCodeCol += 1
                    End If
                    row = Nothing
                Next

                ' Same placement rule as in subMakeSelList: to the left of the cell, overlapping
                ' it by 3 pixels.
                recCell = spdList.fncGetCellRectangle(prm_row, prm_col)

                intLeft = spdList.Location.X + recCell.X - spdSel.Width + 3


                '左寄せ（指定がない場合は、データ種別に応じて自動設定)
                spdSel.subSetColHznAliment(0, 0, prm_alm_hzn)

                spdSel.Location = New Point(intLeft, spdList.Location.Y + recCell.Y)

                spdSel.Visible = True

            Finally
                If Not dtbuff Is Nothing Then dtbuff.Dispose()
            End Try

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            spdList.subSetExecFlg(False)
            spdSel.subSetExecFlg(False)
        End Try
    End Sub

    '***************************************************************************
    ''' <summary>マスタ内容を削除</summary>
    ''' <remarks></remarks>
    '***************************************************************************
    Private Sub subDeleteList(ByVal prm_intRow As Integer)
        Try

            ' Clears by literal column numbers 2 to 10 (name through 使用中状態) and leaves the key and
            ' No columns alone. The row stays in place, so the positions subOvrUpdate uses still
            ' match database order.
            With spdList
                .subSetText(prm_intRow, 2, "")
                .subSetTag(prm_intRow, 2, Nothing)

                .subSetText(prm_intRow, 3, "")
                .subSetTag(prm_intRow, 3, Nothing)

                .subSetText(prm_intRow, 4, "")
                .subSetTag(prm_intRow, 4, Nothing)

                ' The password button text stays "設定"; only the stored password is removed.
                .subSetTag(prm_intRow, 5, Nothing)

                ' All four check boxes, including 使用中解除, are set off.
                .subSetValue(prm_intRow, 6, 0)
                .subSetValue(prm_intRow, 7, 0)
                .subSetValue(prm_intRow, 8, 0)
                .subSetValue(prm_intRow, 9, 0)
                .subSetText(prm_intRow, 10, "")

            End With
            pri_ActiveCellText = ""

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' Shared handling for a missing required value: shows "&lt;name&gt;を入力してください。", focuses the
    ''' grid and moves to the offending cell. Callers then return False.
    ''' </summary>
    Private Sub subMustErrSet(ByVal prm_row As Integer, ByVal prm_col As Integer, ByVal prm_name As String)
        Call fncShowMessage(e_msg_no.any, pri_strGmnNm, String.Format("{0}を入力してください。", prm_name), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
        spdList.subSetFocus()

        spdList.subSetActiveCell(prm_row, prm_col, e_focus_set.fcs_none)
    End Sub

End Class
