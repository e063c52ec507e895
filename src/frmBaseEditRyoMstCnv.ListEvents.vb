' Handles the events of the spdList grid, the spdTani unit picker grid, the check-all and toolbar
' buttons and the date/version selector on this form. Most handlers first hide spdTani and then
' hand off to sub* routines of the class. The grid's exec flag is the shared state: the key-down
' and paste handlers set it True while they work, many handlers reset it to False in Finally, and
' the edit-mode-off handler runs subEvtEditModeOff only while it is False. Double-click, key-down
' and paste act only when pro_GmnPtn is the edit pattern. Most handlers catch exceptions and show
' them through subErrMsgDisp with the screen name pro_strGmnNm, while the copy, paste and clear
' buttons rethrow instead.
Partial Public Class frmBaseEditRyoMstCnv
    Inherits frmBaseEditOrgTl

#Region "プロパティ"

#End Region

#Region "イベント操作関数"

    ''' <summary>
    ''' 内部プロパティ用のＲクリック（セルクリック）
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <param name="prm_intCol"></param>
    Private Sub spdList_evtCellRightClick(prm_intRow As Integer, prm_intCol As Integer) Handles spdList.evtCellRightClick

        '関数名　：spdList_evtCellRightClick
        '引数　　：Integer     prm_intRow
        '　　　　：Integer     prm_intCol
        '戻り値　：なし

        Try

            '<<内部プロパティ設定処理>>
            If spdTani.Visible = True Then  'かつ内部プロパティが表示されている場合

                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False

            End If

        Catch exThrow As clsShard.ThrowException

            ' An exception that is already a ThrowException is shown with the class and method
            ' names it carries, so the dialog points at where it was first raised rather than at
            ' this handler.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Catch ex As Exception

            ' Any other exception is wrapped with this handler's declaring type and method name,
            ' taken by reflection, so the dialog names this event handler as the source.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' The wrapped exception is shown with an error icon, the screen name pro_strGmnNm and
            ' the fixed note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally

            ' カーソル制御
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End Try

    End Sub


    ''' <summary>
    ''' ダブルクリックイベント
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <param name="prm_intCol"></param>
    ''' <param name="prm_cancel"></param>
    Private Sub spdList_evtCellDoubleClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellDoubleClick

        '関数名　：spdList_evtCellDoubleClick
        '引数　　：Integer     prm_intRow
        '　　　　：Integer     prm_intCol
        '　　　　：Boolean     prm_cancel
        '戻り値　：なし

        Try

            '<<内部プロパティを使わない場合の判断＞＞
            If pro_GmnPtn <> clsEnum.e_gmn_ptn.edit Then      '編集モードではない場合
                ' Outside the edit pattern the handler returns before hiding spdTani. The Finally
                ' block still runs, so the exec flag is cleared and the cursor is reset even on
                ' this early exit.
                Exit Sub
            End If

            ' Any double-click in edit mode closes an open unit picker, whichever column was
            ' clicked.
            If spdTani.Visible = True Then  'かつ内部プロパティが表示されている場合

                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False

            End If

            '<<内部プロパティ設定処理>>
            If prm_intCol = spd_List_Col.tani Then

                ' A flagGetId value of 0 marks a new row. Only new rows get the rename through
                ' subSetCngName, so double-clicking the unit cell of an existing row does nothing
                ' beyond hiding the picker.
                If spdList.fncGetValue(prm_intRow, spd_List_Col.flagGetId, True) = 0 Then
                    '新規の場合は出荷グループ名名称変更処理を行う

                    '出荷グループ名変更処理
                    subSetCngName(prm_intRow, prm_intCol)

                End If

            End If

        Catch exThrow As clsShard.ThrowException

            ' Unlike the right-click handler, this one passes the exception's own strBiko as the
            ' note instead of なし.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Non-ThrowException errors are wrapped with this method's own type and name before
            ' they are shown.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown with the fixed note なし, because a freshly wrapped exception has no note of its
            ' own.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")


        Finally
            'グリッドの更新をさせない
            spdList.subSetExecFlg(False)
            'カーソル制御
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End Try

    End Sub


    ''' <summary>
    ''' 編集開始モードに入ったイベント
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <param name="prm_intCol"></param>
    Private Sub spdList_evtEditModeStarting(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) Handles spdList.evtEditModeStarting

        ' This handler has no Finally block, so unlike its neighbours it leaves the exec flag and
        ' the cursor as they are.
        Try

            ' All work for the start of a cell edit is delegated. The paste-change handler calls
            ' the same routine, so typed edits and pasted values go through one path.
            Call subEvtEditModeStarting(prm_intRow, prm_intCol)

        Catch exThrow As clsShard.ThrowException

            ' Errors raised inside subEvtEditModeStarting arrive here with that routine's names
            ' and are shown with the note なし.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                           , exThrow.strMethodName _
                           , pro_strGmnNm _
                           , exThrow.Message _
                           , MessageBoxIcon.Error _
                           , "なし")

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the screen name and the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                           , Reflection.MethodBase.GetCurrentMethod.Name _
                           , pro_strGmnNm _
                           , ex.Message _
                           , MessageBoxIcon.Error _
                           , "なし")


        End Try

    End Sub


    ''' <summary>
    ''' 編集終了モードに入った直後イベント
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <param name="prm_intCol"></param>
    ''' <param name="prm_edit_value"></param>
    Private Sub spdList_evtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtEditModeOff

        ' No Finally block here either, so the exec flag is only read, never changed, by this
        ' handler.
        Try

            ' subEvtEditModeOff runs only while the grid's exec flag is False. Key-down and
            ' clipboard paste set it True during their work, so any edit-off that arrives while
            ' the flag is True is skipped.
            If spdList.fncGetExecFlg() = False Then

                ' The empty string is passed as the fourth argument, the same value the
                ' paste-change handler passes.
                subEvtEditModeOff(prm_intRow, prm_intCol, prm_edit_value, "")

            End If


        Catch exThrow As clsShard.ThrowException

            ' A ThrowException from subEvtEditModeOff is shown with its own class and method names
            ' and the note なし.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                           , exThrow.strMethodName _
                           , pro_strGmnNm _
                           , exThrow.Message _
                           , MessageBoxIcon.Error _
                           , "なし")

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's own reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                           , Reflection.MethodBase.GetCurrentMethod.Name _
                           , pro_strGmnNm _
                           , ex.Message _
                           , MessageBoxIcon.Error _
                           , "なし")


        End Try

    End Sub


    ''' <summary>
    ''' キー押下イベント
    ''' </summary>
    ''' <param name="e"></param>
    Private Sub spdList_evtKeyDown(e As System.Windows.Forms.KeyEventArgs) Handles spdList.evtKeyDown

        '関数名　：spdList_evtKeyDown
        '引数　　：KeyEventArgs    e
        '戻り値　：なし

        Try

            ' Outside the edit pattern keys are ignored entirely, including Delete.
            If pro_GmnPtn <> clsEnum.e_gmn_ptn.edit Then      '編集モードではない場合
                ' This returns before the flag is set True, but Finally still sets it False.
                Exit Sub
            End If

            '<<初期処理>>
            'グリッドの更新をする
            spdList.subSetExecFlg(True)

            '<<内部プロパティ設定処理>>
            If spdTani.Visible = True Then  'かつ内部プロパティが表示されている場合

                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False

            End If

            'DELキーが押された場合は、一覧クリア
            If e.KeyCode = Keys.Delete Then
                ' Delete clears the whole list through subListClear. It runs while the exec flag
                ' is True, and Finally resets the flag afterwards even if the clear throws.
                Call subListClear()
            End If

        Catch exThrow As clsShard.ThrowException

            ' The exception's strBiko note is passed through unchanged.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with the key-down handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally
            'グリッドの更新をさせない
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' キーアップイベント
    ''' </summary>
    ''' <param name="e"></param>
    Private Sub spdList_evtKeyUp(e As System.Windows.Forms.KeyEventArgs) Handles spdList.evtKeyUp

        '関数名　：spdList_evtKeyUp
        '引数　　：KeyEventArgs    e
        '戻り値　：なし

        Try

            '<<内部プロパティ設定処理>>
            If spdTani.Visible = True Then  'かつ内部プロパティが表示されている場合

                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False

            End If

        Catch exThrow As clsShard.ThrowException

            ' Key-up only hides the picker, so an error here can only come from that visibility
            ' change; it is shown with its own note.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally
            'グリッドの更新をさせない
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' TopChangeイベント
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    Private Sub spdList_evtTopChange(prm_intRow As Integer) Handles spdList.evtTopChange

        '関数名　：spdList_evtTopChange
        '戻り値　：なし

        Try

            '<<内部プロパティ設定処理>>
            If spdTani.Visible = True Then  'かつ内部プロパティが表示されている場合

                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False

            End If

        Catch exThrow As clsShard.ThrowException

            ' Scrolling the grid vertically hides the picker, which keeps it from staying over a
            ' row that has moved out of place. Errors are shown with their own note.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally
            'グリッドの更新をさせない
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' LeftChangeイベント
    ''' </summary>
    ''' <param name="prm_intCol"></param>
    Private Sub spdList_evtLeftChange(prm_intCol As Integer) Handles spdList.evtLeftChange

        '関数名　：spdList_evtLeftChange
        '戻り値　：なし

        Try

            '<<内部プロパティ設定処理>>
            If spdTani.Visible = True Then  'かつ内部プロパティが表示されている場合

                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False

            End If

        Catch exThrow As clsShard.ThrowException

            ' Horizontal scrolling is handled the same way as vertical scrolling. Errors are shown
            ' with their own note.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally
            'グリッドの更新をさせない
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' Validatingイベント
    ''' </summary>
    ''' <param name="prm_cancel"></param>
    Private Sub spdList_Validating(ByRef prm_cancel As Boolean) Handles spdList.evtValidating

        '関数名　：spdList_Validating
        '戻り値　：なし

        Try

            ' When focus has just moved into spdTani, the picker stays visible so a unit can be
            ' chosen from it. When focus moves to any other control, the picker is hidden.
            ' prm_cancel is never set, so validation is not blocked.
            If ActiveControl.Name = "spdTani" Then       '単位指定用内部プロパティにフォーカスがある場合

            Else
                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False
            End If

        Catch exThrow As clsShard.ThrowException

            ' A ThrowException is shown with its own note.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally
            'グリッドの更新をさせない
            spdList.subSetExecFlg(False)

        End Try

    End Sub


    ''' <summary>
    ''' クリップボードのコピー時のイベント
    ''' </summary>
    ''' <param name="prm_row_cnt">行数</param>
    ''' <param name="prm_col_cnt">列数</param>
    ''' <param name="prm_clip_text">テキスト</param>
    ''' <param name="prm_clip_tag">タグ</param>
    Private Sub spdList_evtClipboardChanged(prm_row_cnt As Integer, prm_col_cnt As Integer, prm_clip_text() As String, prm_clip_tag() As String) Handles spdList.evtClipboardChanged

        ' Nothing is done with the copied range. The only effect of this handler is the exec flag
        ' reset in Finally.
        Try



        Catch exThrow As clsShard.ThrowException

            ' With an empty Try body this path can only be reached through the Finally-free part,
            ' so it mirrors the standard handler shape.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")


        Finally

            'グリッドの更新をさせない
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' クリップボードの貼り付け時のバリデートイベント
    ''' </summary>
    ''' <param name="prm_row">開始行</param>
    ''' <param name="prm_col">開始列</param>
    ''' <param name="prm_row_cnt">行数</param>
    ''' <param name="prm_col_cnt">列数</param>
    ''' <param name="prm_clip_text">テキスト</param>
    ''' <param name="prm_clip_tag">タグ</param>
    ''' <param name="prm_cancel">キャンセル</param>
    Private Sub spdList_evtClipboardPasting(prm_row As Integer, prm_col As Integer, prm_row_cnt As Integer, prm_col_cnt As Integer _
                                            , prm_clip_text() As String, prm_clip_tag() As String _
                                            , ByRef prm_cancel As Boolean) Handles spdList.evtClipboardPasting

        ' Each clipboard entry may hold several tab-separated fields. Only the first field, before
        ' the first tab, is used for both the text and the tag.
        Const cst_kugiri_tab As String = vbTab
        ' Within that first tag field, commas separate the tag items that are counted and then fed
        ' to fncGetTaniInfo.
        Const cst_kugiri_comma As String = ","

        ' Outside the edit pattern, or when nothing was copied, the handler exits and leaves
        ' prm_cancel untouched.
        Try

            ' 初期処理
            ' 貼り付け可能フラグ
            Dim blnPasteSort As Boolean = False

            ' 初期カウント
            Dim intCount As Integer = 0

            ' 初期インデックス
            Dim intIndex As Integer = -1

            ' 初期固有記号配列を準備
            Dim clmn() As String = Nothing

            ' 値チェック用セル数初期値
            Dim intClmnCnt As Integer = 0

            ' 一時対象
            Dim strTempTaisho As String = ""

            ' 対象
            Dim strTaisho As String = ""

            Dim iRowLoop As Integer
            Dim iColLoop As Integer

            ' This check comes before the exec flag is set. Finally still clears the flag on this
            ' early exit.
            If pro_GmnPtn <> clsEnum.e_gmn_ptn.edit Then      '編集モードではない場合

                Exit Sub

            End If

            ' 貼り付け範囲のチェック
            ' 貼り付け値なし場合、処理を抜ける
            If Not (prm_row_cnt <> 0 AndAlso prm_col_cnt <> 0) Then

                ' A paste with zero rows or zero columns has nothing to apply.
                Exit Sub

            End If

            ''処理中のため、利用不可
            spdList.subSetExecFlg(True)

            ' From here on the exec flag is True, so edit-off events are skipped until Finally
            ' clears it. An empty tag array ends the paste with no cell changed.
            If prm_clip_tag.Length = 0 Then

                Exit Sub

            End If

            '値チェック
            '値の範囲に（出荷グループ、出荷種類ID、出荷グループID）が含まれているかチェック
            For iColLoop = 0 To prm_clip_tag.Length - 1

                '貼り付け値なしの場合、抜ける
                If Not (prm_clip_tag(iColLoop) <> "" AndAlso prm_clip_text(iColLoop) <> "") Then

                    ' The scan stops at the first entry whose tag or text is empty. If no earlier
                    ' entry matched the item count, blnPasteSort stays False and nothing is
                    ' pasted.
                    Exit For '処理を抜ける

                End If

                ' 初期化
                clmn = Nothing

                ' フラグタグ項目数分ＳＴｒｉｎｇＳへセット
                clmn = prm_clip_tag(iColLoop).Split(cst_kugiri_tab)(0).Split(cst_kugiri_comma)

                'タグ項目数
                intClmnCnt = pri_TagItemNum_Shn

                '項目数が一致する場合
                If clmn.Length = intClmnCnt Then

                    '貼付け可能
                    blnPasteSort = True

                    '処理を抜ける
                    Exit For

                End If

            Next

            '出荷サイズ_単位列の場合
            If prm_col = spd_List_Col.tani AndAlso blnPasteSort = True Then

                ' Rows run from the start row over the copied row count. For example, prm_row 5
                ' with prm_row_cnt 3 covers rows 5, 6 and 7, and intIndex takes the values 0, 1
                ' and 2, so clipboard entry n goes to row prm_row+n.
                For iRowLoop = prm_row To (prm_row + prm_row_cnt - 1)

                    ' intIndex advances for every row, including existing rows that are skipped,
                    ' so each clipboard entry stays aligned with its own target row.
                    intIndex = intIndex + 1

                    ' Only new rows, whose flagGetId is 0, receive pasted units. Existing rows
                    ' keep their values.
                    If spdList.fncGetValue(iRowLoop, spd_List_Col.flagGetId, True) = 0 Then

                        '貼付値を取得
                        strTempTaisho = prm_clip_text(intIndex).Split(cst_kugiri_tab)(0)

                        ' An empty first text field leaves the row unchanged. For quoted text, the
                        ' value "ab""c" first becomes "ab"c" after doubled quotes are collapsed;
                        ' because it then starts and ends with a quote, it is stripped to ab"c.
                        ' Text that is not enclosed in quotes is written as pasted.
                        If strTempTaisho.Length > 0 Then

                            ' 貼付値のダブルクォーテーション制御
                            strTaisho = strTempTaisho.Replace("""""", """")

                            ' 対象がある場合
                            If Len(strTaisho) > 1 AndAlso strTaisho.Substring(0, 1) = """" _
                            AndAlso strTaisho.Substring(Len(strTaisho) - 1, 1) = """" Then

                                ' 貼付値がダブルクォーテーションで囲まれている場合は抜く
                                strTempTaisho = strTaisho.Substring(1, Len(strTaisho) - 2)

                            End If

                            ' セル値をセット
                            spdList.subSetText(iRowLoop, prm_col, strTempTaisho)
                            ' Tag値をセット
                            spdList.subSetTag(iRowLoop, prm_col, prm_clip_tag(intIndex).Split(cst_kugiri_tab)(0))

                            'タグの列を分割
                            Dim strTagColmns() As String
                            ' The first tag field must split into at least three comma items. A
                            ' shorter tag raises an index error, which the generic Catch shows,
                            ' and rows already written stay pasted.
                            strTagColmns = prm_clip_tag(intIndex).Split(cst_kugiri_tab)(0).Split(cst_kugiri_comma)

                            '単位情報取得
                            Dim strTaniInfo() As String
                            ' Items 0 and 1 must be integer text for CInt, and item 2 is passed as
                            ' a string. Elements 1, 2 and 3 of the result fill the unit,
                            ' unit-total and unit-content columns. The row then has its
                            ' single-unit button hidden and its representative unit cleared, and
                            ' it is marked for update and as edited.
                            strTaniInfo = fncGetTaniInfo(CInt(strTagColmns(0)), CInt(strTagColmns(1)), strTagColmns(2))

                            '単位を表示
                            spdList.subSetText(iRowLoop, spd_List_Col.shnsz_tani, strTaniInfo(1))
                            '単位計を表示
                            spdList.subSetText(iRowLoop, spd_List_Col.shnsz_tani_kei, strTaniInfo(2))
                            '単位内容を表示
                            spdList.subSetText(iRowLoop, spd_List_Col.shnsz_tani_tani, strTaniInfo(3))

                            'ひとつの単位選択ボタンを非表示
                            subHitoriTaniSelect(iRowLoop, spd_List_Col.btn_tani, enumHitoriTaniSelect.FlagOff, "", False, False)

                            '代表単位をリセット
                            spdList.subSetText(iRowLoop, spd_List_Col.daihyoTani, "")

                            'フレックス計算正常区分(更新対象)を設定
                            spdList.subSetValue(iRowLoop, spd_List_Col.flg_update, True)

                            '編集フラグを設定
                            pro_blnEditFlg = True

                        End If

                    End If

                    ' 貼付終了を判定
                    If iRowLoop = spdList.Prp_RowCnt - 1 Then

                        ' Stops once the last grid row has been written, so a paste that runs past
                        ' the end of the grid is cut off there instead of addressing rows that do
                        ' not exist.
                        Exit For ' 処理終了

                    End If

                Next

            End If

        Catch exThrow As clsShard.ThrowException

            ' A ThrowException, for example one from fncGetTaniInfo, is shown with its own note.
            ' Rows pasted before the failure are kept.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions, such as a CInt conversion failure on a tag item, are wrapped with
            ' this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし. prm_cancel is never set, so the grid is not told
            ' to cancel.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally

            'クリップボードの貼り付け処理をさせる
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' クリップボードの貼り付け後のイベント
    ''' </summary>
    ''' <param name="prm_intRow">行</param>
    ''' <param name="prm_intCol">列</param>
    ''' <param name="prm_edit_value">値</param>
    Private Sub spdList_evtPasteChange(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtPasteChange

        ' Locked cells ignore the pasted value completely. This handler has no Try, so any
        ' exception goes back to whoever raised the event.
        If spdList.fncGetCellLock(prm_intRow, prm_intCol) = False Then

            ' The start-edit hook runs first, so the cell is prepared exactly as it would be for a
            ' typed edit.
            subEvtEditModeStarting(prm_intRow, prm_intCol)
            ' The pasted value is written into the cell before the edit-off logic runs.
            spdList.subSetValue(prm_intRow, prm_intCol, prm_edit_value)
            ' The value passed on is read back from the cell rather than taken from
            ' prm_edit_value, so subEvtEditModeOff sees what the grid actually holds. It is called
            ' directly, so the exec-flag check in the edit-off handler does not apply.
            Call subEvtEditModeOff(prm_intRow, prm_intCol, spdList.fncGetValue(prm_intRow, prm_intCol, True), "")

        End If

    End Sub

    ''' <summary>
    ''' チェック全選択クリック時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnChkAllOn_Click(sender As System.Object, e As System.EventArgs) Handles btnChkAllOn.Click

        ' The picker is closed before the check states change, so it is not left over rows whose
        ' check state is changing.
        Try

            ' 単位リスト非表示
            If spdTani.Visible = True Then  'かつ内部プロパティが表示されている場合

                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False

            End If

            ' リストチェックをすべてON
            Call subListChkOnOff(True)

        Catch exThrow As clsShard.ThrowException

            ' A ThrowException from subListChkOnOff is shown with its own note.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with this click handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally

            ' The exec flag is cleared whether or not checking all rows succeeded.
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' チェック全解除クリック時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnChkAllOff_Click(sender As System.Object, e As System.EventArgs) Handles btnChkAllOff.Click

        ' Mirrors the check-all handler, except that it passes False to subListChkOnOff.
        Try

            ' 単位リスト非表示
            If spdTani.Visible = True Then  'かつ内部プロパティが表示されている場合

                '単位指定用内部プロパティを非表示にする
                spdTani.Visible = False

            End If

            ' リストチェックをすべてOFF
            Call subListChkOnOff(False)

        Catch exThrow As clsShard.ThrowException

            ' A ThrowException is shown with its own note.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with this click handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally

            ' The exec flag is cleared after unchecking, even when an error occurred.
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' コピーボタンクリック時のイベント
    ''' （スプレッドの選択範囲を複製するオーバーライド関数を追加すること）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnCopy_Click(sender As System.Object, e As System.EventArgs) Handles btnCopy.Click

        ' Unlike the grid handlers, the three toolbar buttons show no dialog. Errors leave the
        ' Click handler.
        Try

            ' The copy itself is done entirely by subCopyClick.
            subCopyClick()

        Catch exThrow As clsShard.ThrowException

            ' A ThrowException is rethrown as it is, keeping its original class, method and note.
            Throw

        Catch ex As Exception

            ' Any other exception is rethrown wrapped in a ThrowException that carries this
            ' handler's names and an empty note.
            Throw New clsShard.ThrowException(ex.Message _
                                     , ex _
                                     , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                     , Reflection.MethodBase.GetCurrentMethod.Name _
                                     , "")

        End Try

    End Sub

    ''' <summary>
    ''' 貼付ボタンクリック時のイベント
    ''' （スプレッドで選択している範囲に複製を貼り付けるオーバーライド関数を追加すること）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnPaste_Click(sender As System.Object, e As System.EventArgs) Handles btnPaste.Click

        ' Paste follows the same rethrow pattern as copy.
        Try

            ' The paste from the button is done by subPasteClick. It does not go through the
            ' clipboard-pasting event logic in this file unless that routine raises it.
            subPasteClick()

        Catch exThrow As clsShard.ThrowException

            ' A ThrowException is rethrown unchanged.
            Throw

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names and rethrown.
            Throw New clsShard.ThrowException(ex.Message _
                                     , ex _
                                     , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                     , Reflection.MethodBase.GetCurrentMethod.Name _
                                     , "")

        End Try

    End Sub

    ''' <summary>
    ''' クリアボタンクリック時のイベント
    ''' （スプレッドの内容を全削除するオーバーライド関数を追加すること）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click

        ' Clear follows the same rethrow pattern as copy and paste.
        Try

            ' The clearing itself is done by subClearClick. It is separate from the Delete-key
            ' path, which calls subListClear.
            subClearClick()

        Catch exThrow As clsShard.ThrowException

            ' A ThrowException is rethrown unchanged.
            Throw

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names and rethrown.
            Throw New clsShard.ThrowException(ex.Message _
                                     , ex _
                                     , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                     , Reflection.MethodBase.GetCurrentMethod.Name _
                                     , "")

        End Try

    End Sub


