Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Partial Public Class uscComList
    Inherits uscBaseOrgPnl

#Region "内部変数（公開メソッド用）"
    ''' <summary>
    ''' Background colour written to every header cell that subSetInfCommon fills. subSetInit
    ''' replaces it with clrHeadBackColor when the caller gives no colour. Until subSetInit runs it
    ''' stays Color.Empty, so a column added before that call gets an empty header colour.
    ''' </summary>
    Private pri_head_back_color As Color = Color.Empty                      ' 列見出しの背景色（subSetInitで指定）
    ''' <summary>
    ''' Header row height last passed to subSetInit. It is the same value subSetInit writes to each
    ''' header row, and the field starts at that parameter's default of 20.
    ''' </summary>
    Private pri_head_height As Single = 20                                  ' 列見出しの行高
    ''' <summary>
    ''' Stripe switch set by subSetInit. It is read only when subSetListDataInit fills rows, so
    ''' changing it has no effect on rows that are already displayed.
    ''' </summary>
    Private pri_blnAltColor As Boolean = False                              ' 交互の行色を使う
    ''' <summary>
    ''' Set to True by subAddUndoSeq. After that, subSetExecFlg(False) can open a new history by
    ''' itself whenever no snapshot sequence exists.
    ''' </summary>
    Private pri_blnUndoUse As Boolean = False                               ' Undo・Redoを使用中
#End Region

#Region "初期設定"
    '----------------------------------------------------------------------------------
    '　処理概要　：スプレッドの初期設定（列を全て消して、動作と外観を設定する）
    '　パラメータ：prm_op_mode          ：操作モード
    '　　　　　　：prm_alt_color        ：交互の行色を使う
    '　　　　　　：prm_font_size        ：フォントサイズ（0以下は変更なし）
    '　　　　　　：prm_col_head_visible ：列見出しの表示
    '　　　　　　：prm_row_head_visible ：行見出しの表示
    '　　　　　　：prm_row_cnt          ：行数（-1は変更なし）
    '　　　　　　：prm_col_cnt          ：列数（-1は0列）
    '　　　　　　：prm_row_height       ：行高（0以下は変更なし）
    '　　　　　　：prm_head_row_cnt     ：列見出し行数（-1は1行、0は見出しなし）
    '　　　　　　：prm_head_height      ：列見出しの行高
    '　　　　　　：prm_cur_row_color    ：カレント行の背景色を変える
    '　　　　　　：prm_hzn_scroll       ：水平スクロールバー（必要時表示）
    '　　　　　　：prm_vcl_scroll       ：垂直スクロールバー（必要時表示）
    '　　　　　　：prm_head_back_color  ：列見出しの背景色（省略時は既定の見出し色）
    '　　　　　　：prm_focus_line_lost  ：フォーカス喪失後も枠線を残す
    '　　　　　　：prm_header_click     ：列見出しクリックをevtCellClick(-1)で通知
    '　　　　　　：prm_edit_start_col   ：編集開始列（-1はなし）
    '　　　　　　：prm_focus_line       ：フォーカス取得時に枠線を表示（Falseで行単一選択はマウス追従）
    '　　　　　　：prm_cp_hidden_cell   ：複写・貼付で非表示行も対象
    '　　　　　　：prm_paste_kahi       ：貼付可否
    '　　　　　　：prm_delkey_kahi      ：Deleteキー可否
    '　　　　　　：prm_delkey_hidden    ：Deleteキーで隠し列も消す
    '　　　　　　：prm_cp_hidden_row_cnt：非表示コピーの行数
    '　　　　　　：prm_auto_calc        ：式の自動計算
    '　　　　　　：prm_no_change_event  ：値が変わらなくても編集終了で変更イベントを上げる
    '　　　　　　：prm_mouse_move_event ：evtMouseMoveExを上げる
    '　　　　　　：prm_owner_copy       ：複写元を記録する
    '　　　　　　：prm_col_resize       ：利用者の列幅変更を許可
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetInit(ByVal prm_op_mode As clsEnum.e_spd_op_mode, _
                          Optional ByVal prm_alt_color As Boolean = False, _
                          Optional ByVal prm_font_size As Single = 0, _
                          Optional ByVal prm_col_head_visible As Boolean = True, _
                          Optional ByVal prm_row_head_visible As Boolean = False, _
                          Optional ByVal prm_row_cnt As Integer = -1, _
                          Optional ByVal prm_col_cnt As Integer = -1, _
                          Optional ByVal prm_row_height As Single = -1, _
                          Optional ByVal prm_head_row_cnt As Integer = -1, _
                          Optional ByVal prm_head_height As Single = 20, _
                          Optional ByVal prm_cur_row_color As Boolean = True, _
                          Optional ByVal prm_hzn_scroll As Boolean = True, _
                          Optional ByVal prm_vcl_scroll As Boolean = True, _
                          Optional ByVal prm_head_back_color As Color = Nothing, _
                          Optional ByVal prm_focus_line_lost As Boolean = False, _
                          Optional ByVal prm_header_click As Boolean = False, _
                          Optional ByVal prm_edit_start_col As Integer = -1, _
                          Optional ByVal prm_focus_line As Boolean = True, _
                          Optional ByVal prm_cp_hidden_cell As Boolean = False, _
                          Optional ByVal prm_paste_kahi As Boolean = True, _
                          Optional ByVal prm_delkey_kahi As Boolean = True, _
                          Optional ByVal prm_delkey_hidden As Boolean = False, _
                          Optional ByVal prm_cp_hidden_row_cnt As Integer = 0, _
                          Optional ByVal prm_auto_calc As Boolean = True, _
                          Optional ByVal prm_no_change_event As Boolean = False, _
                          Optional ByVal prm_mouse_move_event As Boolean = False, _
                          Optional ByVal prm_owner_copy As Boolean = False, _
                          Optional ByVal prm_col_resize As Boolean = False)
        ' Exceptions of the project's own type get this method's class and name added to their
        ' route and are re-thrown. Any other exception is wrapped in that type, so callers see one
        ' exception type carrying the call path.
        Try
            ' The sheet is rebuilt from nothing. Rows and columns are removed before any setting
            ' is applied, so cell types, spans, values and column settings from an earlier layout
            ' cannot carry over.
            With spdList_Sheet1
                '列・行を全て消す
                .RowCount = 0
                .ColumnCount = 0
                ' The per-column IME array is dropped together with the columns. It is recreated
                ' below only when a column count is given; otherwise the first column_add in
                ' subSetInfCommon creates it through ReDim Preserve.
                col_ime_mode = Nothing
                ' The current-row colour state is cleared because the row it referred to no longer
                ' exists.
                pri_blnCurrentRowBackColor = Nothing

                '操作モード
                Select Case prm_op_mode
                    ' Each of the four named modes maps to one library operation mode; any other
                    ' e_spd_op_mode value falls through to Normal. For example, row_single_cell
                    ' maps to RowMode, while row_single_row maps to SingleSelect.
                    Case clsEnum.e_spd_op_mode.row_multi
                        .OperationMode = OperationMode.MultiSelect
                    Case clsEnum.e_spd_op_mode.row_single_row
                        .OperationMode = OperationMode.SingleSelect
                    Case clsEnum.e_spd_op_mode.row_single_cell
                        .OperationMode = OperationMode.RowMode
                    Case clsEnum.e_spd_op_mode.read_only
                        .OperationMode = OperationMode.ReadOnly
                    Case Else
                        .OperationMode = OperationMode.Normal
                End Select

                ' A size of 0 or below keeps the current font. A new font is built from the family
                ' name and size only, so it has regular style even if the previous control font
                ' did not.
                If prm_font_size > 0 Then spdList.Font = New Font(spdList.Font.Name, prm_font_size)

                .RowHeaderVisible = prm_row_head_visible
                ' A negative count becomes one header row and 0 means no header rows. For example,
                ' -1 gives 1 row and 2 gives two stacked header rows, which subSetInfCommon fills
                ' from tab-separated heading text.
                .ColumnHeader.RowCount = If(prm_head_row_cnt < 0, 1, prm_head_row_cnt)
                ' The header is shown only when the caller asks for it and the count was not
                ' explicitly 0. The default -1 still shows the header, because it was turned into
                ' one row above.
                .ColumnHeaderVisible = prm_col_head_visible AndAlso prm_head_row_cnt <> 0
                pri_head_height = prm_head_height
                ' Every header row gets the same height. When the header row count is 0 this loop
                ' does not run.
                For i As Integer = 0 To .ColumnHeader.RowCount - 1
                    .ColumnHeader.Rows(i).Height = prm_head_height
                Next
                ' Only a positive height changes the default row height. The -1 default keeps the
                ' library's default row height.
                If prm_row_height > 0 Then .Rows.Default.Height = prm_row_height
                ' Columns are created here only for a positive count. With -1 or 0 the sheet stays
                ' at zero columns, and columns are expected to be appended later by the subSetInf*
                ' methods with column_add. col_ime_mode is sized to one entry per column, indexed
                ' by column number.
                If prm_col_cnt > 0 Then
                    .ColumnCount = prm_col_cnt
                    ReDim col_ime_mode(prm_col_cnt - 1)
                End If
                ' Row count 0 gives an empty sheet. Because RowCount was already set to 0 at the
                ' top, the default -1 also leaves the sheet with no rows.
                If prm_row_cnt >= 0 Then .RowCount = prm_row_cnt

                ' The setting goes on the default column, so it covers every column that does not
                ' set its own Resizable value.
                .Columns.Default.Resizable = prm_col_resize
                .AutoCalculation = prm_auto_calc
            End With

            ' True shows each bar only when the content overflows, and False hides it.
            ' subSetScrollvar applies the same mapping later.
            spdList.HorizontalScrollBarPolicy = If(prm_hzn_scroll, ScrollBarPolicy.AsNeeded, ScrollBarPolicy.Never)
            spdList.VerticalScrollBarPolicy = If(prm_vcl_scroll, ScrollBarPolicy.AsNeeded, ScrollBarPolicy.Never)

            ' A Color left at its default (Nothing) reports the name "0", so this test means the
            ' caller omitted the colour. In that case the standard header colour clrHeadBackColor
            ' is used.
            pri_head_back_color = If(prm_head_back_color.Name = "0", clrHeadBackColor, prm_head_back_color)
            ' The flags from here on are only stored. This method does not act on them; they are
            ' read by other parts of the control that handle events and editing.
            pri_blnAltColor = prm_alt_color
            pri_blnCurrentRowColorSet = prm_cur_row_color
            pri_FocusLineVisibleLost = prm_focus_line_lost
            pri_header_row_click = prm_header_click
            ' subSetActiveCell uses this column only when it is greater than 0. Both -1 and 0
            ' therefore put the cursor in column 0.
            pri_edit_start_col_no = prm_edit_start_col
            pri_FocusLineVisibleInit = prm_focus_line
            ' 行単一選択の一覧で枠線を出さないものは、マウスの下の行を選択する（一覧選択画面）
            pri_blnMouseMove = (prm_op_mode = clsEnum.e_spd_op_mode.row_single_row AndAlso Not prm_focus_line)
            pri_cp_paste_hidden_cell = prm_cp_hidden_cell
            pri_paste_kahi = prm_paste_kahi
            pri_delkey_kahi = prm_delkey_kahi
            pri_delkey_hidden_cell = prm_delkey_hidden
            pri_cp_hidden_row_cnt = prm_cp_hidden_row_cnt
            pri_no_change_rise_event_edit_mode_off = prm_no_change_event
            pri_blnMouseMoveEvent = prm_mouse_move_event
            pri_owner_copy_flg = prm_owner_copy

            ' The data model is cached as a DefaultSheetDataModel. If the sheet uses another model
            ' type, CType throws and the Catch below wraps the error.
            pri_Model = CType(spdList_Sheet1.Models.Data, DefaultSheetDataModel)
            ' The Undo history is discarded because its snapshots describe the previous layout.
            ' subRestoreUndo would otherwise write old values into the newly defined columns.
            subClearUndo()

        Catch ex As clsShard.ThrowException
            ' Adds this method to the exception's route and lets it continue up to the caller
            ' unchanged.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Wraps the original exception as its inner exception, so the library message and
            ' stack survive together with the method name.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：一覧データの初期化（行数を設定し、全セルを空にする）
    '　パラメータ：prm_row_cnt ：行数（-1は行数を変えず値だけ消す）
    '　　　　　　：prm_col_cnt ：列数（-1は変更なし）
    '　　　　　　：prm_act_row ：アクティブ行
    '　　　　　　：prm_top_row ：先頭表示行
    '　　　　　　：prm_act_col ：アクティブ列
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetListDataInit(Optional ByVal prm_row_cnt As Integer = -1, _
                                  Optional ByVal prm_col_cnt As Integer = -1, _
                                  Optional ByVal prm_act_row As Integer = 0, _
                                  Optional ByVal prm_top_row As Integer = 0, _
                                  Optional ByVal prm_act_col As Integer = 0)
        ' Saves the caller's processing flag so the Finally block can restore it, rather than
        ' force it to False. Nested calls therefore keep an outer True in place, even if an
        ' exception occurs.
        Dim blnExec As Boolean = pri_blnExecFlg
        Try
            ' The row and value changes below are made with the same processing flag raised that
            ' subSetExecFlg sets.
            pri_blnExecFlg = True
            With spdList_Sheet1
                ' A smaller count removes the columns at the right together with their settings. 0
                ' leaves the sheet with no columns, and the default -1 keeps the current columns.
                If prm_col_cnt >= 0 Then .ColumnCount = prm_col_cnt
                ' 0 or more rebuilds the rows. The default -1 keeps the row count and formatting
                ' and clears only the values.
                If prm_row_cnt >= 0 Then
                    ' 行を一度消すことで、値・タグ・セル単位の設定も消える
                    .RowCount = 0
                    .RowCount = prm_row_cnt
                ' This guard is needed because with zero rows or columns the range end would be
                ' -1. ResetValue clears only the values, so cell types, colours and locks set per
                ' cell stay in place.
                ElseIf .RowCount > 0 AndAlso .ColumnCount > 0 Then
                    .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).ResetValue()
                End If
                ' 交互の行色は、背景色を持たない列の奇数行に付ける
                For c As Integer = 0 To If(pri_blnAltColor AndAlso .RowCount > 1, .ColumnCount - 1, -1)
                    ' A column that has its own background colour keeps it. Only columns whose
                    ' colour is Empty receive the stripe colour.
                    If .Columns(c).BackColor.IsEmpty Then
                        For r As Integer = 1 To .RowCount - 1 Step 2
                            .Cells(r, c).BackColor = clrAltBackColor
                        Next
                    End If
                Next
                ' The selection and the current-row colour state are reset together, so
                ' subSetActiveRowColor does not treat any row as already highlighted.
                .ClearSelection()
                pri_blnCurrentRowBackColor = Nothing
                If .RowCount > 0 AndAlso .ColumnCount > 0 Then
                    ' The requested position is clamped to the last row and column. For example,
                    ' prm_act_row 10 on a 4-row sheet selects row 3.
                    .SetActiveCell(Math.Min(prm_act_row, .RowCount - 1), Math.Min(prm_act_col, .ColumnCount - 1))
                    ' Runs after SetActiveCell, so ActiveRowIndex already holds the row chosen
                    ' just above.
                    subSetActiveRowColor(-1, .ActiveRowIndex)
                    ' subSetTopRow raises a negative value to 0, so the default 0 shows the sheet
                    ' from its first row.
                    subSetTopRow(prm_top_row)
                End If
            End With
            ' New data starts with an empty history. If Undo is in use, the next
            ' subSetExecFlg(False) records this data as the first snapshot.
            subClearUndo()
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' Restores exactly the flag value that was saved on entry, whatever it was.
            pri_blnExecFlg = blnExec
        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：行数を設定する（既存の行は残す）
    '----------------------------------------------------------------------------------
    Public Sub subSetRowCnt(ByVal prm_row_cnt As Integer)
        ' Rows are added or removed only at the end, and the rows that remain keep their contents.
        ' Unlike subSetListDataInit, this does not add stripes, does not reset the selection or
        ' the Undo history, and does not raise the processing flag.
        spdList_Sheet1.RowCount = prm_row_cnt
    End Sub
#End Region

#Region "列・セル情報の設定"
    '----------------------------------------------------------------------------------
    '　処理概要　：列・行・セルの共通情報を設定する（subSetInf*の共通部分）
    '　パラメータ：prm_intRow, prm_intCol ：対象（列追加時は-1）
    '　　　　　　：prm_act      ：列追加・列設定・行追加・行設定・セル設定
    '　　　　　　：prm_cell_type：セル型
    '　　　　　　：prm_strHead  ：列見出し（vbTab区切りで見出し行ごと）
    '　　　　　　：他           ：subSetInfTextを参照
    '----------------------------------------------------------------------------------
    Private Sub subSetInfCommon(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                                ByVal prm_act As clsEnum.e_spd_inf_act, ByVal prm_cell_type As ICellType, _
                                ByVal prm_strHead As String, ByVal prm_width As Single, _
                                ByVal prm_lock As Boolean, ByVal prm_visible As Boolean, ByVal prm_back_color As Color, _
                                ByVal prm_hzn As clsEnum.e_alm_hzn, ByVal prm_vcl As clsEnum.e_alm_vcl, _
                                ByVal prm_head_font_size As Integer, ByVal prm_tag As String, ByVal prm_last_col As Boolean, _
                                ByVal prm_font_size As Integer, ByVal prm_bold As Boolean, ByVal prm_fore_color As Color, _
                                ByVal prm_ime As ImeMode)
        ' Typed Object so that the same property assignments below work on a Column, a Row or a
        ' Cell through late binding.
        Dim objTarget As Object
        Dim intRow As Integer = prm_intRow
        Dim intCol As Integer = prm_intCol

        With spdList_Sheet1
            Select Case prm_act
                ' column_add appends a new last column and ignores prm_intCol. ReDim Preserve
                ' keeps the earlier IME entries and creates the array if it is Nothing.
                Case clsEnum.e_spd_inf_act.column_add, clsEnum.e_spd_inf_act.column_set
                    If prm_act = clsEnum.e_spd_inf_act.column_add Then
                        .ColumnCount = .ColumnCount + 1
                        intCol = .ColumnCount - 1
                        ReDim Preserve col_ime_mode(intCol)
                    End If
                    objTarget = .Columns(intCol)
                ' row_add likewise appends a row at the end and ignores prm_intRow. row_set
                ' changes the existing row prm_intRow.
                Case clsEnum.e_spd_inf_act.row_add, clsEnum.e_spd_inf_act.row_set
                    If prm_act = clsEnum.e_spd_inf_act.row_add Then
                        .RowCount = .RowCount + 1
                        intRow = .RowCount - 1
                    End If
                    objTarget = .Rows(intRow)
                ' cell_set, and any value not listed above, targets the single cell at prm_intRow,
                ' prm_intCol.
                Case Else
                    objTarget = .Cells(intRow, intCol)
            End Select

            ' Each subSetInf* call builds a new cell type object, so two columns configured
            ' separately never share one instance.
            objTarget.CellType = prm_cell_type
            objTarget.Locked = prm_lock
            ' Alignment is changed only for values between left and right. The numeric cast relies
            ' on e_alm_hzn values matching CellHorizontalAlignment value for value.
            If prm_hzn >= clsEnum.e_alm_hzn.left AndAlso prm_hzn <= clsEnum.e_alm_hzn.right Then objTarget.HorizontalAlignment = CType(CInt(prm_hzn), CellHorizontalAlignment)
            ' Vertical alignment is applied only when the target is a single Cell. Column and row
            ' targets keep their existing vertical alignment whatever prm_vcl is.
            If TypeOf objTarget Is Cell AndAlso prm_vcl >= clsEnum.e_alm_vcl.top AndAlso prm_vcl <= clsEnum.e_alm_vcl.botom Then objTarget.VerticalAlignment = CType(CInt(prm_vcl), CellVerticalAlignment)
            ' A default colour (name "0") leaves the existing background unchanged.
            If prm_back_color.Name <> "0" Then objTarget.BackColor = prm_back_color
            ' An explicit text colour wins. Without one, locked targets get clrLockForeColor, and
            ' unlocked targets keep their current colour.
            If prm_fore_color.Name <> "0" Then
                objTarget.ForeColor = prm_fore_color
            ElseIf prm_lock Then
                objTarget.ForeColor = clrLockForeColor
            End If
            ' The font is rebuilt only when a size or bold is requested. For example, size 0 with
            ' bold True gives the control's font size in bold.
            If prm_font_size > 0 OrElse prm_bold Then
                objTarget.Font = New Font(spdList.Font.Name, If(prm_font_size > 0, prm_font_size, spdList.Font.Size), If(prm_bold, FontStyle.Bold, FontStyle.Regular))
            End If

            '列単位の設定（見出し・幅・表示・タグ・IME）
            If prm_act = clsEnum.e_spd_inf_act.column_add OrElse prm_act = clsEnum.e_spd_inf_act.column_set Then
                ' A negative width, such as the default -1, keeps the column's current width.
                If prm_width >= 0 Then .Columns(intCol).Width = prm_width
                .Columns(intCol).Visible = prm_visible
                ' An empty or missing tag leaves any tag already on the column untouched.
                If Not IsNothing(prm_tag) AndAlso prm_tag <> "" Then .Columns(intCol).Tag = prm_tag
                ' The IME mode is stored only when the array exists and reaches this column. This
                ' guards column_set on a sheet whose array was never created, or is shorter than
                ' the column index.
                If Not IsNothing(col_ime_mode) AndAlso intCol <= UBound(col_ime_mode) Then col_ime_mode(intCol) = prm_ime

                ' Headings are skipped when the text is Nothing or when the header has no rows.
                ' The default "" still writes an empty heading and applies the header colour.
                If Not IsNothing(prm_strHead) AndAlso .ColumnHeader.RowCount > 0 Then
                    Dim strHead() As String = prm_strHead.Split(vbTab)
                    ' Example: "Code" + vbTab + "Name" with 2 header rows puts "Code" in header
                    ' row 0 and "Name" in row 1. Pieces beyond the header row count are ignored,
                    ' and missing pieces leave the lower rows unchanged.
                    For i As Integer = 0 To Math.Min(strHead.Length, .ColumnHeader.RowCount) - 1
                        .ColumnHeader.Cells(i, intCol).Text = strHead(i)
                        .ColumnHeader.Cells(i, intCol).BackColor = pri_head_back_color
                        If prm_head_font_size > 0 Then .ColumnHeader.Cells(i, intCol).Font = New Font(spdList.Font.Name, prm_head_font_size)
                    Next
                    ' 見出しが1つで見出し行が複数ある場合は縦に結合する
                    If strHead.Length = 1 AndAlso .ColumnHeader.RowCount > 1 Then
                        ' Example: a single heading with 3 header rows makes the header cell in
                        ' row 0 span all 3 rows.
                        .ColumnHeader.Cells(0, intCol).RowSpan = .ColumnHeader.RowCount
                    End If
                End If

                ' The requested width is stored in pri_LastColWidth before subSetLastColWidth is
                ' called, so that value is already in place when that method runs for this column.
                If prm_last_col Then
                    pri_LastColWidth = prm_width
                    subSetLastColWidth(intCol)
                End If
            End If
        End With
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：テキスト型の列・行・セル情報を設定する
    '　パラメータ：prm_intCol           ：列（列追加時は-1）
    '　　　　　　：prm_intRow           ：行（列追加時は-1）
    '　　　　　　：prm_act              ：列追加・列設定・行追加・行設定・セル設定
    '　　　　　　：prm_strHead          ：列見出し（vbTab区切りで見出し行ごと）
    '　　　　　　：prm_width            ：列幅
    '　　　　　　：prm_lock             ：ロック
    '　　　　　　：prm_visible          ：表示
    '　　　　　　：prm_back_color       ：背景色（省略時は変更なし）
    '　　　　　　：prm_hzn, prm_vcl     ：水平・垂直アライメント
    '　　　　　　：prm_head_font_size   ：見出しのフォントサイズ（0は変更なし）
    '　　　　　　：prm_tag              ：列タグ（列名など）
    '　　　　　　：prm_last_col         ：最終列（垂直スクロールバー分だけ幅を詰める）
    '　　　　　　：prm_font_size        ：フォントサイズ（0は変更なし）
    '　　　　　　：prm_bold             ：太字
    '　　　　　　：prm_fore_color       ：文字色（省略時、ロック列はロック色）
    '　　　　　　：prm_max_len          ：最大バイト数
    '　　　　　　：prm_word_wrap        ：折り返し
    '　　　　　　：prm_multi_line       ：複数行
    '　　　　　　：prm_ime              ：IMEモード
    '----------------------------------------------------------------------------------
    Public Sub subSetInfText(Optional ByVal prm_intCol As Integer = -1, Optional ByVal prm_intRow As Integer = -1, _
                             Optional ByVal prm_act As clsEnum.e_spd_inf_act = clsEnum.e_spd_inf_act.column_add, _
                             Optional ByVal prm_strHead As String = "", Optional ByVal prm_width As Single = -1, _
                             Optional ByVal prm_lock As Boolean = True, Optional ByVal prm_visible As Boolean = True, _
                             Optional ByVal prm_back_color As Color = Nothing, _
                             Optional ByVal prm_hzn As clsEnum.e_alm_hzn = clsEnum.e_alm_hzn.left, _
                             Optional ByVal prm_vcl As clsEnum.e_alm_vcl = clsEnum.e_alm_vcl.center, _
                             Optional ByVal prm_head_font_size As Integer = 0, Optional ByVal prm_tag As String = "", _
                             Optional ByVal prm_last_col As Boolean = False, Optional ByVal prm_font_size As Integer = 0, _
                             Optional ByVal prm_bold As Boolean = False, Optional ByVal prm_fore_color As Color = Nothing, _
                             Optional ByVal prm_max_len As Integer = 100, Optional ByVal prm_word_wrap As Boolean = False, _
                             Optional ByVal prm_multi_line As Boolean = False, _
                             Optional ByVal prm_ime As ImeMode = ImeMode.Disable)
        ' Builds a fresh text type holding the length, wrap and multiline settings. This wrapper
        ' is the only one that passes the caller's IME mode; every other subSetInf* method passes
        ' ImeMode.Disable.
        Dim objType As New TextCellType
        objType.MaxLength = prm_max_len
        objType.WordWrap = prm_word_wrap
        objType.Multiline = prm_multi_line
        subSetInfCommon(prm_intRow, prm_intCol, prm_act, objType, prm_strHead, prm_width, prm_lock, prm_visible, prm_back_color, prm_hzn, prm_vcl, _
                        prm_head_font_size, prm_tag, prm_last_col, prm_font_size, prm_bold, prm_fore_color, prm_ime)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：数値型の列・行・セル情報を設定する（1～16はsubSetInfTextと同じ）
    '　パラメータ：prm_decimal      ：小数桁数
    '　　　　　　：prm_max, prm_min ：最大値・最小値
    '　　　　　　：prm_separator    ：桁区切り表示
    '　　　　　　：prm_increment    ：スピンの増分
    '　　　　　　：prm_null_display ：値が無い時の表示
    '----------------------------------------------------------------------------------
    Public Sub subSetInfNumber(Optional ByVal prm_intCol As Integer = -1, Optional ByVal prm_intRow As Integer = -1, _
                               Optional ByVal prm_act As clsEnum.e_spd_inf_act = clsEnum.e_spd_inf_act.column_add, _
                               Optional ByVal prm_strHead As String = "", Optional ByVal prm_width As Single = -1, _
                               Optional ByVal prm_lock As Boolean = True, Optional ByVal prm_visible As Boolean = True, _
                               Optional ByVal prm_back_color As Color = Nothing, _
                               Optional ByVal prm_hzn As clsEnum.e_alm_hzn = clsEnum.e_alm_hzn.right, _
                               Optional ByVal prm_vcl As clsEnum.e_alm_vcl = clsEnum.e_alm_vcl.center, _
                               Optional ByVal prm_head_font_size As Integer = 0, Optional ByVal prm_tag As String = "", _
                               Optional ByVal prm_last_col As Boolean = False, Optional ByVal prm_font_size As Integer = 0, _
                               Optional ByVal prm_bold As Boolean = False, Optional ByVal prm_fore_color As Color = Nothing, _
                               Optional ByVal prm_decimal As Integer = 0, Optional ByVal prm_max As Double = 999999999999.99, _
                               Optional ByVal prm_min As Double = 0, Optional ByVal prm_separator As Boolean = False, _
                               Optional ByVal prm_increment As Decimal = 1D, Optional ByVal prm_null_display As String = "")
        ' Defaults are right alignment and a minimum of 0, so negative numbers are limited unless
        ' prm_min is lowered.
        Dim objType As New NumberCellType
        objType.DecimalPlaces = prm_decimal
        objType.MaximumValue = prm_max
        objType.MinimumValue = prm_min
        objType.ShowSeparator = prm_separator
        ' The spin increment is taken as Decimal and converted to Single, because that is the type
        ' this property holds.
        objType.SpinDecimalIncrement = CSng(prm_increment)
        ' The text shown while the cell has no value. The default "" shows an empty cell.
        objType.NullDisplay = prm_null_display
        subSetInfCommon(prm_intRow, prm_intCol, prm_act, objType, prm_strHead, prm_width, prm_lock, prm_visible, prm_back_color, prm_hzn, prm_vcl, _
                        prm_head_font_size, prm_tag, prm_last_col, prm_font_size, prm_bold, prm_fore_color, ImeMode.Disable)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：チェックボックス型の列・行・セル情報を設定する（prm_three_state：3状態）
    '----------------------------------------------------------------------------------
    Public Sub subSetInfCheck(Optional ByVal prm_intCol As Integer = -1, Optional ByVal prm_intRow As Integer = -1, _
                              Optional ByVal prm_act As clsEnum.e_spd_inf_act = clsEnum.e_spd_inf_act.column_add, _
                              Optional ByVal prm_strHead As String = "", Optional ByVal prm_width As Single = -1, _
                              Optional ByVal prm_lock As Boolean = False, Optional ByVal prm_visible As Boolean = True, _
                              Optional ByVal prm_back_color As Color = Nothing, _
                              Optional ByVal prm_hzn As clsEnum.e_alm_hzn = clsEnum.e_alm_hzn.center, _
                              Optional ByVal prm_vcl As clsEnum.e_alm_vcl = clsEnum.e_alm_vcl.center, _
                              Optional ByVal prm_head_font_size As Integer = 0, Optional ByVal prm_tag As String = "", _
                              Optional ByVal prm_last_col As Boolean = False, Optional ByVal prm_font_size As Integer = 0, _
                              Optional ByVal prm_bold As Boolean = False, Optional ByVal prm_fore_color As Color = Nothing, _
                              Optional ByVal prm_three_state As Boolean = False)
        ' The caption is set to empty so only the box is drawn. ThreeState adds an indeterminate
        ' third state; fncGetCheck reports any non-zero numeric value as 1.
        Dim objType As New CheckBoxCellType
        objType.Caption = ""
        objType.ThreeState = prm_three_state
        subSetInfCommon(prm_intRow, prm_intCol, prm_act, objType, prm_strHead, prm_width, prm_lock, prm_visible, prm_back_color, prm_hzn, prm_vcl, _
                        prm_head_font_size, prm_tag, prm_last_col, prm_font_size, prm_bold, prm_fore_color, ImeMode.Disable)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：ボタン型の列・行・セル情報を設定する（ボタンの文字はsubSetCellTextで設定）
    '----------------------------------------------------------------------------------
    Public Sub subSetInfBtn(Optional ByVal prm_intCol As Integer = -1, Optional ByVal prm_intRow As Integer = -1, _
                            Optional ByVal prm_act As clsEnum.e_spd_inf_act = clsEnum.e_spd_inf_act.column_add, _
                            Optional ByVal prm_strHead As String = "", Optional ByVal prm_width As Single = -1, _
                            Optional ByVal prm_lock As Boolean = False, Optional ByVal prm_visible As Boolean = True, _
                            Optional ByVal prm_back_color As Color = Nothing, _
                            Optional ByVal prm_hzn As clsEnum.e_alm_hzn = clsEnum.e_alm_hzn.center, _
                            Optional ByVal prm_vcl As clsEnum.e_alm_vcl = clsEnum.e_alm_vcl.center, _
                            Optional ByVal prm_head_font_size As Integer = 0, Optional ByVal prm_tag As String = "", _
                            Optional ByVal prm_last_col As Boolean = False, Optional ByVal prm_font_size As Integer = 0, _
                            Optional ByVal prm_bold As Boolean = False, Optional ByVal prm_fore_color As Color = Nothing)
        ' The given background colour is applied twice: as the button face through ButtonColor
        ' and, in subSetInfCommon, as the cell background. A default colour leaves both unchanged.
        Dim objType As New ButtonCellType
        If prm_back_color.Name <> "0" Then objType.ButtonColor = prm_back_color
        subSetInfCommon(prm_intRow, prm_intCol, prm_act, objType, prm_strHead, prm_width, prm_lock, prm_visible, prm_back_color, prm_hzn, prm_vcl, _
                        prm_head_font_size, prm_tag, prm_last_col, prm_font_size, prm_bold, prm_fore_color, ImeMode.Disable)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：画像ボタン型の列・行・セル情報を設定する（クリックでevtButtonClicked）
    '　パラメータ：prm_image ：ボタンの画像
    '----------------------------------------------------------------------------------
    Public Sub subSetInfImage(Optional ByVal prm_intCol As Integer = -1, Optional ByVal prm_intRow As Integer = -1, _
                              Optional ByVal prm_act As clsEnum.e_spd_inf_act = clsEnum.e_spd_inf_act.column_add, _
                              Optional ByVal prm_strHead As String = "", Optional ByVal prm_width As Single = -1, _
                              Optional ByVal prm_lock As Boolean = False, Optional ByVal prm_visible As Boolean = True, _
                              Optional ByVal prm_back_color As Color = Nothing, _
                              Optional ByVal prm_hzn As clsEnum.e_alm_hzn = clsEnum.e_alm_hzn.center, _
                              Optional ByVal prm_vcl As clsEnum.e_alm_vcl = clsEnum.e_alm_vcl.center, _
                              Optional ByVal prm_head_font_size As Integer = 0, Optional ByVal prm_tag As String = "", _
                              Optional ByVal prm_last_col As Boolean = False, Optional ByVal prm_font_size As Integer = 0, _
                              Optional ByVal prm_bold As Boolean = False, Optional ByVal prm_fore_color As Color = Nothing, _
                              Optional ByVal prm_image As Bitmap = Nothing)
        ' Only the picture is set on the button. With the default Nothing the button has no image.
        Dim objType As New ButtonCellType
        objType.Picture = prm_image
        subSetInfCommon(prm_intRow, prm_intCol, prm_act, objType, prm_strHead, prm_width, prm_lock, prm_visible, prm_back_color, prm_hzn, prm_vcl, _
                        prm_head_font_size, prm_tag, prm_last_col, prm_font_size, prm_bold, prm_fore_color, ImeMode.Disable)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：コンボ型の列・行・セル情報を設定する（セルの値は項目データ）
    '　パラメータ：prm_items     ：表示項目
    '　　　　　　：prm_item_data ：項目データ
    '----------------------------------------------------------------------------------
    Public Sub subSetInfCombo(Optional ByVal prm_intCol As Integer = -1, Optional ByVal prm_intRow As Integer = -1, _
                              Optional ByVal prm_act As clsEnum.e_spd_inf_act = clsEnum.e_spd_inf_act.column_add, _
                              Optional ByVal prm_strHead As String = "", Optional ByVal prm_width As Single = -1, _
                              Optional ByVal prm_lock As Boolean = False, Optional ByVal prm_visible As Boolean = True, _
                              Optional ByVal prm_back_color As Color = Nothing, _
                              Optional ByVal prm_hzn As clsEnum.e_alm_hzn = clsEnum.e_alm_hzn.left, _
                              Optional ByVal prm_vcl As clsEnum.e_alm_vcl = clsEnum.e_alm_vcl.center, _
                              Optional ByVal prm_head_font_size As Integer = 0, Optional ByVal prm_tag As String = "", _
                              Optional ByVal prm_last_col As Boolean = False, Optional ByVal prm_font_size As Integer = 0, _
                              Optional ByVal prm_bold As Boolean = False, Optional ByVal prm_fore_color As Color = Nothing, _
                              Optional ByVal prm_items() As String = Nothing, Optional ByVal prm_item_data() As String = Nothing)
        ' Items are the displayed texts. When ItemData is also given, EditorValue.ItemData makes
        ' the cell store the matching data entry. For example, Items {"Yes","No"} with ItemData
        ' {"1","0"} stores "0" when "No" is chosen.
        Dim objType As New ComboBoxCellType
        If Not IsNothing(prm_items) Then objType.Items = prm_items
        If Not IsNothing(prm_item_data) Then
            objType.ItemData = prm_item_data
            objType.EditorValue = EditorValue.ItemData
        End If
        subSetInfCommon(prm_intRow, prm_intCol, prm_act, objType, prm_strHead, prm_width, prm_lock, prm_visible, prm_back_color, prm_hzn, prm_vcl, _
                        prm_head_font_size, prm_tag, prm_last_col, prm_font_size, prm_bold, prm_fore_color, ImeMode.Disable)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：日付型の列・行・セル情報を設定する
    '　パラメータ：prm_null_text      ：値が無い時の初期値（""は設定なし）
    '　　　　　　：prm_format         ：表示書式
    '　　　　　　：prm_drop_down      ：カレンダーボタン
    '　　　　　　：prm_spin           ：スピンボタン
    '　　　　　　：prm_strMinDate, prm_strMaxDate ：日付範囲（""は設定なし）
    '----------------------------------------------------------------------------------
    Public Sub subSetInfDate(Optional ByVal prm_intCol As Integer = -1, Optional ByVal prm_intRow As Integer = -1, _
                             Optional ByVal prm_act As clsEnum.e_spd_inf_act = clsEnum.e_spd_inf_act.column_add, _
                             Optional ByVal prm_strHead As String = "", Optional ByVal prm_width As Single = -1, _
                             Optional ByVal prm_lock As Boolean = False, Optional ByVal prm_visible As Boolean = True, _
                             Optional ByVal prm_back_color As Color = Nothing, _
                             Optional ByVal prm_hzn As clsEnum.e_alm_hzn = clsEnum.e_alm_hzn.center, _
                             Optional ByVal prm_vcl As clsEnum.e_alm_vcl = clsEnum.e_alm_vcl.center, _
                             Optional ByVal prm_head_font_size As Integer = 0, Optional ByVal prm_tag As String = "", _
                             Optional ByVal prm_last_col As Boolean = False, Optional ByVal prm_font_size As Integer = 0, _
                             Optional ByVal prm_bold As Boolean = False, Optional ByVal prm_fore_color As Color = Nothing, _
                             Optional ByVal prm_null_text As String = "", Optional ByVal prm_format As String = "yyyy/MM/dd", _
                             Optional ByVal prm_drop_down As Boolean = False, Optional ByVal prm_spin As Boolean = False, _
                             Optional ByVal prm_strMinDate As String = "", Optional ByVal prm_strMaxDate As String = "")
        Dim objType As New DateTimeCellType
        ' UserDefined has to be selected for UserDefinedFormat to take effect. The default pattern
        ' is yyyy/MM/dd.
        objType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        objType.UserDefinedFormat = prm_format
        objType.DropDownButton = prm_drop_down
        objType.SpinButton = prm_spin
        ' The date strings are converted with CDate, which follows the current culture. An empty
        ' string skips the setting, and text that cannot be converted throws to the caller,
        ' because this method has no Try.
        If prm_strMinDate <> "" Then objType.MinimumDate = CDate(prm_strMinDate)
        If prm_strMaxDate <> "" Then objType.MaximumDate = CDate(prm_strMaxDate)
        If prm_null_text <> "" Then objType.DefaultDateTime = CDate(prm_null_text)
        subSetInfCommon(prm_intRow, prm_intCol, prm_act, objType, prm_strHead, prm_width, prm_lock, prm_visible, prm_back_color, prm_hzn, prm_vcl, _
                        prm_head_font_size, prm_tag, prm_last_col, prm_font_size, prm_bold, prm_fore_color, ImeMode.Disable)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：数値セルの最大値・最小値を設定する（小数桁は最大値の桁から決める）
    '　パラメータ：prm_max ：最大値（例 9999.99 なら小数2桁）
    '　　　　　　：prm_min ：最小値
    '----------------------------------------------------------------------------------
    Public Sub subSetKeta(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                          ByVal prm_max As Double, Optional ByVal prm_min As Double = 0)
        ' The old number type is read only to carry its NullDisplay over. Separator, spin
        ' increment and every other setting of the old type return to the defaults of the new
        ' type.
        Dim objOld As NumberCellType = TryCast(spdList_Sheet1.GetCellType(prm_intRow, prm_intCol), NumberCellType)
        Dim objType As New NumberCellType
        ' Invariant culture guarantees "." as the decimal separator whatever the machine's locale.
        ' Example: 9999.99 splits into "9999" and "99", which gives 2 decimal places; 1000 gives a
        ' single piece and 0 places.
        Dim strMax() As String = prm_max.ToString(Globalization.CultureInfo.InvariantCulture).Split("."c)

        If Not IsNothing(objOld) Then objType.NullDisplay = objOld.NullDisplay
        objType.DecimalPlaces = If(strMax.Length > 1, strMax(1).Length, 0)
        objType.MaximumValue = prm_max
        objType.MinimumValue = prm_min
        ' The type is set on the single cell, so it overrides any column-level number type for
        ' that cell only.
        spdList_Sheet1.Cells(prm_intRow, prm_intCol).CellType = objType
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：セルの文字・色・タグ・ロックを設定する
    '　パラメータ：prm_strText     ：文字（Nothingは変更なし。ボタンセルはボタンの文字）
    '　　　　　　：prm_fore_color  ：文字色（省略時は変更なし）
    '　　　　　　：prm_font_size   ：フォントサイズ（0以下は変更なし）
    '　　　　　　：prm_vcl         ：垂直アライメント（e_alm_vclの値、範囲外は変更なし）
    '　　　　　　：prm_bold        ：1=太字 0=標準（他は変更なし）
    '　　　　　　：prm_back_color  ：背景色（ボタンセルはボタン色）
    '　　　　　　：prm_back_color2 ：ボタンセルのグラデーション色
    '　　　　　　：prm_tag         ：タグ（""は変更なし）
    '　　　　　　：prm_input       ：True=入力可 False=ロック
    '　　　　　　：prm_hzn         ：水平アライメント（範囲外は変更なし）
    '----------------------------------------------------------------------------------
    Public Sub subSetCellText(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                              Optional ByVal prm_strText As String = Nothing, _
                              Optional ByVal prm_fore_color As Color = Nothing, _
                              Optional ByVal prm_font_size As Integer = 0, _
                              Optional ByVal prm_vcl As Integer = 99, _
                              Optional ByVal prm_bold As Integer = 99, _
                              Optional ByVal prm_back_color As Color = Nothing, _
                              Optional ByVal prm_back_color2 As Color = Nothing, _
                              Optional ByVal prm_tag As String = "", _
                              Optional ByVal prm_input As Boolean = True, _
                              Optional ByVal prm_hzn As clsEnum.e_alm_hzn = 0)
        Dim objCell As Cell = spdList_Sheet1.Cells(prm_intRow, prm_intCol)
        ' TryCast gives Nothing for every cell that is not a button, which selects the Else branch
        ' below.
        Dim objBtn As ButtonCellType = TryCast(spdList_Sheet1.GetCellType(prm_intRow, prm_intCol), ButtonCellType)
        ' The flag is saved here, raised in the Try and restored in the Finally, so the changes
        ' below are made with it set.
        Dim blnExec As Boolean = pri_blnExecFlg
        Try
            pri_blnExecFlg = True
            ' Button text and colours belong to the cell type. Changing a column-level type would
            ' change every row, so each button cell gets its own copy.
            If Not IsNothing(objBtn) Then
                ' ボタンは型をセル単位に複製して文字・色を持たせる
                Dim objNew As New ButtonCellType
                ' Nothing keeps the current caption, while "" clears it. Only the text, picture
                ' and the two colours are copied; other properties of the original button type
                ' fall back to defaults.
                objNew.Text = If(IsNothing(prm_strText), objBtn.Text, prm_strText)
                objNew.Picture = objBtn.Picture
                ' For buttons, the background colour becomes the button face colour and the cell
                ' background is left untouched.
                objNew.ButtonColor = If(prm_back_color.Name <> "0", prm_back_color, objBtn.ButtonColor)
                objNew.ButtonColor2 = If(prm_back_color2.Name <> "0", prm_back_color2, objBtn.ButtonColor2)
                objCell.CellType = objNew
            Else
                ' For ordinary cells, Nothing leaves the text unchanged, whereas "" clears it.
                If Not IsNothing(prm_strText) Then objCell.Text = prm_strText
                If prm_back_color.Name <> "0" Then objCell.BackColor = prm_back_color
            End If
            ' The text colour is applied to buttons and ordinary cells alike. A default colour
            ' leaves it unchanged.
            If prm_fore_color.Name <> "0" Then objCell.ForeColor = prm_fore_color
            ' The default 99 for prm_bold means unchanged. Example: prm_bold 0 with size 0
            ' rebuilds the font at the control's size in regular style, which removes bold from
            ' the cell.
            If prm_font_size > 0 OrElse prm_bold = 0 OrElse prm_bold = 1 Then
                objCell.Font = New Font(spdList.Font.Name, If(prm_font_size > 0, prm_font_size, spdList.Font.Size), If(prm_bold = 1, FontStyle.Bold, FontStyle.Regular))
            End If
            ' The default 99 lies outside the e_alm_vcl range, so by default the vertical
            ' alignment is left alone.
            If prm_vcl >= clsEnum.e_alm_vcl.top AndAlso prm_vcl <= clsEnum.e_alm_vcl.botom Then objCell.VerticalAlignment = CType(prm_vcl, CellVerticalAlignment)
            If prm_hzn >= clsEnum.e_alm_hzn.left AndAlso prm_hzn <= clsEnum.e_alm_hzn.right Then objCell.HorizontalAlignment = CType(CInt(prm_hzn), CellHorizontalAlignment)
            If Not IsNothing(prm_tag) AndAlso prm_tag <> "" Then objCell.Tag = prm_tag
            ' Locked is written on every call. Calling without prm_input therefore unlocks the
            ' cell, because its default is True.
            objCell.Locked = Not prm_input
        Finally
            ' Restores the flag saved on entry, even if one of the assignments above throws.
            pri_blnExecFlg = blnExec
        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：式を設定する（列・行・セル単位）
    '----------------------------------------------------------------------------------
    Public Sub subSetFormula(ByVal prm_tani As clsEnum.e_spd_set_tani, ByVal prm_formula As String, _
                             ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
        ' 列単位は列の全セル、行単位は行の全セルに設定する
        With spdList_Sheet1
            ' Unit col walks every current row of column prm_intCol and ignores prm_intRow. Unit
            ' row walks every column of prm_intRow. Any other unit sets one cell. For example, col
            ' on 3 rows and column 2 sets cells (0,2), (1,2) and (2,2); rows added later get no
            ' formula.
            For r As Integer = If(prm_tani = clsEnum.e_spd_set_tani.col, 0, prm_intRow) To If(prm_tani = clsEnum.e_spd_set_tani.col, .RowCount - 1, prm_intRow)
                For c As Integer = If(prm_tani = clsEnum.e_spd_set_tani.row, 0, prm_intCol) To If(prm_tani = clsEnum.e_spd_set_tani.row, .ColumnCount - 1, prm_intCol)
                    .Cells(r, c).Formula = prm_formula
                Next
            Next
        End With
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：セルを結合する
    '　パラメータ：prm_col_head  ：True=列見出しのセル False=データのセル
    '　　　　　　：prm_strText   ：結合セルの文字（""は変更なし）
    '　　　　　　：prm_font_size ：フォントサイズ（0は変更なし）
    '----------------------------------------------------------------------------------
    Public Sub subAddColumnSpanCell(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                                    ByVal prm_row_cnt As Integer, ByVal prm_col_cnt As Integer, _
                                    Optional ByVal prm_col_head As Boolean = True, _
                                    Optional ByVal prm_strText As String = "", _
                                    Optional ByVal prm_font_size As Integer = 0)
        ' Header cells get their spans directly through RowSpan and ColumnSpan, while data cells
        ' use AddSpanCell. For example, (0, 2, 1, 3) with prm_col_head makes header row 0 cover
        ' columns 2 to 4.
        Dim objCell As Cell
        If prm_col_head Then
            objCell = spdList_Sheet1.ColumnHeader.Cells(prm_intRow, prm_intCol)
            objCell.RowSpan = prm_row_cnt
            objCell.ColumnSpan = prm_col_cnt
        Else
            spdList_Sheet1.AddSpanCell(prm_intRow, prm_intCol, prm_row_cnt, prm_col_cnt)
            objCell = spdList_Sheet1.Cells(prm_intRow, prm_intCol)
        End If
        ' The text goes into the top-left cell of the span. An empty string keeps the existing
        ' text.
        If Not IsNothing(prm_strText) AndAlso prm_strText <> "" Then objCell.Text = prm_strText
        If prm_font_size > 0 Then objCell.Font = New Font(spdList.Font.Name, prm_font_size)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：連番を振る（prm_start_row行目を1として最終行まで）
    '----------------------------------------------------------------------------------
    Public Sub subSetAutoNo(ByVal prm_intCol As Integer, Optional ByVal prm_start_row As Integer = 0)
        ' The processing flag is raised for the whole loop and then put back to the value it had
        ' on entry.
        Dim blnExec As Boolean = pri_blnExecFlg
        pri_blnExecFlg = True
        For i As Integer = prm_start_row To spdList_Sheet1.RowCount - 1
            ' Numbers start at 1 in prm_start_row. For example, start 2 on 5 rows writes 1, 2 and
            ' 3 into rows 2 to 4, and rows before the start are left alone.
            spdList_Sheet1.SetValue(i, prm_intCol, i - prm_start_row + 1)
        Next
        pri_blnExecFlg = blnExec
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：範囲の背景色を設定する
    '----------------------------------------------------------------------------------
    Public Sub subSetBackColor(ByVal prm_intRow1 As Integer, ByVal prm_intCol1 As Integer, _
                               ByVal prm_intRow2 As Integer, ByVal prm_intCol2 As Integer, ByVal prm_color As Color)
        ' A reversed range, such as rows 5 to 3, returns without changing anything.
        If prm_intRow2 < prm_intRow1 OrElse prm_intCol2 < prm_intCol1 Then Exit Sub
        spdList_Sheet1.Cells(prm_intRow1, prm_intCol1, prm_intRow2, prm_intCol2).BackColor = prm_color
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：列幅を設定する（prm_intCol2省略時は1列）
    '----------------------------------------------------------------------------------
    Public Sub subSetColWidth(ByVal prm_intCol1 As Integer, Optional ByVal prm_intCol2 As Integer = -1, _
                              Optional ByVal prm_width As Single = 0)
        ' A negative end column limits the change to one column. An end smaller than the start
        ' makes the loop run zero times, and the default width 0 collapses the columns.
        For i As Integer = prm_intCol1 To If(prm_intCol2 < 0, prm_intCol1, prm_intCol2)
            spdList_Sheet1.Columns(i).Width = prm_width
        Next
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：セルの罫線を引く（prm_line_kind=Noneで消す）
    '　パラメータ：prm_intRow2, prm_intCol2 ：終了位置（-1は開始と同じ）
    '　　　　　　：prm_left..prm_bottom     ：引く辺
    '----------------------------------------------------------------------------------
    Public Sub subDrawLine(ByVal prm_intRow1 As Integer, ByVal prm_intCol1 As Integer, _
                           ByVal prm_intRow2 As Integer, ByVal prm_intCol2 As Integer, _
                           ByVal prm_left As Boolean, ByVal prm_top As Boolean, ByVal prm_right As Boolean, ByVal prm_bottom As Boolean, _
                           ByVal prm_line_kind As clsEnum.e_spd_line_kind, ByVal prm_color As Color)
        ' A negative end position collapses the range to the start cell, so (3, 2, -1, -1) draws
        ' around one cell.
        Dim intRow2 As Integer = If(prm_intRow2 < 0, prm_intRow1, prm_intRow2)
        Dim intCol2 As Integer = If(prm_intCol2 < 0, prm_intCol1, prm_intCol2)
        Dim objNone As New ComplexBorderSide(ComplexBorderSideStyle.None)
        ' The line kind is cast by number to ComplexBorderSideStyle, so e_spd_line_kind values
        ' must line up with that library enumeration.
        Dim objSide As New ComplexBorderSide(prm_color, CType(prm_line_kind, ComplexBorderSideStyle))

        ' None removes the border of the whole range regardless of the four side flags.
        If prm_line_kind = clsEnum.e_spd_line_kind.None Then
            spdList_Sheet1.Cells(prm_intRow1, prm_intCol1, intRow2, intCol2).Border = Nothing
        Else
            ' Sides that are not flagged get an explicit None side, so a new border replaces any
            ' earlier lines on those sides. For example, left and bottom flags give an L-shaped
            ' frame.
            spdList_Sheet1.Cells(prm_intRow1, prm_intCol1, intRow2, intCol2).Border = _
                New ComplexBorder(If(prm_left, objSide, objNone), If(prm_top, objSide, objNone), _
                                  If(prm_right, objSide, objNone), If(prm_bottom, objSide, objNone))
        End If
    End Sub
#End Region

#Region "スプレッドの状態設定"
    '----------------------------------------------------------------------------------
    '　処理概要　：アクティブセルを先頭表示行の編集開始列に設定する
    '----------------------------------------------------------------------------------
    Public Sub subSetActiveCell()
        ' An empty sheet has no cell to activate, so the method returns before calling the
        ' positional overload.
        If spdList_Sheet1.RowCount = 0 OrElse spdList_Sheet1.ColumnCount = 0 Then Exit Sub
        ' Activates the first displayed row at the edit start column. A stored value of -1 or 0
        ' both land on column 0.
        subSetActiveCell(fncGetTopRow(), If(pri_edit_start_col_no > 0, pri_edit_start_col_no, 0))
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：処理中フラグの設定（処理中はイベントを上げない。省略時は処理終了）
    '----------------------------------------------------------------------------------
    Public Sub subSetExecFlg(Optional ByVal prm_exec As Boolean = False)
        ' The flag is overwritten directly, unlike the save-and-restore pattern used by the
        ' methods in this file.
        pri_blnExecFlg = prm_exec
        ' 読込が終わった時点をUndoの起点にする
        If Not prm_exec AndAlso pri_blnUndoUse AndAlso IsNothing(pri_UndoSeq) Then subAddUndoSeq(True)
    End Sub

    Public Sub subSetTopRow(ByVal prm_intRow As Integer)
        ' Negative rows are raised to 0. Viewport 0 is the one fncGetTopRow and GetRowIndexFromY
        ' read from.
        spdList.SetViewportTopRow(0, Math.Max(prm_intRow, 0))
    End Sub

    Public Sub subSetLeftCol(ByVal prm_intCol As Integer)
        ' Negative columns are raised to 0. GetColumnIndexFromX counts scrolled columns from this
        ' viewport's left column.
        spdList.SetViewportLeftColumn(0, Math.Max(prm_intCol, 0))
    End Sub

    Public Sub subSetFrozonCol(ByVal prm_col_cnt As Integer)
        ' fncGetFrozenWidth, fncGetCellRectangle and GetColumnIndexFromX all read this count.
        spdList_Sheet1.FrozenColumnCount = prm_col_cnt
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：スクロールバーの表示（必要時表示／非表示）
    '----------------------------------------------------------------------------------
    Public Sub subSetScrollvar(ByVal prm_hzn As Boolean, ByVal prm_vcl As Boolean)
        spdList.HorizontalScrollBarPolicy = If(prm_hzn, ScrollBarPolicy.AsNeeded, ScrollBarPolicy.Never)
        ' Uses the same AsNeeded/Never mapping as subSetInit.
        spdList.VerticalScrollBarPolicy = If(prm_vcl, ScrollBarPolicy.AsNeeded, ScrollBarPolicy.Never)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：スクロールバーの表示（常に表示／非表示）
    '----------------------------------------------------------------------------------
    Public Sub subSetScrollvarAlways(ByVal prm_hzn As Boolean, ByVal prm_vcl As Boolean)
        spdList.HorizontalScrollBarPolicy = If(prm_hzn, ScrollBarPolicy.Always, ScrollBarPolicy.Never)
        ' Unlike subSetScrollvar, True keeps the bar visible even when nothing overflows.
        spdList.VerticalScrollBarPolicy = If(prm_vcl, ScrollBarPolicy.Always, ScrollBarPolicy.Never)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：アクティブセルの枠線の表示
    '　パラメータ：prm_visible ：表示
    '　　　　　　：prm_width   ：線の太さ
    '----------------------------------------------------------------------------------
    Public Sub subSetFocusLine(ByVal prm_visible As Boolean, ByVal prm_width As Integer)
        ' Hiding is done with a line width of 0. A new renderer replaces the old one on each call.
        spdList.FocusRenderer = New DefaultFocusIndicatorRenderer(If(prm_visible, prm_width, 0))
    End Sub

    Public Sub subSetVisualStyle(ByVal prm_style As FarPoint.Win.VisualStyles)
        spdList.VisualStyles = prm_style
    End Sub

    Public Sub subSetCursol(ByVal prm_cursor As Cursor)
        spdList.Cursor = prm_cursor
    End Sub

    Public Sub subSetFocus()
        spdList.Focus()
    End Sub

    Public Sub subClearSelection()
        spdList_Sheet1.ClearSelection()
    End Sub
#End Region

#Region "スプレッドの状態取得"
    Public Function fncGetActiveRowIndex() As Integer
        Return spdList_Sheet1.ActiveRowIndex
    End Function

    Public Function fncGetActiveColIndex() As Integer
        Return spdList_Sheet1.ActiveColumnIndex
    End Function

    Public Function fncGetTopRow() As Integer
        ' The first displayed row of viewport 0. GetRowIndexFromY starts counting rows from it.
        Return spdList.GetViewportTopRow(0)
    End Function

    Public Function fncGetExecFlg() As Boolean
        Return pri_blnExecFlg
    End Function

    ''' <summary>セルを編集中ならTrue</summary>
    Public Function fncGetEditMode() As Boolean
        ' An editing control exists only while a cell editor is open, so its presence marks edit
        ' mode.
        Return Not IsNothing(spdList.EditingControl)
    End Function

    Public Function fncGetVclSrlBarWidth() As Integer
        Return spdList.VerticalScrollBar.Size.Width
    End Function

    ''' <summary>見出しと表示行の高さの合計（枠線込み）</summary>
    Public Function fncGetHeight() As Integer
        ' Starts at 2 for the frame. Example: one header row of 20 and three visible rows of 20
        ' give 2 + 20 + 60 = 82.
        Dim sngHeight As Single = 2
        With spdList_Sheet1
            ' Header rows are added only when the header is shown.
            If .ColumnHeaderVisible Then
                For i As Integer = 0 To .ColumnHeader.RowCount - 1
                    sngHeight += .ColumnHeader.Rows(i).Height
                Next
            End If
            For i As Integer = 0 To .RowCount - 1
                ' Hidden rows are skipped, so the result is the height the visible content needs.
                If .GetRowVisible(i) Then sngHeight += .Rows(i).Height
            Next
        End With
        ' Rounds up, so 82.4 becomes 83 and the content is not clipped.
        Return CInt(Math.Ceiling(sngHeight))
    End Function

    ''' <summary>表示中の固定列の幅の合計</summary>
    Public Function fncGetFrozenWidth() As Integer
        Dim sngWidth As Single = 0
        With spdList_Sheet1
            For i As Integer = 0 To .FrozenColumnCount - 1
                ' Only visible frozen columns are summed. CInt then rounds to the nearest whole
                ' number, with halves going to even, unlike the rounding up in fncGetHeight.
                If .Columns(i).Visible Then sngWidth += .Columns(i).Width
            Next
        End With
        Return CInt(sngWidth)
    End Function

    Public Function fncGetRowVisible(ByVal prm_intRow As Integer) As Boolean
        ' The short-circuit keeps GetRowVisible from seeing an index past the end. For example,
        ' row 5 on a 5-row sheet returns False, which fncGetSelection relies on.
        Return prm_intRow < spdList_Sheet1.RowCount AndAlso spdList_Sheet1.GetRowVisible(prm_intRow)
    End Function

    Public Function fncGetColVisible(ByVal prm_intCol As Integer) As Boolean
        Return spdList_Sheet1.Columns(prm_intCol).Visible
    End Function

    Public Function fncGetColTag(ByVal prm_intCol As Integer) As String
        ' A column without a tag returns "" instead of Nothing.
        Return If(IsNothing(spdList_Sheet1.Columns(prm_intCol).Tag), "", spdList_Sheet1.Columns(prm_intCol).Tag.ToString)
    End Function

    Public Function fncGetCellLock(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) As Boolean
        Return spdList_Sheet1.Cells(prm_intRow, prm_intCol).Locked
    End Function

    Public Function fncGetCellBackColor(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) As Color
        Return spdList_Sheet1.Cells(prm_intRow, prm_intCol).BackColor
    End Function

    Public Function fncGetCellRectangle(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) As Rectangle
        ' 固定列は左側のビューポート（-1）にある
        Return spdList.GetCellRectangle(0, If(prm_intCol < spdList_Sheet1.FrozenColumnCount, -1, 0), prm_intRow, prm_intCol)
    End Function

    Public Function fncGetCellType(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) As clsEnum.e_spd_cell_typ
        ' A button type is checked first. Anything not listed, including a cell with no cell type,
        ' is reported as text.
        Dim objType As Object = spdList_Sheet1.GetCellType(prm_intRow, prm_intCol)
        If TypeOf objType Is ButtonCellType Then Return clsEnum.e_spd_cell_typ.btn
        If TypeOf objType Is NumberCellType Then Return clsEnum.e_spd_cell_typ.num
        If TypeOf objType Is CheckBoxCellType Then Return clsEnum.e_spd_cell_typ.chk
        If TypeOf objType Is ComboBoxCellType Then Return clsEnum.e_spd_cell_typ.cmb
        If TypeOf objType Is MultiColumnComboBoxCellType Then Return clsEnum.e_spd_cell_typ.mlt_cmb
        If TypeOf objType Is DateTimeCellType Then Return clsEnum.e_spd_cell_typ.date_time
        Return clsEnum.e_spd_cell_typ.text
    End Function

    '----------------------------------------------------------------------------------
    '　処理概要　：セルの表示文字を取得する
    '　パラメータ：prm_intRow, prm_intCol ：省略時（-1）はアクティブセル
    '　　　　　　：prm_trim ：True=前後の空白を除く
    '----------------------------------------------------------------------------------
    Public Function fncGetText(Optional ByVal prm_intRow As Integer = -1, Optional ByVal prm_intCol As Integer = -1, _
                               Optional ByVal prm_trim As Boolean = True) As String
        ' -1 for the row or the column takes the active cell's index for that axis. GetText
        ' returns the formatted display text, not the stored value.
        Dim strText As String = spdList_Sheet1.GetText(If(prm_intRow < 0, spdList_Sheet1.ActiveRowIndex, prm_intRow), _
                                                       If(prm_intCol < 0, spdList_Sheet1.ActiveColumnIndex, prm_intCol))
        If IsNothing(strText) Then Return ""
        ' Trim here is the Visual Basic function and removes spaces only. fncGetCellText uses
        ' String.Trim for button captions, which also removes other whitespace.
        Return If(prm_trim, Trim(strText), strText)
    End Function

    ''' <summary>ボタンセルはボタンの文字、他はfncGetTextと同じ</summary>
    Public Function fncGetCellText(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                                   Optional ByVal prm_trim As Boolean = True) As String
        Dim objBtn As ButtonCellType = TryCast(spdList_Sheet1.GetCellType(prm_intRow, prm_intCol), ButtonCellType)
        ' Cells that are not buttons are delegated to fncGetText, so their result follows its
        ' trimming rule.
        If IsNothing(objBtn) Then Return fncGetText(prm_intRow, prm_intCol, prm_trim)
        ' A button with no caption returns "" instead of Nothing.
        Dim strText As String = If(IsNothing(objBtn.Text), "", objBtn.Text)
        Return If(prm_trim, strText.Trim, strText)
    End Function

    '----------------------------------------------------------------------------------
    '　処理概要　：セルの値を取得する（値が無い時はNothing）
    '　パラメータ：prm_trim ：True=文字列の値は前後の空白を除く
    '----------------------------------------------------------------------------------
    Public Function fncGetValue(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, _
                                Optional ByVal prm_trim As Boolean = True) As Object
        Dim objValue As Object = spdList_Sheet1.Cells(prm_intRow, prm_intCol).Value
        ' Only string values are trimmed. Numbers, dates and other values are returned as stored,
        ' and an empty cell returns Nothing.
        If prm_trim AndAlso TypeOf objValue Is String Then Return Trim(CStr(objValue))
        Return objValue
    End Function

    Public Function fncGetTag(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) As Object
        Return spdList_Sheet1.Cells(prm_intRow, prm_intCol).Tag
    End Function

    ''' <summary>チェックボックスの状態（1=チェックあり 0=なし）</summary>
    Public Function fncGetCheck(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) As Integer
        Dim objValue As Object = spdList_Sheet1.Cells(prm_intRow, prm_intCol).Value
        ' An empty cell counts as unchecked.
        If IsNothing(objValue) Then Return 0
        ' Booleans are excluded because IsNumeric accepts them. Other numbers map any non-zero
        ' value to 1, so 2 gives 1 and 0 gives 0.
        If IsNumeric(objValue) AndAlso Not TypeOf objValue Is Boolean Then Return If(CDbl(objValue) <> 0, 1, 0)
        ' Booleans and text are compared to "True" without case. True or "true" give 1, and
        ' anything else, such as "False" or "x", gives 0.
        Return If(String.Equals(objValue.ToString, "True", StringComparison.OrdinalIgnoreCase), 1, 0)
    End Function

    '----------------------------------------------------------------------------------
    '　処理概要　：選択範囲を取得する（行・列全体の選択は実際の範囲に直す）
    '　パラメータ：prm_active ：選択が無い時にアクティブセルを返す
    '----------------------------------------------------------------------------------
    Public Function fncGetSelection(Optional ByVal prm_active As Boolean = True) As clsShard.srtListSelection()
        Dim objSel() As CellRange = spdList_Sheet1.GetSelections()
        ' Declared as a zero-length array, so an empty result is never Nothing and callers can
        ' loop over it directly.
        Dim srtRet(-1) As clsShard.srtListSelection
        Dim intCnt As Integer = If(IsNothing(objSel), 0, objSel.Length)

        ' With no selection, the result is empty when the active cell is not wanted or the sheet
        ' has no rows; otherwise the active cell is returned as a 1x1 range.
        If intCnt = 0 Then
            If Not prm_active OrElse spdList_Sheet1.RowCount = 0 Then Return srtRet
            objSel = New CellRange() {New CellRange(spdList_Sheet1.ActiveRowIndex, spdList_Sheet1.ActiveColumnIndex, 1, 1)}
            intCnt = 1
        End If
        ReDim srtRet(intCnt - 1)
        For i As Integer = 0 To intCnt - 1
            With srtRet(i)
                ' A whole-column selection has row -1 and a whole-row selection has column -1.
                ' Example: column 3 selected on 10 rows gives row_no 0, row_cnt 10, col_no 3 and
                ' col_cnt 1.
                .row_no = If(objSel(i).Row < 0, 0, objSel(i).Row)
                .row_cnt = If(objSel(i).Row < 0, spdList_Sheet1.RowCount, objSel(i).RowCount)
                .col_no = If(objSel(i).Column < 0, 0, objSel(i).Column)
                .col_cnt = If(objSel(i).Column < 0, spdList_Sheet1.ColumnCount, objSel(i).ColumnCount)
                ' Counts only visible rows in the range. fncGetRowVisible returns False past the
                ' last row, so out-of-range indices add nothing.
                .disp_row_cnt = 0
                For r As Integer = .row_no To .row_no + .row_cnt - 1
                    If fncGetRowVisible(r) Then .disp_row_cnt += 1
                Next
            End With
        Next
        Return srtRet
    End Function

    ''' <summary>複数行が選択されていればTrue</summary>
    Public Function fncChkBlockSelected() As Boolean
        ' Adds up the row counts of all ranges without the active-cell fallback. No selection
        ' gives 0, so the result is False, and two separate one-row ranges give 2, so it is True.
        Dim intRows As Integer = 0
        For Each srtSel As clsShard.srtListSelection In fncGetSelection(False)
            intRows += srtSel.row_cnt
        Next
        Return intRows > 1
    End Function
#End Region

#Region "Undo・Redo"
    ''' <summary>
    ''' An index of -1 makes the next subAddUndoSeq store its snapshot at position 0, and a count of
    ''' 0 means nothing can be redone.
    ''' </summary>
    Private Sub subClearUndo()
        pri_UndoSeq = Nothing
        pri_UndoActiveIdx = -1
        pri_UndoMaxCnt = 0
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：現在の一覧をUndo・Redoの履歴に加える（現在位置より後は捨てる）
    '　パラメータ：prm_init ：True=履歴を消して起点にする
    '----------------------------------------------------------------------------------
    Public Sub subAddUndoSeq(ByVal prm_init As Boolean)
        Dim srtSnap As srtUndo
        Dim objBtn As ButtonCellType

        ' Marks Undo as in use, which lets subSetExecFlg start a new history after a later data
        ' load.
        pri_blnUndoUse = True
        If prm_init Then subClearUndo()
        With spdList_Sheet1
            ' With 0 rows this ReDim gives a zero-length array rather than Nothing, and 0 columns
            ' likewise give empty cell arrays.
            ReDim srtSnap.row(.RowCount - 1)
            For r As Integer = 0 To .RowCount - 1
                ReDim srtSnap.row(r).cell(.ColumnCount - 1)
                For c As Integer = 0 To .ColumnCount - 1
                    With srtSnap.row(r).cell(c)
                        ' Only value, tag, lock, text colour and button caption are captured, so
                        ' Undo restores nothing else, such as background colour, font or cell
                        ' type.
                        .Value = spdList_Sheet1.Cells(r, c).Value
                        .Tag = spdList_Sheet1.Cells(r, c).Tag
                        .Locked = spdList_Sheet1.Cells(r, c).Locked
                        .ForeColor = spdList_Sheet1.Cells(r, c).ForeColor
                        objBtn = TryCast(spdList_Sheet1.GetCellType(r, c), ButtonCellType)
                        ' Cells that are not buttons store Nothing here, which lets subRestoreUndo
                        ' skip them when restoring captions.
                        .BtnText = If(IsNothing(objBtn), Nothing, objBtn.Text)
                    End With
                Next
            Next
        End With
        ' Later snapshots are discarded. Example: with snapshots 0 to 3 and Undo back to 1, a new
        ' snapshot goes to 2, the count becomes 3, and the old 3 is dropped.
        pri_UndoActiveIdx += 1
        pri_UndoMaxCnt = pri_UndoActiveIdx + 1
        ' ReDim Preserve keeps the earlier snapshots and can shrink the array when redo entries
        ' are discarded.
        ReDim Preserve pri_UndoSeq(pri_UndoActiveIdx)
        pri_UndoSeq(pri_UndoActiveIdx) = srtSnap
        ' Passes whether this snapshot opened a new history, so listeners can reset their Undo and
        ' Redo state.
        RaiseEvent evtUndoSeqAdd(prm_init)
    End Sub

    ''' <summary>履歴の1つ前に戻す。prm_pre/prm_nextにさらに戻せるか・やり直せるかを返す</summary>
    Public Sub subUndo(ByRef prm_pre As Boolean, ByRef prm_next As Boolean)
        ' Position 0 is the starting point, and Undo does not go below it. Example: at 2 of 3
        ' snapshots, Undo moves to 1, and both results become True.
        If pri_UndoActiveIdx > 0 Then
            pri_UndoActiveIdx -= 1
            subRestoreUndo(pri_UndoSeq(pri_UndoActiveIdx))
        End If
        ' The results are recomputed even when nothing moved, so a call at position 0 reports that
        ' no further undo is possible.
        prm_pre = pri_UndoActiveIdx > 0
        prm_next = pri_UndoActiveIdx < pri_UndoMaxCnt - 1
    End Sub

    ''' <summary>Undoで戻した操作をやり直す</summary>
    Public Sub subRedo(ByRef prm_pre As Boolean, ByRef prm_next As Boolean)
        ' Redo stops at the newest snapshot, which is the count minus 1.
        If pri_UndoActiveIdx < pri_UndoMaxCnt - 1 Then
            pri_UndoActiveIdx += 1
            subRestoreUndo(pri_UndoSeq(pri_UndoActiveIdx))
        End If
        prm_pre = pri_UndoActiveIdx > 0
        prm_next = pri_UndoActiveIdx < pri_UndoMaxCnt - 1
    End Sub

    ''' <summary>
    ''' Cells are restored with the processing flag raised, and the flag's previous value is put
    ''' back in Finally.
    ''' </summary>
    Private Sub subRestoreUndo(ByVal prm_snap As srtUndo)
        Dim blnExec As Boolean = pri_blnExecFlg
        Dim objBtn As ButtonCellType
        pri_blnExecFlg = True
        Try
            ' The row count is set to the snapshot's count. Rows added since then are removed, and
            ' removed rows come back empty before being filled below.
            spdList_Sheet1.RowCount = If(IsNothing(prm_snap.row), 0, prm_snap.row.Length)
            For r As Integer = 0 To spdList_Sheet1.RowCount - 1
                ' Columns are limited to the smaller of the snapshot width and the current count.
                ' Example: a 5-column snapshot on a 4-column sheet restores columns 0 to 3.
                For c As Integer = 0 To Math.Min(prm_snap.row(r).cell.Length, spdList_Sheet1.ColumnCount) - 1
                    With prm_snap.row(r).cell(c)
                        spdList_Sheet1.Cells(r, c).Value = .Value
                        spdList_Sheet1.Cells(r, c).Tag = .Tag
                        spdList_Sheet1.Cells(r, c).Locked = .Locked
                        spdList_Sheet1.Cells(r, c).ForeColor = .ForeColor
                        objBtn = TryCast(spdList_Sheet1.GetCellType(r, c), ButtonCellType)
                        ' Captions are restored through subSetCellText only when they differ.
                        ' Passing Not .Locked keeps that method's lock write equal to the lock
                        ' just restored.
                        If Not IsNothing(objBtn) AndAlso Not IsNothing(.BtnText) AndAlso objBtn.Text <> .BtnText Then
                            subSetCellText(r, c, .BtnText, , , , , , , , Not .Locked)
                        End If
                    End With
                Next
            Next
        Finally
            pri_blnExecFlg = blnExec
        End Try
    End Sub
#End Region

#Region "内部処理（座標・文字列）"
    ''' <summary>Y座標の行（見出し上は-1）。固定行は使わない前提で先頭表示行から数える</summary>
    Private Function GetRowIndexFromY(ByVal sheet As SheetView, ByVal y As Integer) As Integer
        ' Heights are added from the top of the header. A y inside the header returns -1. Example:
        ' header 20 and rows of 20 from top row 5 give -1 for y 15, row 5 for y 30 and row 6 for y
        ' 45.
        Dim sngY As Single = 0
        If sheet.ColumnHeaderVisible Then
            For i As Integer = 0 To sheet.ColumnHeader.RowCount - 1
                sngY += sheet.ColumnHeader.Rows(i).Height
            Next
        End If
        If y < sngY Then Return -1
        For r As Integer = fncGetTopRow() To sheet.RowCount - 1
            ' A hidden row adds no height, and its index is never returned. Below the last row the
            ' loop ends and -1 is returned.
            If sheet.GetRowVisible(r) Then sngY += sheet.Rows(r).Height
            If y < sngY Then Return r
        Next
        Return -1
    End Function

    ''' <summary>X座標の列。固定列の後は先頭表示列から数える</summary>
    Private Function GetColumnIndexFromX(ByVal sheet As SheetView, ByVal x As Integer) As Integer
        Dim sngX As Single = 0
        ' The left column of viewport 0 marks where the scrolling columns start.
        Dim intLeft As Integer = spdList.GetViewportLeftColumn(0)
        For c As Integer = 0 To sheet.ColumnCount - 1
            ' Columns scrolled off to the left are skipped. Example: with 2 frozen columns and
            ' left column 5, the order counted is 0, 1, 5, 6 and so on.
            If c >= sheet.FrozenColumnCount AndAlso c < intLeft Then Continue For
            ' Hidden columns add no width, so their index is never returned; x beyond the last
            ' column gives -1.
            If sheet.Columns(c).Visible Then sngX += sheet.Columns(c).Width
            If x < sngX Then Return c
        Next
        Return -1
    End Function

    Private Function GetCellFromXY(ByVal sheet As SheetView, ByVal e As MouseEventArgs) As CellRange
        ' Either index can be -1 when the point falls outside rows or columns.
        Return New CellRange(GetRowIndexFromY(sheet, e.Y), GetColumnIndexFromX(sheet, e.X), 1, 1)
    End Function

    ''' <summary>文字列をencのバイト数で切る（2バイト文字の途中では切らない）</summary>
    Private Function fncStrCut(ByVal prm_value As String, ByVal prm_max_len As Integer) As String
        ' Bytes are counted one character at a time with enc. Example: if enc encodes "A" and "B"
        ' in one byte each and the next two characters in two bytes each, a limit of 5 keeps the
        ' first three characters, because the fourth would reach 6 bytes.
        Dim intLen As Integer = 0
        If IsNothing(prm_value) Then Return ""
        For i As Integer = 0 To prm_value.Length - 1
            intLen += enc.GetByteCount(prm_value.Substring(i, 1))
            ' The string is cut before the character that would overflow, so the result stays
            ' within the limit. A limit of 0 or less returns "" for any non-empty text.
            If intLen > prm_max_len Then Return prm_value.Substring(0, i)
        Next
        Return prm_value
    End Function
#End Region

End Class
