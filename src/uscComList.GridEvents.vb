' Connects the FarPoint Spread grid spdList to the control's own events: its mouse, focus, key,
' edit, button, combo and scroll handlers turn Spread event data into row and column numbers and
' raise evt* events for the host form. Before raising anything, several handlers move the active
' cell so that it never lands left of pri_edit_start_col_no. State is shared across handlers.
' While pri_blnExecFlg is True, EditChange, MouseMove and LeaveCell do nothing. MouseDown stores
' the pressed cell for drag tracking, and MouseUp and LostFocus clear it. The constructor starts
' the grid with no rows or columns and with the focus line hidden.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class uscComList
    Inherits uscBaseOrgPnl

#Region "イベント定義"
    '***************************************************************************
    '*
    '*  機能    : (イベント定義)
    '*
    '*  機能説明:
    '*
    '*  備  考  : 
    '*
    '***************************************************************************

#Region "マウス関連"

    ' マウスUpイベント定義
    ' e_row        : UP行
    ' e_col        : UP列
    Public Event evtMouseUp As evtMouseUpEventHandler

    ' マウスドラグイベント定義
    ' e_Click_row  : Click行
    ' e_Click_col  : Click列
    ' e_MouseUp_Row       : UP行
    ' e_MouseUp_Col       : UP列
    Public Event evtMouseDrag As evtMouseDragEventHandler

    ' 右クリックConMenuイベント定義
    ' e_row        : 行
    ' e_col        : 列
    Public Event evtConMenuSelect As evtConMenuSelectEventHandler

#End Region

#Region "フォーカス関連"

    ' EnterCellイベント定義
    ' e_row        : Enter行
    ' e_col        : Enter列
    Public Event evtEnterCell As evtEnterCellEventHandler

    ' GotFocusイベント定義
    Public Event evtGotFocus As evtGotFocusEventHandler

    ' LostFocusイベント定義
    Public Event evtLostFocus As evtLostFocusEventHandler

#End Region

#Region "キー関連"

    ' キー押下イベント定義 (PreviewKeyDown -> KeyDownイベント発生)
    ' e_key    : key情報
    ' e_after  : アフター・セル移動OK
    Public Event evtKeyDown As evtKeyDownEventHandler

    ' キー押下制御用 (KeyDown -> PreviewKeyDownイベント発生) PreviewKeyは使用しない。
    ' e_key    : key情報
    ' e_after  : 制御解除
    ' Prp_doOtherCtrl = False と連動
    Public Event evtKeyDownBefore As evtKeyDownBeforeEventHandler

    ' キー解放イベント定義
    ' e_key    : key情報
    Public Event evtKeyUp As evtKeyUpEventHandler
#End Region

#Region "クリップボード関連"

    '内容貼付イベント定義
    ' e_NewContent       : 変更した内容
    ' e_Content          : 貼付する内容
    ' e_cancel           : キャンセル
    Public Event evtPasteChange As evtPasteChangeEventHandler

    ' クリップボード貼付前処理イベント定義
    ' e_sender        : sender
    ' e_cancel        : キャンセル
    ' e_range         :  貼り付け範囲
    ' e_type          :  クリップボードのタイプ
    ' 戻り値          :  True のときキャンセル
    Public Event evtClipboardPasting As evtClipboardPastingEventHandler

    ' クリップボード貼付後処理イベント定義
    ' e_sender        : sender
    ' e_cancel        : キャンセル
    ' e_range         :  貼り付け範囲
    ' e_type          :  クリップボードのタイプ
    Public Event evtClipboardPasted As evtClipboardPastedEventHandler

    ' Undo・Redo実行後のリスト再構築イベント定義
    ' e_objWk      : 複写処理に発生しリストから選択された複数行オブジェクト
    Public Event evtUndoSeqAdd As evtUndoSeqAddEventHandler

    ' クリップボード複写後イベント定義
    Public Event evtClipboardChanged As evtClipboardChangedEventHandler

    ' 列幅変更イベント定義
    Public Event evtColumnWidthChanged As evtColumnWidthChangedEventHandler

