' Forwards the spreadsheet control's scroll, clipboard, column-width, data-model and edit-mode
' events as this control's own events, and vets pasted and edited values on the way. On paste,
' spdList_ClipboardPasting reads the clipboard and works out how many times the copied block fits
' the selection. It writes every repeat after the first itself, skipping hidden rows when
' pri_cp_paste_hidden_cell is set, then checks the first block. If that check passes it sets
' pri_paste_flg, so spdList_ModelChanged checks each cell the control's own paste writes until
' spdList_ClipboardPasted clears the flag. pri_blnExecFlg serves as a busy guard: while it is set,
' the model, edit-start and edit-off handlers skip their work. EditModeOn records the starting
' value and EditModeOff compares against it to choose which events to raise.
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Partial Public Class uscComList
    Inherits uscBaseOrgPnl

    ''' <summary>
    ''' Passes only the new leftmost column index on to listeners.
    ''' </summary>
    Private Sub spdList_LeftChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeftChangeEventArgs) Handles spdList.LeftChange
        RaiseEvent evtLeftChange(e.NewLeft)
    End Sub

    ''' <summary>
    ''' Runs before the control's own paste: it writes the extra repeats of the copied block over a
    ''' larger selection, then either cancels the paste through e.Handled or lets it go ahead with
    ''' pri_paste_flg set.
    ''' </summary>
    Private Sub spdList_ClipboardPasting(ByVal sender As Object, ByVal e As ClipboardPastingEventArgs) Handles spdList.ClipboardPasting
        Dim i_row_cnt As Integer
        Dim i_col_cnt As Integer
        Dim i_a_row As Integer
        Dim i_a_col As Integer
        Dim join_cell_range As CellInfoRange
        Dim buf_paste_text() As String
        Dim buf_paste_tag() As String
        Dim cp_row_cnt As Integer
        Dim cp_col_cnt As Integer
        Dim cell_typ As clsEnum.e_spd_cell_typ

        Dim i_ctr As Integer
        Dim m_row As Integer
        Dim m_col As Integer
        Dim locl_10_cp_row_cnt As Integer

        Dim shift10_sakugen As Integer
        Dim validator_flg As Boolean

        Dim r_cp_tsv_z_value() As String
        Dim hidden_add_ctr As Integer
        Dim c_cp_tsv_z_value(,) As Object
        Dim c_cp_tsv_z_tag(,) As Object
        Dim z_cnt As Integer

        Dim eb_z_row_cnt As Integer
        Dim paste_eb_row_cnt As Integer
        Dim i_eb As Integer

        Dim single_byte_cnt As Integer

        Dim nume As Double

        Dim tmp_ctr As Integer

        Dim validator_cancel As Boolean

        ' When pri_paste_kahi is False nothing is checked or repeated here and pri_paste_flg stays
        ' unset, so the control pastes unchecked.
        If pri_paste_kahi Then

            join_cell_range = Nothing
            'ActiveRowIndex,ActiveColumnIndex取得
            i_a_row = spdList.ActiveSheet.ActiveRowIndex
            i_a_col = spdList.ActiveSheet.ActiveColumnIndex

            'クリップボード実行フラグ
            validator_flg = False
            buf_paste_text = Nothing
            buf_paste_tag = Nothing

            ' Fills the copied cell range, the per-row tab-separated text and tag lines, and the
            ' copied row and column counts.
            Me.subSetClipborad(join_cell_range, buf_paste_text, buf_paste_tag, cp_row_cnt, cp_col_cnt)

            pri_selection = fncGetSelection()

            ' Repeat counts start at 1 and only grow when the selection is larger than the copied
            ' block; integer division drops any partial repeat, so 7 selected rows over 3 copied
            ' rows gives 7 \ 3 = 2 repeats and the seventh row stays untouched.
            i_row_cnt = 1
            i_col_cnt = 1
            If Not IsNothing(pri_selection) Then
                '①行がCP行数を超える場合に選択行数が取得される(最終行切り捨て)
                If pri_cp_paste_hidden_cell = True Then
                    ' In hidden-row mode the test counts the hidden rows, but the repeat count
                    ' divides the displayed row count, so 9 visible rows over 3 copied rows gives
                    ' 3 repeats.
                    If pri_selection(0).row_cnt > cp_row_cnt + pri_cp_hidden_row_cnt Then
                        '表示上の行数をデータ行数で割ることにより切り捨て商を実現
                        i_row_cnt = pri_selection(0).disp_row_cnt \ cp_row_cnt
                    End If
                Else
                    If pri_selection(0).row_cnt > cp_row_cnt Then
                        '②選択行数 \ 貼付_行数で切り捨て商を築く
                        i_row_cnt = pri_selection(0).row_cnt \ cp_row_cnt
                    End If
                End If

                'コピー列制御
                If pri_selection(0).col_cnt > cp_col_cnt Then
                    i_col_cnt = pri_selection(0).col_cnt \ cp_col_cnt
                End If
            End If

            ' Only a starting value; each branch below re-reads the type of the cell it is about
            ' to write.
            cell_typ = Me.fncGetCellType(i_a_row, i_a_col)
            single_byte_cnt = 0
            Dim single_reg As Text.RegularExpressions.Regex
            ' Matches any character in the Unicode half-width katakana block, which IME-disabled
            ' text cells refuse.
            single_reg = New Text.RegularExpressions.Regex("[\uFF61-\uFF9F]")

            'クリップボードまでの行数を繰り返し
            '貼り付け先スタート行
            m_row = pri_selection(0).row_no
            ' Repeats are laid out from the top-left of the first selection range, not from the
            ' active cell.
            m_col = pri_selection(0).col_no

            validator_cancel = False
            Dim paste_hidden_flg As Boolean = False

            'ハイドン件数
            hidden_add_ctr = 0
            locl_10_cp_row_cnt = 0
            c_cp_tsv_z_value = Nothing
            c_cp_tsv_z_tag = Nothing
            paste_eb_row_cnt = 0
            shift10_sakugen = 0
            ' Hidden-row mode splits every text and tag line into a row-by-column grid once, so
            ' each text and tag line must hold at least cp_col_cnt tab-separated fields.
            If pri_cp_paste_hidden_cell = True Then
                ReDim c_cp_tsv_z_value(cp_row_cnt - 1, cp_col_cnt - 1)
                ReDim c_cp_tsv_z_tag(cp_row_cnt - 1, cp_col_cnt - 1)
                For z_cnt = 0 To cp_row_cnt - 1
                    For i_eb = 0 To cp_col_cnt - 1
                        c_cp_tsv_z_value(z_cnt, i_eb) = buf_paste_text(z_cnt).Split(Microsoft.VisualBasic.vbTab)(i_eb)
                        c_cp_tsv_z_tag(z_cnt, i_eb) = buf_paste_tag(z_cnt).Split(Microsoft.VisualBasic.vbTab)(i_eb)
                    Next
                Next
            End If

            If pri_cp_paste_hidden_cell = True Then
                ' Starts as the last row of the first block with no hidden rows counted; for
                ' example, active row 5 with 3 copied rows gives 7. It grows as hidden rows are
                ' skipped or later rows are written, and later sets the selection height.
                shift10_sakugen = i_a_row + cp_row_cnt - 1
            End If

            For i_row = 0 To i_row_cnt - 1
                If pri_cp_paste_hidden_cell = True Then
                    ' Each repeat starts cp_row_cnt plus pri_cp_hidden_row_cnt rows further down,
                    ' plus the hidden rows already skipped, so blocks do not overlap rows that
                    ' were jumped over.
                    i_a_row = m_row + ((cp_row_cnt + pri_cp_hidden_row_cnt) * i_row) + hidden_add_ctr
                Else
                    ' Without hidden-row handling, blocks stack directly: m_row 10, 3 copied rows
                    ' and i_row 2 give a start row of 16.
                    i_a_row = m_row + (i_row * cp_row_cnt)
                End If

                'クリップボードまでの列数を繰り返し
                For i_col = 0 To i_col_cnt - 1

                    ' Column repeats stack the same way: m_col 4, 2 copied columns and i_col 1
                    ' give column 6.
                    i_a_col = m_col + (i_col * cp_col_cnt)

                    'イベントCallで処理拡張
                    RaiseEvent evtClipboardPasting(i_a_row, i_a_col, cp_row_cnt, cp_col_cnt, buf_paste_text, buf_paste_tag, validator_flg)

                    If validator_flg = True Then
                        e.Handled = True
                        Exit Sub
                    End If

                    If pri_cp_paste_hidden_cell = True Then
                        ' The first block, at repeat 0,0, is left to the control's own paste; only
                        ' later repeats are written here.
                        If Not (i_row <= 0 AndAlso i_col <= 0) Then
                            locl_10_cp_row_cnt = 0
                            'まずは10件単位で展開
                            For eb_z_row_cnt = 0 To cp_row_cnt - 1
                                paste_hidden_flg = True
                                ' The target row is the block start, plus the copied row index,
                                ' plus the hidden rows already passed inside this block.
                                paste_eb_row_cnt = i_a_row + eb_z_row_cnt + locl_10_cp_row_cnt
                                ' Steps down past hidden rows until a visible one is found.
                                ' hidden_add_ctr only counts on the first column repeat, so
                                ' several column repeats of the same rows do not add the same
                                ' hidden rows twice.
                                Do While paste_hidden_flg = True
                                    If Me.fncGetRowVisible(paste_eb_row_cnt) = True Then
                                        paste_hidden_flg = False
                                    Else
                                        If i_col = 0 Then
                                            hidden_add_ctr = hidden_add_ctr + 1
                                        End If

                                        locl_10_cp_row_cnt = locl_10_cp_row_cnt + 1

                                        paste_eb_row_cnt = paste_eb_row_cnt + 1
                                    End If
                                Loop

                                For tmp_ctr = 0 To cp_col_cnt - 1
                                    ' Locked cells and cells in hidden columns are skipped and
                                    ' keep their current value.
                                    If fncGetCellLock(paste_eb_row_cnt, i_a_col + tmp_ctr) OrElse fncGetColVisible(i_a_col + tmp_ctr) = False Then
                                    Else
                                        ' True means the value is accepted; the type checks below
                                        ' reset it to False to reject that one cell, while the
                                        ' rest of the paste goes on.
                                        validator_cancel = True
                                        cell_typ = fncGetCellType(paste_eb_row_cnt, i_a_col + tmp_ctr)

                                        ' In an IME-disabled text cell, a value is refused if it
                                        ' holds half-width katakana or if its Shift_JIS byte count
                                        ' differs from its character count. For example, "ABC"
                                        ' gives 3 bytes for 3 characters and is kept, while "あ"
                                        ' gives 2 bytes for 1 character and is refused.
                                        If cell_typ = clsEnum.e_spd_cell_typ.text AndAlso col_ime_mode(i_a_col + tmp_ctr) = Windows.Forms.ImeMode.Disable Then

                                            If single_reg.IsMatch(c_cp_tsv_z_value(eb_z_row_cnt, tmp_ctr)) Then
                                                validator_cancel = False
                                            Else
                                                '単純貼付でのバイトカウント計算
                                                single_byte_cnt = System.Text.Encoding.GetEncoding("shift-jis").GetByteCount(c_cp_tsv_z_value(eb_z_row_cnt, tmp_ctr))
                                                If single_byte_cnt <> c_cp_tsv_z_value(eb_z_row_cnt, tmp_ctr).Length Then
                                                    validator_cancel = False
                                                End If
                                            End If
                                        ElseIf cell_typ = clsEnum.e_spd_cell_typ.num Then
                                            ' Numeric cells accept any text Double.TryParse reads
                                            ' with NumberStyles.Any and the current culture, so
                                            ' "1,234" or "(5)" pass but "abc" is refused.
                                            If Double.TryParse(c_cp_tsv_z_value(eb_z_row_cnt, tmp_ctr), Globalization.NumberStyles.Any, Nothing, nume) = False Then
                                                validator_cancel = False
                                            End If

                                        End If
                                        If validator_cancel = True Then
                                            Me.pri_Model.SetValue(paste_eb_row_cnt, i_a_col + tmp_ctr, c_cp_tsv_z_value(eb_z_row_cnt, tmp_ctr))
                                            Me.pri_Model.SetTag(paste_eb_row_cnt, i_a_col + tmp_ctr, c_cp_tsv_z_tag(eb_z_row_cnt, tmp_ctr))

                                            ' Remembers the lowest row written so far, so the
                                            ' final selection covers it.
                                            shift10_sakugen = paste_eb_row_cnt
                                        End If

                                    End If
                                Next
                            Next
                        Else
                            ' For the first block, counts down from its start until cp_row_cnt
                            ' visible rows are found. Each hidden row moves shift10_sakugen and
                            ' hidden_add_ctr one row further, so later repeats start below it. The
                            ' loop ends early once shift10_sakugen reaches the sheet's row count.
                            Do While cp_row_cnt > locl_10_cp_row_cnt
                                paste_eb_row_cnt = i_a_row + locl_10_cp_row_cnt + hidden_add_ctr
                                If Me.fncGetRowVisible(paste_eb_row_cnt) = False Then
                                    '訂正貼付初行の非表示対応
                                    shift10_sakugen = shift10_sakugen + 1
                                    hidden_add_ctr = hidden_add_ctr + 1
                                    If shift10_sakugen >= Me.spdList_Sheet1.RowCount Then
                                        locl_10_cp_row_cnt = cp_row_cnt
                                    End If
                                Else
                                    locl_10_cp_row_cnt = locl_10_cp_row_cnt + 1
                                End If
                            Loop

                        End If

                    Else
                        ' Normal mode writes repeats from the copied cell range rather than the
                        ' text lines, so values and tags keep their cell form; with no range,
                        ' nothing extra is written.
                        If IsNothing(join_cell_range) = False AndAlso (i_row > 0 OrElse i_col > 0) Then
                            For i_ctr = 0 To cp_row_cnt - 1
                                For i_eb = 0 To cp_col_cnt - 1
                                    '不描画行の場合中央矢印から次の矢印へ
                                    If Me.fncGetCellLock(i_a_row + i_ctr, i_a_col + i_eb) OrElse Me.fncGetColVisible(i_a_col + i_eb) = False Then
                                    Else
                                        validator_cancel = True
                                        cell_typ = Me.fncGetCellType(i_a_row + i_ctr, i_a_col + i_eb)

                                        If cell_typ = clsEnum.e_spd_cell_typ.text AndAlso col_ime_mode(i_a_col + i_eb) = Windows.Forms.ImeMode.Disable Then

                                            ' Same acceptance rules as the hidden-row branch,
                                            ' applied to the copied cell's value.
                                            If single_reg.IsMatch(join_cell_range.Item(i_ctr, i_eb).Value) Then
                                                validator_cancel = False
                                            Else
                                                '単純貼付でのバイトカウント計算
                                                single_byte_cnt = System.Text.Encoding.GetEncoding("shift-jis").GetByteCount(join_cell_range.Item(i_ctr, i_eb).Value)
                                                If single_byte_cnt <> join_cell_range.Item(i_ctr, i_eb).Value.Length Then
                                                    validator_cancel = False
                                                End If
                                            End If
                                        ElseIf cell_typ = clsEnum.e_spd_cell_typ.num Then
                                            If Double.TryParse(join_cell_range.Item(i_ctr, i_eb).Value, Globalization.NumberStyles.Any, Nothing, nume) = False Then
                                                validator_cancel = False
                                            End If

                                        End If
                                        If validator_cancel = True Then
                                            Me.pri_Model.SetValue(i_a_row + i_ctr, i_a_col + i_eb, join_cell_range.Item(i_ctr, i_eb).Value)
                                            Me.pri_Model.SetTag(i_a_row + i_ctr, i_a_col + i_eb, join_cell_range.Item(i_ctr, i_eb).Tag)
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
            Next

            If pri_cp_paste_hidden_cell = True Then
                ' The selection is reset to the whole pasted area; in hidden-row mode it runs from
                ' m_row to the last written row, so m_row 5 and a last row of 12 select 8 rows.
                Call subSetSelection(m_row, m_col, shift10_sakugen - m_row + 1, cp_col_cnt * i_col_cnt)
            Else
                Call subSetSelection(m_row, m_col, cp_row_cnt * i_row_cnt, cp_col_cnt * i_col_cnt)
            End If
            pri_selection = fncGetSelection()

            ' Kept set during the check below so that the handlers which test it skip their work
            ' meanwhile.
            pri_blnExecFlg = True

            r_cp_tsv_z_value = Nothing
            ' Only the first block is checked here, against the cells it will land on, because the
            ' control's own paste writes that block. One refused value cancels the whole control
            ' paste.
            For i_row = 0 To cp_row_cnt - 1
                For i_col = 0 To cp_col_cnt - 1

                    cell_typ = Me.fncGetCellType(m_row + i_row, m_col + i_col)

                    Select Case cell_typ
                        ' Check box cells take any value here; spdList_ModelChanged turns
                        ' unreadable ones into False.
                        Case clsEnum.e_spd_cell_typ.chk

                        Case clsEnum.e_spd_cell_typ.text
                            If Me.col_ime_mode(m_col + i_col) = Windows.Forms.ImeMode.Disable Then
                                ' The line is split again for every cell, and its column index
                                ' must exist in the split result.
                                r_cp_tsv_z_value = buf_paste_text(i_row).Split(Microsoft.VisualBasic.vbTab)

                                If single_reg.IsMatch(r_cp_tsv_z_value(i_col)) Then
                                    pri_blnExecFlg = False
                                    e.Handled = True
                                    Exit Sub
                                Else
                                    '単純貼付でのバイトカウント計算
                                    single_byte_cnt = System.Text.Encoding.GetEncoding("shift-jis").GetByteCount(r_cp_tsv_z_value(i_col))
                                    If single_byte_cnt <> r_cp_tsv_z_value(i_col).Length Then
                                        pri_blnExecFlg = False
                                        e.Handled = True
                                        Exit Sub
                                    End If
                                End If
                            End If
                    End Select

                Next
            Next
            ' Cleared before pri_paste_flg is set, because spdList_ModelChanged ignores every
            ' change while pri_blnExecFlg is True.
            pri_blnExecFlg = False
            pri_paste_flg = True ' 以降のコントロール既定の貼付を spdList_ModelChanged でチェックする
        End If
    End Sub

    ' 貼付後: 貼付中フラグ (spdList_ModelChanged の貼付値チェック) を戻し、evtClipboardPasted を発生させる。
    Private Sub spdList_ClipboardPasted(ByVal sender As Object, ByVal e As System.EventArgs) Handles spdList.ClipboardPasted
        pri_paste_flg = False
        RaiseEvent evtClipboardPasted()
    End Sub

    ' 複写後: クリップボードの内容を行数・列数・テキスト・タグに分けて evtClipboardChanged で渡す。
    Private Sub spdList_ClipboardChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles spdList.ClipboardChanged
        Dim cp_range As CellInfoRange = Nothing
        Dim clip_text() As String = Nothing
        Dim clip_tag() As String = Nothing
        Dim row_cnt As Integer
        Dim col_cnt As Integer

        Me.subSetClipborad(cp_range, clip_text, clip_tag, row_cnt, col_cnt)
        RaiseEvent evtClipboardChanged(row_cnt, col_cnt, clip_text, clip_tag)
    End Sub

    ''' <summary>
    ''' Passes the control's own event arguments through unchanged.
    ''' </summary>
    Private Sub spdList_ColumnWidthChanged(ByVal sender As Object, ByVal e As ColumnWidthChangedEventArgs) Handles spdList.ColumnWidthChanged
        RaiseEvent evtColumnWidthChanged(e)
    End Sub

    ''' <summary>
    ''' Checks cell changes: during a paste it corrects and reports each written cell, and outside a
    ''' paste it only notes that a cell was updated.
    ''' </summary>
    Private Sub spdList_ModelChanged(ByVal sender As Object, ByVal e As SheetDataModelEventArgs) Handles pri_Model.Changed

        Dim accept_value As Object
        Dim latest_value As Object
        Dim latest_type As clsEnum.e_spd_cell_typ
        Dim wrk_num_cell_type As FarPoint.Win.Spread.CellType.NumberCellType
        Dim wrk_min_val As Decimal
        Dim disp_value As Object
        Dim check_value As Boolean
        Dim wrk_text_cell_type As FarPoint.Win.Spread.CellType.TextCellType
        Dim instr() As Char
        Dim wrk_cell_typ As clsEnum.e_spd_cell_typ

        ' Changes made while pri_blnExecFlg is set are ignored. Setting it at the start of the
        ' paste branch also keeps this handler's own SetValue calls from running the check again.
        If pri_blnExecFlg = False Then
            If pri_paste_flg = True Then
                pri_blnExecFlg = True
                '初期値の取得
                latest_value = Me.fncGetValue(e.Row, e.Column, True)
                accept_value = latest_value
                latest_type = Me.fncGetCellType(e.Row, e.Column)

                'Cell種類による処理の違い
                Select Case latest_type
                    Case clsEnum.e_spd_cell_typ.num
                        wrk_num_cell_type = Me.spdList_Sheet1.GetCellType(e.Row, e.Column)

                        '最小値が0未満であった場合の制限
                        wrk_min_val = If(wrk_num_cell_type.MinimumValue < 0, 0, wrk_num_cell_type.MinimumValue)

                        '最小値設定
                        If IsNothing(latest_value) = False AndAlso latest_value.ToString.Length <> 0 Then
                        Else
                            ' An empty pasted value is reported as the minimum.
                            accept_value = wrk_min_val
                        End If

                        If wrk_num_cell_type.DecimalPlaces = 0 Then
                            ' With no decimal places the value is rounded through fncHasuShori in
                            ' kiriage mode to 0 places. The result is only reported through the
                            ' event below, not written back to the cell.
                            accept_value = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kiriage, CDec(accept_value), 0)
                        End If

                        ' If the cell displays nothing, it is overwritten with the minimum. If it
                        ' displays something but holds a Boolean, the Boolean is stored as 1 or 0.
                        disp_value = fncGetText(e.Row, e.Column, True)
                        If IsNothing(disp_value) = False AndAlso disp_value.ToString.Length <> 0 Then
                            If TypeOf latest_value Is Boolean Then
                                accept_value = If(latest_value = True, 1, 0)
                                Me.pri_Model.SetValue(e.Row, e.Column, accept_value)
                            End If
                        Else
                            Me.pri_Model.SetValue(e.Row, e.Column, wrk_min_val)
                        End If

                    Case clsEnum.e_spd_cell_typ.chk
                        ' Any value that does not parse as a Boolean is stored and reported as
                        ' False.
                        If Boolean.TryParse(latest_value, check_value) = False Then
                            pri_Model.SetValue(e.Row, e.Column, False)
                            accept_value = False
                        End If
                    Case clsEnum.e_spd_cell_typ.text
                        '① テキスト文字列数単位計算
                        '    バイト数計算
                        '②文字列長制限
                        If e.Type = FarPoint.Win.Spread.Model.SheetDataModelEventType.CellsUpdated Then
                            If TypeOf Me.spdList_Sheet1.GetCellType(e.Row, e.Column) Is FarPoint.Win.Spread.CellType.TextCellType Then
                                wrk_text_cell_type = Me.spdList_Sheet1.GetCellType(e.Row, e.Column)
                                accept_value = Me.pri_Model.GetValue(e.Row, e.Column)

                                If IsNothing(accept_value) = False AndAlso enc.GetByteCount(accept_value) > wrk_text_cell_type.MaxLength Then

                                    instr = enc.GetChars(enc.GetBytes(accept_value), 0, wrk_text_cell_type.MaxLength)
                                    accept_value = fncStrCut(accept_value, wrk_text_cell_type.MaxLength)

                                    Me.pri_Model.SetValue(e.Row, e.Column, accept_value)

                                End If
                            End If
                        End If
                    Case Else
                        accept_value = latest_value
                End Select

                'セルタイプがNothingならボタンチェックボックスコンボ以外の処理
                wrk_cell_typ = latest_type
                ' Check box cells are reported as a button click with the cell type; every other
                ' type is reported as a paste change with the accepted value.
                Select Case wrk_cell_typ
                    Case clsEnum.e_spd_cell_typ.chk
                        RaiseEvent evtButtonClicked(e.Row, e.Column, latest_type, accept_value)
                    Case Else
                        RaiseEvent evtPasteChange(e.Row, e.Column, accept_value)
                End Select

                pri_blnExecFlg = False
            Else
                ' Outside a paste, a cell update only sets pri_edit_update; EditModeOn clears it
                ' when editing starts.
                If e.Type = FarPoint.Win.Spread.Model.SheetDataModelEventType.CellsUpdated Then
                    pri_edit_update = True
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reports the active cell as editing begins, unless a paste check is running.
    ''' </summary>
    Private Sub spdList_EditModeStarting(ByVal sender As Object, ByVal e As EditModeStartingEventArgs) Handles spdList.EditModeStarting
        Dim n_col As Integer
        Dim n_row As Integer

        If Me.pri_blnExecFlg = False Then
            n_row = Me.spdList.ActiveSheet.ActiveRowIndex
            n_col = Me.spdList.ActiveSheet.ActiveColumnIndex

            RaiseEvent evtEditModeStarting(n_row, n_col)
        End If
    End Sub

    ''' <summary>
    ''' Prepares the editor for the active cell and records its value before editing, which
    ''' spdList_EditModeOff compares against.
    ''' </summary>
    Private Sub spdList_EditModeOn(ByVal sender As Object, ByVal e As System.EventArgs) Handles spdList.EditModeOn

        Dim n_col As Integer
        Dim n_row As Integer
        Dim n_cell_typ As clsEnum.e_spd_cell_typ
        Dim act_row_hei As Integer
        Dim margin_top As Integer
        Dim cell_type_wrk As FarPoint.Win.Spread.CellType.TextCellType
        Dim editor_wrk As FarPoint.Win.Spread.CellType.GeneralEditor
        Dim num_cell_type As FarPoint.Win.Spread.CellType.NumberCellType

        '行.列情報の取得
        n_row = Me.spdList.ActiveSheet.ActiveRowIndex
        n_col = Me.spdList.ActiveSheet.ActiveColumnIndex

        '行高(マージン上部取得用)を取得
        act_row_hei = Me.spdList.ActiveSheet.ActiveRow.Height

        ' Centres a 16-pixel editor vertically. VB rounds the half to even when storing it in an
        ' Integer, so a 25-pixel row gives 4.5 and a margin of 4. Rows of 16 pixels or fewer give
        ' no margin.
        margin_top = (act_row_hei - 16) / 2

        'セルタイプの取得
        n_cell_typ = Me.fncGetCellType(n_row, n_col)

        '各セル種類に応じてIME状態を制御
        Select Case n_cell_typ
            ' These cell types return here, so they get no margin, no recorded start value and no
            ' evtEditModeOn.
            Case clsEnum.e_spd_cell_typ.chk, clsEnum.e_spd_cell_typ.chk_lst, clsEnum.e_spd_cell_typ.cmb_lst
                Exit Sub

            Case clsEnum.e_spd_cell_typ.text
                ' Text cells use the control's own IME mode; multiline text cells get no top
                ' margin.
                Me.spdList.EditingControl.ImeMode = Me.spdList.ImeMode

                cell_type_wrk = Me.spdList_Sheet1.GetCellType(n_row, n_col)
                If cell_type_wrk.Multiline = True Then
                    margin_top = 0
                End If

            Case Else
                'それ以外の場合IMEを禁止する
                Me.spdList.EditingControl.ImeMode = Windows.Forms.ImeMode.Off

        End Select

        'マージン設定
        If margin_top > 0 Then
            editor_wrk = Me.spdList.EditingControl
            editor_wrk.MarginTop = margin_top
        End If

        ' The start value is stored before any NullDisplay text is put into the cell, so an empty
        ' numeric cell still records Nothing.
        pri_edit_on_value = Me.fncGetValue(n_row, n_col, False)

        If n_cell_typ = clsEnum.e_spd_cell_typ.num Then

            num_cell_type = Me.spdList_Sheet1.GetCellType(n_row, n_col)

            ' An empty numeric cell with NullDisplay text is given that text as its value.
            If num_cell_type.NullDisplay.Length > 0 AndAlso IsNothing(Me.fncGetValue(n_row, n_col, False)) Then
                Me.subSetValue(n_row, n_col, num_cell_type.NullDisplay)
            End If

            If IsNothing(pri_edit_on_value) = False Then
                ' Numeric start values are held as Double so the comparison in EditModeOff is
                ' numeric, not textual.
                pri_edit_on_value = Double.Parse(pri_edit_on_value)
            End If
        End If

        pri_edit_update = False

        RaiseEvent evtEditModeOn(n_row, n_col)


    End Sub

    Private Sub spdList_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles spdList.EditModeOff

        Dim n_row As Integer
        Dim n_col As Integer
        Dim v_val As Object
        Dim n_cell_typ As clsEnum.e_spd_cell_typ

        Dim num_cell_type As FarPoint.Win.Spread.CellType.NumberCellType

        ' Nothing is done while a paste check runs, and button cells are never reported.
        If pri_blnExecFlg = False Then
            n_row = Me.fncGetActiveRowIndex
            n_col = Me.fncGetActiveColIndex
            v_val = fncGetValue(n_row, n_col, False)
            n_cell_typ = Me.fncGetCellType(n_row, n_col)

            If n_cell_typ <> clsEnum.e_spd_cell_typ.btn Then

                pri_edit_off_value = v_val

                If n_cell_typ = clsEnum.e_spd_cell_typ.num Then


                    num_cell_type = Me.spdList_Sheet1.GetCellType(n_row, n_col)

                    If num_cell_type.NullDisplay.Length > 0 AndAlso IsNothing(v_val) Then
                        Me.subSetValue(n_row, n_col, num_cell_type.NullDisplay)
                    End If
                    If IsNothing(pri_edit_off_value) = False Then
                        ' Stored as Double to match the start value taken in EditModeOn.
                        pri_edit_off_value = Double.Parse(pri_edit_off_value)
                    End If

                End If

                If n_cell_typ <> clsEnum.e_spd_cell_typ.chk Then

                    ' Change events fire when either value is missing, when they differ, or when
                    ' pri_no_change_rise_event_edit_mode_off forces them. A numeric edit from "10"
                    ' to "10.0" compares 10 with 10 and raises only evtEditModeOffNoChange. Check
                    ' box cells raise neither event.
                    If IsNothing(pri_edit_on_value) OrElse IsNothing(pri_edit_off_value) OrElse pri_edit_on_value <> pri_edit_off_value OrElse Me.pri_no_change_rise_event_edit_mode_off = True Then
                        RaiseEvent evtEditModeOff(n_row, n_col, pri_edit_off_value)
                        RaiseEvent evtChange(n_row, n_col)
                    Else
                        RaiseEvent evtEditModeOffNoChange(n_row, n_col, pri_edit_off_value)
                    End If

                End If
            End If
        End If
    End Sub


#Region "プロパティに掃き出し"

#End Region
End Class