#Region "内部プロパティ"

    ''' <summary>
    ''' 内部プロパティ用のフォーカスイベント
    ''' </summary>
    ''' <param name="prm_intRow">行</param>
    ''' <param name="prm_intCol">列</param>
    Private Sub spdTani_evtCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdTani.evtCellClick

        ' A click on a cell of the unit picker is passed on, and prm_cancel is left untouched.
        Try

            ' subEvtTaniListCellClick receives the picker's own row and column, not the main
            ' grid's.
            Call subEvtTaniListCellClick(prm_intRow, prm_intCol)


        Catch exThrow As clsShard.ThrowException

            ' A ThrowException is shown with the note なし rather than its own strBiko.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                       , exThrow.strMethodName _
                                       , pro_strGmnNm _
                                       , exThrow.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                              , ex _
                                              , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                              , Reflection.MethodBase.GetCurrentMethod.Name _
                                              , "")

            ' Shown as an error with the note なし.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        End Try

    End Sub

#End Region


    ''' <summary>
    ''' サイズ出荷グループ指定(0:年月日指定、1:版指定)切り替え時の処理
    ''' </summary>
    ''' <param name="prm_index"></param>
    Private Sub uscSelectSitei_evtCheckedChanged(ByVal prm_index As Integer) Handles uscSelectSitei.evtCheckedChanged

        '関数名　：uscSelectSitei_evtCheckedChanged
        '機能　　：サイズ出荷グループ指定(0:年月日指定、1:版指定)切り替え時の処理
        '引数　　：Integer     prm_index
        '戻り値　：なし

        Try

            ' blnFlg starts False, so any index other than 0 or 1 behaves like index 1.
            Dim blnFlg As Boolean = False

            ' Index 0 enables lblSerch, btnItiran and btnSiteiClear and disables uscSerchText.
            ' Index 1 does the reverse, so only one of the two ways of specifying is usable at a
            ' time.
            Select Case prm_index

                ' Selecting the date option makes blnFlg True.
                Case 0          '「年月日指定」を選択した

                    blnFlg = True

                ' Selecting the version option sets blnFlg to False explicitly, which is the same
                ' as its starting value.
                Case 1          '「版指定」を選択した

                    blnFlg = False

            End Select

            '年月日指定のコントロールの使用可否切り替え
            lblSerch.Enabled = blnFlg
            ' The list button follows the date option.
            btnItiran.Enabled = blnFlg
            ' The clear button follows the date option as well. Only the enabled state changes, so
            ' any value already entered is kept.
            btnSiteiClear.Enabled = blnFlg

            '版指定のコントロールの使用可否切り替え
            uscSerchText.Enabled = Not blnFlg

        Catch exThrow As clsShard.ThrowException

            ' A ThrowException is shown with its own note.
            Call exThrow.subErrMsgDisp(exThrow.strClassName _
                                      , exThrow.strMethodName _
                                      , pro_strGmnNm _
                                      , exThrow.Message _
                                      , MessageBoxIcon.Error _
                                      , exThrow.strBiko)

        Catch ex As Exception

            ' Other exceptions are wrapped with this handler's reflection names.
            Dim exThrow As New clsShard.ThrowException(ex.Message _
                                     , ex _
                                     , Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                     , Reflection.MethodBase.GetCurrentMethod.Name _
                                     , "")

            ' Shown as an error with the note なし. Finally then resets the cursor to the default.
            Call exThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                       , Reflection.MethodBase.GetCurrentMethod.Name _
                                       , pro_strGmnNm _
                                       , ex.Message _
                                       , MessageBoxIcon.Error _
                                       , "なし")

        Finally


            'カーソル制御
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End Try

    End Sub

#End Region

End Class