#End Region

    ' テキスト内容イベント定義
    ' e_lMouseX    : MouseX座標
    ' e_lMouseY    : MouseY座標
    ' e_s_text     : 表示情報
    Public Event evtTextTipFetch As evtTextTipFetchEventHandler

#End Region '******************** イベント定義 END *******************

#Region "変数定義"

    ''' <summary>
    ''' Starts at -1, which is one before the first valid position 0.
    ''' </summary>
    Private pri_UndoActiveIdx As Integer = -1                               ' Undo・Redoの位置 (0～)
    Private pri_UndoMaxCnt As Integer = 0                                   ' Undo・Redoの配列数
    ''' <summary>
    ''' While True, the EditChange, MouseMove and LeaveCell handlers here return without raising
    ''' events or writing to the model.
    ''' </summary>
    Private pri_blnExecFlg As Boolean = False                               ' 処理中 True:処理中 False:終了
    Private pri_LastColWidth As Double = 0                                  ' 最後の列幅
    ''' <summary>
    ''' When True, hovering over a row makes it the active row and selects the whole row.
    ''' </summary>
    Private pri_blnMouseMove As Boolean = False                             ' マウスフラグ
    ''' <summary>
    ''' When True, every mouse move raises evtMouseMoveEx with the cell under the pointer, even when
    ''' the pointer is over frozen columns.
    ''' </summary>
    Private pri_blnMouseMoveEvent As Boolean = False                        ' Mouse Move
    ''' <summary>
    ''' Set by MouseDown and cleared by MouseUp or LostFocus; while it is set, MouseMove reports
    ''' drags from pri_MouseClickRow/pri_MouseClickCol.
    ''' </summary>
    Private pri_blnMouseDrag As Boolean = False                             ' マウスDrag
    ''' <summary>
    ''' MouseUp and LostFocus set both of these to -1, so a stale origin does not survive the end of
    ''' a press.
    ''' </summary>
    Private pri_MouseClickCol As Integer = 0                                ' MouseClick列
    Private pri_MouseClickRow As Integer = 0                                ' MouseClick行
    Private pri_blnCurrentRowColorSet As Boolean = False                    ' カレント行の背景色設定済

    Private intImeColCnt As Integer = 0                                     '指定列の全列を集計済違い対応
    Private clrWakuColor As Color = Color.Gray                              ' 枠の背景色
    Private pri_delkey_kahi As Boolean = True                               ' delete key可否  true:可能 false:不可能
    Private pri_delkey_hidden_cell As Boolean = False                        ' delete key実行時 隠し列も削除するか否か
    Private pri_cp_paste_hidden_cell As Boolean = False                      ' copy/paste 隠し列も対象とするか
    Private pri_paste_kahi As Boolean = True                                ' ペースト 可不可能区分
    Private pri_paste_flg As Boolean = False                                ' Pasteは複写操作中を表す。
    Private pri_FocusLineVisibleInit As Boolean = True
    Private pri_FocusLineVisibleLost As Boolean = False                     'FocusLine表示vs非表示
    Private pri_owner_copy_flg As Boolean = False                           ' copyされた場所を特定するフラグ
    Private pri_cp_hidden_row_cnt As Integer = 0                            ' 非表示のコピーを完全に含めるかを指定

    Private pri_no_change_rise_event_edit_mode_off As Boolean = False       ' true case, disable editchange event.
    ''' <summary>
    ''' When False, clicks on the column header are cancelled and only clear the selection; when
    ''' True, a left click or double click is reported with row -1.
    ''' </summary>
    Private pri_header_row_click As Boolean = False                         ' マウス・クリック許可(列見出し行) True:処理 False:処理無
    ''' <summary>
    ''' Only values above 0 take effect, so -1 and 0 both turn the redirect off; with it on,
    ''' clicking, double clicking or entering a column left of this one moves the active cell to
    ''' this column.
    ''' </summary>
    Private pri_edit_start_col_no As Integer = -1                           ' F13 copy/past実行時 先頭の編集可能列
    ''' <summary>
    ''' -1 means the last column; EnterCell uses this when no visible row is left to move into.
    ''' </summary>
    Private pri_edit_end_col_no As Integer = -1                             ' F13 copy/past実行時 指定された末尾列
    ''' <summary>
    ''' When set, EnterCell starts its search for a visible row at the row after this one.
    ''' </summary>
    Private pri_span_row_no As Integer = -1                                 ' 結合行-1(0開始)を記録。
                                                                            ' SetArray後にセット。
    '
    Public enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
    Public clrLockForeColor As Color = clsShard.fncGetColor(clsEnum.e_color.list_lock)      ' ロック時の固定色
    Public clrHeadBackColor As Color = clsShard.fncGetColor(clsEnum.e_color.list_head)      ' 見出し色
    Public clrAltBackColor As Color = Color.AliceBlue                                       ' 交互の行色

#End Region 'end of 変数定義

#Region "コンストラクタ"

    ''' <summary>
    ''' Leaves the grid empty and fixed in size until columns and rows are set up later; the focus
    ''' line appears only when the grid gets focus.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Prp_TimerInterval = 0
        ' With zero rows and columns the grid shows nothing until the sheet is built; turning off
        ' default Resizable stops users from dragging row or column borders.
        spdList_Sheet1.RowCount = 0
        spdList_Sheet1.ColumnCount = 0
        spdList_Sheet1.Columns.Default.Resizable = False
        spdList_Sheet1.Rows.Default.Resizable = False
        ' The focus line starts hidden and is shown by GotFocus only while
        ' pri_FocusLineVisibleInit is True.
        subSetFocusLine(False, 2)
        spdList.Font = New Font(spdList.Font.Name, 11.0F)

        ' A single renderer object draws both scroll bars, so its silver track colour applies to
        ' both.
        Dim objRenderer As New EnhancedScrollBarRenderer()
        ' The horizontal bar is limited to the line arrows and the thumb.
        spdList.HorizontalScrollBar.Buttons = New FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        spdList.HorizontalScrollBar.Name = ""
        objRenderer.TrackBarBackgroundColor = Color.Silver
        spdList.HorizontalScrollBar.Renderer = objRenderer
        spdList.VerticalScrollBar.Renderer = objRenderer
        spdList.AllowUserZoom = False
    End Sub

#End Region

#Region "スプレッド イベント処理"

    ''' <summary>
    ''' Clicks left of the editable start column are cancelled and moved to that column; header
    ''' clicks are cancelled; right clicks open the context menu; all other clicks raise
    ''' evtCellClick.
    ''' </summary>
    Private Sub spdList_CellClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles spdList.CellClick
        Dim objSel() As Model.CellRange

        If pri_edit_start_col_no > 0 Then
            If e.Column < pri_edit_start_col_no Then
                subSetActiveCell(e.Row, pri_edit_start_col_no, clsEnum.e_focus_set.fcs_none)
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Cancelling stops Spread from selecting the column, and the selection is cleared as well.
        If e.ColumnHeader Then
            e.Cancel = True
            subClearSelection()
            If pri_header_row_click Then
                If e.Button = MouseButtons.Left Then
                    RaiseEvent evtCellClick(-1, e.Column, e.Cancel)
                End If
            End If
        Else
            ' A right click keeps the current selection only when the clicked cell is inside the
            ' first range. For example, a range at row 3, column 2 with 2 rows and 3 columns
            ' covers rows 3–4 and columns 2–4, so a right click at (5,3) clears it. When the
            ' range's Column is -1 (whole rows), only the row test applies.
            If e.Button = MouseButtons.Right Then
                objSel = spdList_Sheet1.GetSelections()
                If objSel.Length > 0 AndAlso (objSel(0).ColumnCount > 0 Or objSel(0).RowCount > 0) Then
                    If (objSel(0).Column >= 0 AndAlso (e.Column < objSel(0).Column OrElse e.Column > objSel(0).Column + objSel(0).ColumnCount - 1)) OrElse _
                       e.Row < objSel(0).Row OrElse e.Row > objSel(0).Row + objSel(0).RowCount - 1 Then
                        subClearSelection()
                    End If
                End If
                spdList.ActiveSheet.SetActiveCell(e.Row, e.Column, False)
                RaiseEvent evtCellRightClick(e.Row, e.Column)
                ' The menu opens at the click point, and only if a context menu has been assigned.
                If Not IsNothing(objContextMenu) Then
                    objContextMenu.Show(spdList, e.X, e.Y)
                End If
            Else
                RaiseEvent evtCellClick(e.Row, e.Column, e.Cancel)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike CellClick, this handler does not exit after moving the cell left of the editable
    ''' start, so evtCellDoubleClick is still raised with the original column and Cancel set to
    ''' True.
    ''' </summary>
    Private Sub spdList_CellDoubleClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles spdList.CellDoubleClick
        Dim intRow As Integer

        If pri_edit_start_col_no > 0 Then
            If e.Column < pri_edit_start_col_no Then
                subSetActiveCell(e.Row, pri_edit_start_col_no, clsEnum.e_focus_set.fcs_none)
                e.Cancel = True
            End If
        End If

        intRow = e.Row
        ' A header double click becomes row -1 when header clicks are allowed; otherwise it is
        ' cancelled and the selection is cleared.
        If e.ColumnHeader Then
            If pri_header_row_click Then
                intRow = -1
            Else
                subClearSelection()
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' A right-button double click raises nothing.
        If e.Button = MouseButtons.Right Then
        Else
            RaiseEvent evtCellDoubleClick(intRow, e.Column, e.Cancel)
        End If
    End Sub

    ''' <summary>
    ''' Limits each keystroke in a text cell to the cell's MaxLength measured in bytes. For example,
    ''' with MaxLength 10 and text of 9 bytes, typing one full-width character gives 11 bytes, so
    ''' the text reverts to fncGetText's value and the caret moves back one place. Text that fits is
    ''' written to pri_Model at once, so the model follows every keystroke.
    ''' </summary>
    Public Sub spdList_EditChange(ByVal sender As Object, ByVal e As EditorNotifyEventArgs) Handles spdList.EditChange
        Dim intSelStart As Integer
        Dim strNewText As String
        Dim strOldText As String
        Dim objTextType As TextCellType

        If pri_blnExecFlg Then
        Else
            If TypeOf e.View.GetSheetView().GetCellType(e.Row, e.Column) Is TextCellType Then
                objTextType = CType(e.View.GetSheetView().GetCellType(e.Row, e.Column), TextCellType)
                strOldText = fncGetText(e.Row, e.Column, True)
                intSelStart = CType(e.EditingControl, GeneralEditor).SelectionStart
                strNewText = e.EditingControl.Text
                If enc.GetByteCount(strNewText) > objTextType.MaxLength Then
                    e.EditingControl.Text = strOldText
                    If intSelStart > 0 Then
                        CType(e.EditingControl, GeneralEditor).SelectionStart = intSelStart - 1
                    End If
                Else
                    CType(e.EditingControl, GeneralEditor).SelectionLength = 0
                    pri_Model.SetValue(e.Row, e.Column, strNewText)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Three independent blocks, each switched on by its own flag: drag reporting, hover row
    ''' tracking, and cell reporting.
    ''' </summary>
    Private Sub spdList_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles spdList.MouseMove
        Dim objDragCell As Model.CellRange
        Dim objMoveCell As Model.CellRange
        Dim rctCell As Rectangle
        Dim intCol As Integer
        Dim intRow As Integer
        Dim objCell As Model.CellRange
        Dim blnHeader As Boolean
        Dim intY As Integer
        Dim i As Integer
        Dim intTopRow As Integer
        Dim j As Integer

        If pri_blnExecFlg Then
        Else
            If pri_blnMouseDrag Then
                objDragCell = spdList.GetCellFromPixel(0, 0, e.X, e.Y)
                ' Fires again on every move while the pointer is over a cell other than the one
                ' pressed, so listeners receive repeated drag events.
                If Not (pri_MouseClickRow = objDragCell.Row AndAlso pri_MouseClickCol = objDragCell.Column) Then
                    RaiseEvent evtMouseDrag(pri_MouseClickRow, pri_MouseClickCol, objDragCell.Row, objDragCell.Column)
                End If
            End If

            If pri_blnMouseMove Then
                objMoveCell = spdList.GetCellFromPixel(0, 0, e.X, e.Y)
                ' All -1 means the pointer is not over a data cell, for example over the row
                ' header; the lookup is retried at the X of the first unfrozen column in the top
                ' row, keeping the same Y, so the row is still found.
                If objMoveCell.Column = -1 AndAlso objMoveCell.Row = -1 AndAlso objMoveCell.ColumnCount = -1 AndAlso objMoveCell.RowCount = -1 Then
                    rctCell = fncGetCellRectangle(fncGetTopRow(), spdList_Sheet1.FrozenColumnCount)
                    objMoveCell = spdList.GetCellFromPixel(0, 0, rctCell.X, e.Y)
                End If
                If objMoveCell.Row >= 0 Then
                    ' Only a change of row moves the active cell, selects the whole row (column
                    ' -1, count -1) and raises evtMouseMove, so staying on one row raises nothing
                    ' new.
                    If spdList_Sheet1.ActiveRowIndex <> objMoveCell.Row Then
                        spdList_Sheet1.ActiveRowIndex = objMoveCell.Row
                        spdList_Sheet1.ActiveColumnIndex = objMoveCell.Column
                        spdList_Sheet1.AddSelection(objMoveCell.Row, -1, 1, -1)
                        RaiseEvent evtMouseMove(objMoveCell.Row)
                    End If
                End If
            End If

            If pri_blnMouseMoveEvent Then
                objCell = spdList.GetCellFromPixel(0, 0, e.X, e.Y)
                intRow = GetRowIndexFromY(spdList_Sheet1, e.Y)
                intCol = GetColumnIndexFromX(spdList_Sheet1, e.X)
                ' Over frozen columns the pixel lookup can miss, so the row is worked out from
                ' heights. Header heights are added first; if Y falls within the header, the row
                ' from GetRowIndexFromY is kept. Otherwise visible row heights are added from the
                ' top row. Example: a 20px header and 18px rows from top row 5, with Y=50, give 38
                ' and then 56, so row 6. Hidden rows add no height.
                If objCell.Row = -1 AndAlso objCell.Column = -1 Then
                    objCell = GetCellFromXY(spdList.ActiveSheet, e)
                    If objCell.Column >= 0 AndAlso objCell.Column < spdList_Sheet1.FrozenColumnCount Then
                        blnHeader = False
                        intY = 0
                        For i = 0 To spdList_Sheet1.ColumnHeader.RowCount - 1
                            intY += Convert.ToInt32(spdList_Sheet1.ColumnHeader.Rows(i).Height)
                            If e.Y < intY Then
                                blnHeader = True
                                Exit For
                            End If
                        Next
                        If Not blnHeader Then
                            intTopRow = fncGetTopRow()
                            For j = intTopRow To spdList_Sheet1.RowCount - 1
                                If spdList_Sheet1.GetRowVisible(j) Then
                                    intY += Convert.ToInt32(spdList_Sheet1.Rows(j).Height)
                                End If
                                If e.Y < intY Then
                                    intRow = j
                                    Exit For
                                End If
                            Next
                        End If
                        objCell = New Model.CellRange(intRow, intCol, 1, 1)
                    End If
                End If
                RaiseEvent evtMouseMoveEx(objCell.Row, objCell.Column)
            End If
        End If
    End Sub

    Private Sub spdList_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles spdList.MouseDown
        Dim objCell As Model.CellRange = spdList.GetCellFromPixel(0, 0, e.X, e.Y)

        ' If either index is -1, the cell comes from GetCellFromXY instead, so header or edge
        ' presses still report a position.
        If objCell.Row = -1 Or objCell.Column = -1 Then
            objCell = GetCellFromXY(spdList.ActiveSheet, e)
        End If
        RaiseEvent evtMouseClick(objCell.Row, objCell.Column, e.X, e.Y)
        ' The pressed cell is kept as the drag origin that MouseMove compares against.
        pri_blnMouseDrag = True
        pri_MouseClickCol = objCell.Column
        pri_MouseClickRow = objCell.Row
    End Sub

    Private Sub spdList_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles spdList.MouseUp
        Dim objCell As Model.CellRange = spdList.GetCellFromPixel(0, 0, e.X, e.Y)

        If objCell.Row = -1 Or objCell.Column = -1 Then
            objCell = GetCellFromXY(spdList.ActiveSheet, e)
        End If
        RaiseEvent evtMouseUp(objCell.Row, objCell.Column, e.X, e.Y)
        ' The drag ends here, and -1 marks that there is no origin.
        pri_blnMouseDrag = False
        pri_MouseClickCol = -1
        pri_MouseClickRow = -1
    End Sub

    ''' <summary>
    ''' Moves entry into protected columns on to the editable start, then caches the cell type and
    ''' sets the IME mode for the cell that ends up active.
    ''' </summary>
    Private Sub spdList_EnterCell(ByVal sender As Object, ByVal e As EnterCellEventArgs) Handles spdList.EnterCell
        Dim blnLock As Boolean
        Dim intCol As Integer = e.Column
        Dim intRow As Integer = e.Row
        Dim blnFound As Boolean
        Dim i As Integer
        Dim objSpan As Model.CellRange
        Dim intEndCol As Integer
        Dim intSpanCol As Integer

        If pri_edit_start_col_no > 0 Then
            If intCol < pri_edit_start_col_no Then
                ' The search for a visible row starts after the span row when one is recorded;
                ' otherwise it starts at the entered row.
                intRow = If(pri_span_row_no >= 0, pri_span_row_no + 1, intRow)
                blnFound = False
                For i = intRow To Prp_RowCnt - 1
                    If fncGetRowVisible(i) Then
                        intRow = i
                        blnFound = True
                        Exit For
                    End If
                Next
                intCol = pri_edit_start_col_no
                If blnFound Then
                    subSetActiveCell(intRow, intCol, clsEnum.e_focus_set.fcs_none)
                    subSetLeftCol(intCol)
                Else
                    objSpan = spdList_Sheet1.GetSpanCell(intRow - 1, Prp_ColCnt - 1)
                    intSpanCol = If(IsNothing(objSpan), 0, objSpan.ColumnCount)
                    intEndCol = If(pri_edit_end_col_no = -1, Prp_ColCnt - 1, pri_edit_end_col_no)
                    intRow = intRow - 1
                    intCol = intEndCol - If(intSpanCol = 0, 0, intSpanCol - 1)
                    Me.subSetActiveCell(intRow, intCol, clsEnum.e_focus_set.fcs_none)
                End If
            End If
        End If

        ' Uses the possibly redirected row and column; the number cell type is kept only for
        ' numeric cells.
        pri_CellType = fncGetCellType(intRow, intCol)
        If pri_CellType = clsEnum.e_spd_cell_typ.num Then
            pri_CellTypeNum = CType(spdList_Sheet1.GetCellType(intRow, intCol), NumberCellType)
        End If

        ' An unlocked cell uses its column's IME mode, but any mode other than On is then replaced
        ' by Disable; locked cells always get Disable.
        blnLock = fncGetCellLock(intRow, intCol)
        If Not blnLock Then
            subSetImeMode(col_ime_mode(intCol))
            If col_ime_mode(intCol) <> ImeMode.On Then
                subSetImeMode(ImeMode.Disable)
            End If
        Else
            subSetImeMode(ImeMode.Disable)
        End If

        RaiseEvent evtEnterCell(intRow, intCol)
    End Sub

    Private Sub spdList_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles spdList.GotFocus
        If pri_FocusLineVisibleInit Then
            subSetFocusLine(True, 2)
        End If
        RaiseEvent evtGotFocus()
    End Sub

    Private Sub spdList_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles spdList.LostFocus
        ' With pri_FocusLineVisibleLost True the focus line stays visible (second argument 1)
        ' after focus leaves; otherwise it is hidden as in the constructor.
        If pri_FocusLineVisibleLost Then
            subSetFocusLine(True, 1)
        Else
            subSetFocusLine(False, 2)
        End If
        RaiseEvent evtLostFocus()
        ' The drag state is reset because a MouseUp may never arrive once focus has moved away.
        pri_blnMouseDrag = False
        pri_MouseClickCol = -1
        pri_MouseClickRow = -1
    End Sub

    ' キー押下: evtKeyDownBefore (制御用) の後に evtKeyDown を発生させる。
    ' evtKeyDownBefore で e.Handled = True にすると、グリッドの処理と evtKeyDown は行わない。
    Private Sub spdList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles spdList.KeyDown
        RaiseEvent evtKeyDownBefore(e)
        If Not e.Handled Then RaiseEvent evtKeyDown(e)
    End Sub

    Private Sub spdList_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles spdList.KeyUp
        RaiseEvent evtKeyUp(e)
    End Sub

    Private Sub spdList_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles spdList.Validating
        Dim blnCancel As Boolean = False
        Dim objActive As Object

        ' An open cell edit is committed first: focus briefly returns to the grid so
        ' StopCellEditing can apply, and then goes back to the control that was active.
        If fncGetEditMode() Then
            objActive = Me.ParentForm.ActiveControl
            spdList.Focus()
            spdList.StopCellEditing()
            objActive.Focus()
        End If

        ' blnCancel starts False; if a listener sets it True, validation is cancelled and focus
        ' stays on the grid.
        RaiseEvent evtValidating(blnCancel)
        If blnCancel Then
            e.Cancel = True
        End If
    End Sub

    Private Sub spdList_LeaveCell(ByVal sender As Object, ByVal e As LeaveCellEventArgs) Handles spdList.LeaveCell
        If pri_blnExecFlg Then
        Else
            ' Listeners may cancel the move through e.Cancel; the active row colour moves from the
            ' old row to the new one only when the move goes ahead.
            RaiseEvent evtLeaveCell(e.Row, e.Column, e.NewRow, e.NewColumn, e.Cancel)
            If Not e.Cancel Then
                subSetActiveRowColor(e.Row, e.NewRow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tells button cells apart from check box cells, reports the cell value converted to Boolean,
    ''' and then ends cell editing.
    ''' </summary>
    Private Sub spdList_ButtonClicked(ByVal sender As Object, ByVal e As EditorNotifyEventArgs) Handles spdList.ButtonClicked
        Dim typCell As clsEnum.e_spd_cell_type
        Dim objValue As Object

        If TypeOf spdList_Sheet1.GetCellType(e.Row, e.Column) Is ButtonCellType Then
            typCell = clsEnum.e_spd_cell_type.btn
        Else
            If TypeOf spdList_Sheet1.GetCellType(e.Row, e.Column) Is CheckBoxCellType Then
                typCell = clsEnum.e_spd_cell_type.chk_box
            End If
        End If

        objValue = spdList_Sheet1.Cells(e.Row, e.Column).Value
        RaiseEvent evtButtonClicked(e.Row, e.Column, typCell, CBool(objValue))
        subSetCellEditing(False, False)
    End Sub

    Private Sub spdList_ComboSelChange(ByVal sender As Object, ByVal e As EditorNotifyEventArgs) Handles spdList.ComboSelChange
        Dim objEditor As MultiColumnEditor
        Dim intIdx As Integer

        ' For a multi-column combo, the index is the active row of its dropdown sheet; it is
        ' stored with subSetTag and editing continues. A plain combo reports SelectedIndex and
        ' ends editing at once.
        If TypeOf spdList_Sheet1.GetCellType(e.Row, e.Column) Is MultiColumnComboBoxCellType Then
            objEditor = CType(e.EditingControl, MultiColumnEditor)
            intIdx = CType(objEditor.SubEditor, FpSpread).ActiveSheet.ActiveRowIndex
            RaiseEvent evtComboSelChange(e.Row, e.Column, intIdx)
            subSetTag(e.Row, e.Column, intIdx)
        Else
            RaiseEvent evtComboSelChange(e.Row, e.Column, CType(spdList.EditingControl, FpCombo).SelectedIndex)
            spdList.StopCellEditing()
        End If
    End Sub

    ''' <summary>
    ''' Reports the new top visible row after a vertical scroll.
    ''' </summary>
    Private Sub spdList_TopChange(ByVal sender As Object, ByVal e As TopChangeEventArgs) Handles spdList.TopChange
        RaiseEvent evtTopChange(e.NewTop)
    End Sub

#End Region

End Class
