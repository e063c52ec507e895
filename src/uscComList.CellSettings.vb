' Adds public wrappers to a partial UserControl class that configure and edit a FarPoint Spread
' grid (spdList and its sheet spdList_Sheet1): colours, IME mode, locking, selection, sorting, row
' and column insertion or removal, visibility and cell values. Three things are shared with the
' rest of the class: the active cell, the per-column col_ime_mode table, and the saved colours of
' the highlighted row in pri_blnCurrentRowBackColor. subSetActiveCell ties these together: it
' moves the active cell, sets the IME from col_ime_mode and the cell's lock, then moves the row
' highlight through subSetActiveRowColor. Many setters treat -1 as "use the active row or column"
' and an omitted Color (Color.Empty) as "leave unchanged". Most bodies sit in a Try with an empty
' Catch, so a failure silently skips the rest of that method.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model


Partial Public Class uscComList
    Inherits ComCalLib.uscBaseOrgPnl

#Region "変数、インスタンス定義"

#End Region

    '----------------------------------------------------------------------------------
    '　処理概要　：スプレッドの編集有無による色設定
    '　引数　　　：prm_lock_fore_color :ロック色
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetEnableForeColor(Optional ByVal prm_lock_fore_color As Color = Nothing)
        ' An omitted argument arrives as Color.Empty, so IsEmpty picks DarkGray; an enabled grid
        ' always resets the locked-cell text colour to Black, whatever argument is passed.
        Try
            If Not spdList.Enabled Then
				spdList_Sheet1.LockForeColor = If(prm_lock_fore_color.IsEmpty, System.Drawing.Color.DarkGray, prm_lock_fore_color)
            Else
                spdList_Sheet1.LockForeColor = System.Drawing.Color.Black

            End If

        Catch ex As Exception

        End Try
    End Sub

    'ime_modeの設定
    '----------------------------------------------------------------------------------
    '　処理概要　：ime_modeの設定
    '　引数　　　：prm_imd_mode:モード
    '               PRM_TYP_IME_OFF = 1
    ' 　　　　　　　PRM_IME_ON = 2
    ' 　　　　　　　PRM_IME_DISABLE = 3
    ' 　　　　　　　PRM_IME_ON_HALF = 4
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetImeMode(ByVal prm_imd_mode As System.Windows.Forms.ImeMode)
        Try
            ' Every IME change for the grid in this class passes through here, so the mode is set
            ' on the whole control, not on one cell.
            spdList.ImeMode = prm_imd_mode
        Catch ex As Exception

        End Try
    End Sub

    'ime_modeの設定を再設定
    '----------------------------------------------------------------------------------
    '　処理概要　：ime_modeの設定を再設定
    '　引数　 　 ：なし
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subResetImeMode()
        ' Recomputes the IME for the current active cell; useful after the lock state or
        ' col_ime_mode changes without the active cell moving.
        Try
            Dim intActiveRowNo As Integer
            Dim intActiveColNo As Integer
            Dim blnCellLock As Boolean

            '現在の行、列　を取得
            intActiveRowNo = fncGetActiveRowIndex()
            intActiveColNo = fncGetActiveColIndex()

            blnCellLock = fncGetCellLock(intActiveRowNo, intActiveColNo)  'ロック状態

            ' The net result is only ever On or Disable: an unlocked cell whose column mode is On
            ' gets On; any other column mode, or a locked cell, ends as Disable. The first
            ' subSetImeMode call is overwritten whenever the mode is not On.
            If Not blnCellLock Then
                'ime_modeの設定
                subSetImeMode(col_ime_mode(intActiveColNo))

                'ボタン始め
                If col_ime_mode(intActiveColNo) <> System.Windows.Forms.ImeMode.[On] Then
                    subSetImeMode(System.Windows.Forms.ImeMode.Disable)
                End If

            Else
                subSetImeMode(System.Windows.Forms.ImeMode.Disable)
            End If

        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：セルの参照形式設定
    '　引数　 　 ：なし
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetReferenceStyle()
        Try
            ' R1C1 makes formulas refer to cells by row and column number rather than lettered
            ' columns.
            spdList_Sheet1.ReferenceStyle = ReferenceStyle.R1C1
        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：セル編集モード設定
    '　パラメータ：⑴prm_start   ：[ True  = スタートモードに変更 / False = エンドモードに変更 ]
    '            ：⑵prm_focus   ：エンドモード時スプレッドにフォーカスを移す区分　[ True  = フォーカスを移す ]
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetCellEditing(ByVal prm_start As Boolean, Optional ByVal prm_focus As Boolean = True)
        Try
            ' True starts editing on the active cell without selecting its text; False can first
            ' pull focus to the grid, then commits and ends any edit in progress.
            If prm_start Then
                'スプレッドセル状態チェック
                spdList.StartCellEditing(Nothing, False)
            Else
                'スプレッドにフォーカスを移す
                If prm_focus Then
                    spdList.Focus()
                End If
                spdList.StopCellEditing()
            End If
        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：シートの選択範囲を設定する
    '　パラメータ：prm_row          ：行インデックス
    '               prm_col          ：列インデックス
    '               prm_row_cnt      ：行数
    '               prm_col_cnt      ：列数
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetSelection(ByVal prm_row As Integer, _
                               ByVal prm_col As Integer, _
                               ByVal prm_row_cnt As Integer, _
                               ByVal prm_col_cnt As Integer)

        Try
            ' AddSelection adds a block to the sheet's existing selections rather than replacing
            ' them; the block is prm_row_cnt rows by prm_col_cnt columns, starting at (prm_row,
            ' prm_col).
            spdList_Sheet1.AddSelection(prm_row, prm_col, prm_row_cnt, prm_col_cnt)
        Catch ex As Exception

        End Try

    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：シートをソートする
    '　パラメータ：prm_col          ：カラムインデックス順番
    '               prm_asc          ：並べ順[ True  = 昇順 / False = 降順 ]
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSortRow(ByVal prm_col() As Integer, _
                          ByVal prm_asc() As Boolean)

        ' One SortInfo per key column; prm_asc must be at least as long as prm_col, and with no
        ' Try any index or sort error reaches the caller.
        Dim objSort(prm_col.Length() - 1) As SortInfo
        Dim intLoopCnt As Integer

        ' The array position sets key priority. Example: prm_col {2, 0} and prm_asc {True, False}
        ' sorts by column 2 ascending, then breaks ties by column 0 descending.
        For intLoopCnt = 0 To prm_col.Length() - 1
            objSort(intLoopCnt) = New SortInfo(prm_col(intLoopCnt), prm_asc(intLoopCnt))
        Next

        ' Sorts every row over all columns. The True argument sorts by rows, so whole rows move
        ' together.
        spdList_Sheet1.SortRange(0, 0, spdList_Sheet1.RowCount, spdList_Sheet1.ColumnCount, True, objSort)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：式の自動計算設定
    '　パラメータ：prm_auto_calc    ：[ True  = 自動計算する / false = しない ]
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subAutoCalculation(ByVal prm_auto_calc As Boolean)
        ' With False, formulas stop recalculating on each change, which lets bulk updates run
        ' without repeated recalculation.
        spdList_Sheet1.AutoCalculation = prm_auto_calc
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：シートの行を移動する
    '　パラメータ：prm_fromRowIdx：移動元行
    '               prm_toRowIdx ：移動先行
    '               prm_RowCnt   ：移動する行数
    '               prm_intAutoColNo：自動採番の列番号
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subMoveRow(ByVal prm_fromRowIdx As Integer, _
                          ByVal prm_toRowIdx As Integer, _
                          Optional ByVal prm_RowCnt As Integer = 1, _
                          Optional ByVal prm_intAutoColNo As Integer = -1)

        ' After the move, the destination row becomes the active row and gets selected, and the
        ' numbering column is rewritten from row 0 so row numbers match the new order.
        Try
            '移動
            spdList_Sheet1.MoveRow(prm_fromRowIdx, prm_toRowIdx, prm_RowCnt, True)

            ' Selects prm_toRowIdx as the first moved row; when several rows move, only that one
            ' is made active.
            subSetActiveRow(prm_toRowIdx)

            '自動採番
            If prm_intAutoColNo > -1 Then
                ' Here column 0 is a valid numbering column (the test is > -1), and renumbering
                ' always starts at row 0.
                subSetAutoNo(prm_intAutoColNo, 0)
            End If

        Catch ex As Exception

        End Try

    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：選択行を設定する
    '　パラメータ：prm_intRow         :行Index
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetActiveRow(ByVal prm_intRow As Integer)
        Try
            ' Sets the active row without calling subSetActiveRowColor, so the current-row
            ' highlight is not moved by this call.
            spdList.ActiveSheet.ActiveRowIndex = prm_intRow
            ' -1 for the column and column count selects the entire row; as with subSetSelection,
            ' this adds to any selection already present.
            spdList.ActiveSheet.AddSelection(prm_intRow, -1, 1, -1)
        Catch ex As Exception
        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：行を追加・行を削除・全てクリア
    '　パラメータ：prm_act            :アクション
    '               prm_intRowIdx1   ：開始行インデックス　省略可（デフォールトは選択行)
    '               prm_intRowIdx2   ：終了行インデックス　省略可（デフォールトは開始行)
    '               blnAddDrop       ： 行が追加された後、行数を追加するの区分
    '               prm_intAutoColNo ：自動採番をするの列番号
    '               prm_intStartRowNo: 自動採番をする開始行
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subListAction(ByVal prm_act As clsEnum.e_spd_lst_act, _
                             Optional ByVal prm_intRowIdx1 As Integer = -1, _
                             Optional ByVal prm_intRowIdx2 As Integer = -1, _
                             Optional ByVal blnRowCntChange As Boolean = False, _
                             Optional ByVal prm_intAutoColNo As Integer = -1, _
                             Optional ByVal prm_intStartRowNo As Integer = 0)

        '開始行インデックス
        Dim intRowIdx1 As Integer
        '終了行インデックス
        Dim intRowIdx2 As Integer
        '行数
        Dim intRowCnt As Integer

        ' When only the start row is given, the range is that single row. If no start row is
        ' given, the active row is used. Example: subListAction(act_Drop) with row 4 active
        ' removes row 4 only.
        intRowIdx1 = If(prm_intRowIdx1 = -1, spdList_Sheet1.ActiveRowIndex, prm_intRowIdx1)
        intRowIdx2 = If(prm_intRowIdx2 = -1, intRowIdx1, prm_intRowIdx2)
        ' Tests the raw argument, not intRowIdx2: an omitted end row means one row; otherwise the
        ' range is inclusive, so rows 3 to 5 give 3.
        intRowCnt = If(prm_intRowIdx2 = -1, 1, intRowIdx2 - intRowIdx1 + 1)

        Try
            Dim intChange As Integer = 0

            '行が追加・行の削除・全てクリア
            Select Case prm_act
                ' After this Select, intChange holds the number of rows to add back (Drop) or trim
                ' off (Add), so the total row count can be kept constant below.
                Case clsEnum.e_spd_lst_act.act_Drop
                    spdList_Sheet1.Rows(intRowIdx1, intRowIdx2).Remove()
                    ' Example: dropping rows 3..5 removes 3 rows and sets intChange = 5 + 1 - 3 =
                    ' 3.
                    intChange = intRowIdx2 + 1 - intRowIdx1
                Case clsEnum.e_spd_lst_act.act_Add
                    spdList_Sheet1.Rows.Add(intRowIdx1, intRowCnt)
                    ' Always negative: adding rows 3..5 inserts 3 rows and sets intChange = 3 - 6
                    ' = -3; a single row (idx2 = idx1) gives -1.
                    intChange = intRowIdx1 - (intRowIdx2 + 1)
                ' act_Clr changes no rows and leaves intChange at 0, so it only reaches the
                ' renumbering step.
                Case clsEnum.e_spd_lst_act.act_Clr
                End Select

            '行数が追加するの場合
            If Not blnRowCntChange Then
                ' With blnRowCntChange False (the default), the count returns to its old value: a
                ' Drop appends intChange empty rows at the end, and an Add removes the same number
                ' of rows from the end. Pass True to let the row count really grow or shrink.
                spdList_Sheet1.Rows.Count = spdList_Sheet1.Rows.Count + intChange
            End If

            '自動採番をする
            If prm_intAutoColNo > 0 Then
                ' Here the test is > 0, so column 0 is never renumbered by this method, unlike
                ' subMoveRow. Numbering starts at prm_intStartRowNo.
                subSetAutoNo(prm_intAutoColNo, prm_intStartRowNo)
            End If

        Catch ex As Exception

        End Try
    End Sub
    '----------------------------------------------------------------------------------
    '　処理概要　：カレント行色を変える
    '　パラメータ：prm_Row    　：移動前の行インデックス
    '　　　　　　：prm_NewRow 　：移動後の行インデックス
    '----------------------------------------------------------------------------------
    Public Sub subSetActiveRowColor(ByVal prm_Row As Integer, _
                                    ByVal prm_NewRow As Integer)

        Dim intStartColNo As Integer
        Dim intColLoop As Integer

        Try
            ' Does nothing unless highlighting of the current row is switched on for this list.
            ' The row index arguments are then used directly, so both must be valid rows.
            If pri_blnCurrentRowColorSet Then
                '開始カラムインデックス
                intStartColNo = If(pri_edit_start_col_no > 0, pri_edit_start_col_no, 0)
                ' 初期処理
                If IsNothing(pri_blnCurrentRowBackColor) Then
                    ' The saved-colour buffer is sized once, from Prp_ColCnt at the first call,
                    ' and is indexed by column number from then on.
                    ReDim pri_blnCurrentRowBackColor(Prp_ColCnt - 1)
                End If

                ' For each column from intStartColNo onward, the old row first gets back the
                ' colour saved when it was highlighted, and only then are the new row's true
                ' colours captured. With this order, the saved colours are never the highlight
                ' colour. Example: moving from row 2 to row 5 restores row 2, saves row 5, then
                ' paints row 5. A negative prm_Row (no previous row) skips the restore.
                For intColLoop = intStartColNo To Prp_ColCnt - 1

                    '移動後の初期処理
                    If Not IsNothing(pri_blnCurrentRowBackColor) AndAlso prm_Row >= 0 Then
                        '色回復
                        subSetBackColor(prm_Row _
                                        , intColLoop _
                                        , prm_Row _
                                        , intColLoop _
                                        , pri_blnCurrentRowBackColor(intColLoop))
                    End If
                    'セル背景色
                    pri_blnCurrentRowBackColor(intColLoop) = fncGetCellBackColor(prm_NewRow _
                                                                                , intColLoop)
                Next
                'カレント行色選択区分がTrueの場合
                subSetBackColor(prm_NewRow _
                                , intStartColNo _
                                , prm_NewRow _
                                , Prp_ColCnt - 1 _
                                , clsShard.fncGetColor(clsEnum.e_color.list_sel))

            End If

        Catch ex As Exception
        End Try
        
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：最終列の幅を設定
    '　パラメータ：prm_intLastColNo：最終列インデックス
    '　戻り値    ：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetLastColWidth(ByVal prm_intLastColNo As Integer)
        Try
            If prm_intLastColNo > 0 Then
                ' The width is pri_LastColWidth less the vertical scroll bar width, so the last
                ' column ends at the scroll bar. Example: 200 with a 17-pixel bar gives 183.
                ' Column 0 is never resized here.
                spdList_Sheet1.Columns(prm_intLastColNo).Width = Me.pri_LastColWidth - spdList.VerticalScrollBar.Size.Width
            End If
        Catch ex As Exception

        End Try

    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：各列の属性を設定する
    '　パラメータ：prm_inRowIdx：列ヘッダー行インデックス
    '               prm_intColIdx：列インデックス
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetColHeadInf(ByVal prm_inRowIdx As Integer, _
                                ByVal prm_intColIdx As Integer, _
                 Optional ByVal prm_strCellText As String = Nothing, _
                 Optional ByVal prm_fore_clr As Color = Nothing, _
                 Optional ByVal prm_bk_color As Color = Nothing, _
                 Optional ByVal prm_font_size As Int32 = 0, _
                 Optional ByVal prm_height As Single = 0, _
                 Optional ByVal prm_tag As String = Nothing, _
                 Optional ByVal prm_bold As Boolean = False)

        Dim blnBold As Boolean    '太字
        Dim intSpdFontSize As Int32
        Try

            ' An omitted Color arrives as Color.Empty, whose Name is "0", so the header cell's
            ' existing colour is left alone.
            If prm_fore_clr.Name <> "0" Then spdList_Sheet1.ColumnHeader.Cells(prm_inRowIdx, prm_intColIdx).ForeColor = prm_fore_clr
            If prm_bk_color.Name <> "0" Then spdList_Sheet1.ColumnHeader.Cells(prm_inRowIdx, prm_intColIdx).BackColor = prm_bk_color

            ' Nothing means "leave unchanged", while an empty string still overwrites the text or
            ' tag.
            If Not IsNothing(prm_strCellText) Then spdList_Sheet1.ColumnHeader.Cells(prm_inRowIdx, prm_intColIdx).Text = prm_strCellText
            If Not IsNothing(prm_tag) Then spdList_Sheet1.ColumnHeader.Cells(prm_inRowIdx, prm_intColIdx).Tag = prm_tag

            blnBold = False

            'フォントサイズ
            If prm_font_size > 0 AndAlso prm_bold Then
                ' Each branch creates a new Font from the grid's font family, so any other style
                ' on the header cell is replaced. The size-only branch produces Regular style.
                spdList_Sheet1.ColumnHeader.Cells(prm_inRowIdx, prm_intColIdx).Font = _
                                                    New Font(spdList.Font.Name(), _
                                                                prm_font_size, _
                                                                FontStyle.Bold)  'フォントサイズ設定
            ElseIf prm_font_size > 0 Then
                spdList_Sheet1.ColumnHeader.Cells(prm_inRowIdx, prm_intColIdx).Font = _
                                                    New Font(spdList.Font.Name(), _
                                                                prm_font_size)  'フォントサイズ設定

            ElseIf prm_bold Then

                ' Font.Size is a Single stored in an Int32, so the bold-only branch rounds the
                ' grid's size. Example: 9.75 becomes 10 and 10.5 becomes 10, because the rounding
                ' goes to the nearest even value.
                intSpdFontSize = spdList.Font.Size
                spdList_Sheet1.ColumnHeader.Cells(prm_inRowIdx, prm_intColIdx).Font = _
                                                New Font(spdList.Font.Name(), _
                                                            intSpdFontSize, _
                                                            FontStyle.Bold)  'フォントサイズ設定

            End If

            'ヘッダーの高さ
            If prm_height > 0 Then spdList_Sheet1.ColumnHeader.Rows(prm_inRowIdx).Height = prm_height


        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：列を削除する
    '　パラメータ：prm_intColIdx1：開始行インデックス　省略可（デフォールトは選択行)
    '               prm_intColIdx2：終了行インデックス　省略可（デフォールトは開始行)
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subDropCol(ByVal prm_intColIdx1 As Integer, _
                           ByVal prm_intColIdx2 As Integer)

        Try
            ' Removes the inclusive column range idx1..idx2, so later columns shift left; any
            ' column-indexed data elsewhere in the class, such as col_ime_mode, is not shifted by
            ' this method.
            spdList_Sheet1.Columns(prm_intColIdx1, prm_intColIdx2).Remove()
        Catch ex As Exception
        End Try

    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：編集開始カラム番号の設定
    '　パラメータ：省略可（初期値-1）：編集開始カラム番号
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetEditStartColNo(ByVal prm_col_no As Integer)
        Try
            ' Stored for other members; subSetActiveRowColor starts highlighting at this column
            ' when it is above 0, and otherwise from column 0.
            pri_edit_start_col_no = prm_col_no
        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：編集終了カラム番号の設定
    '　パラメータ：省略可（初期値-1）：編集終了カラム番号
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetEditEndColNo(ByVal prm_col_no As Integer)
        Try
            ' Stored only; nothing in this file reads the end column.
            pri_edit_end_col_no = prm_col_no
        Catch ex As Exception

        End Try
    End Sub

    ''----------------------------------------------------------------------------------
    ''　処理概要　：列のリサイズ区分設定
    ''　パラメータ：prm_col_no     :列番号
    ''　　　　　　：prm_resizeble  :リサイズ区分　TRUE：リサイズ可能
    ''　戻り値　　：なし
    ''----------------------------------------------------------------------------------
    Public Sub subSetColResizeble(ByVal prm_col_no As Integer, ByVal prm_resizeble As Boolean)

        ' Not wrapped in Try, so an out-of-range column index raises to the caller.
        spdList_Sheet1.Columns(prm_col_no).Resizable = prm_resizeble

    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：列の水平アライメントを設定する
    '　パラメータ：prm_intColIdx1：開始行インデックス　省略可（デフォールトは選択行)
    '               prm_intColIdx2：終了行インデックス　省略可（デフォールトは開始行)
    '               prm_hzn_alm   :水平アライメント
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetColHznAliment(ByVal prm_intColIdx1 As Integer, _
                                   ByVal prm_intColIdx2 As Integer, _
                                   ByVal prm_hzn_alm As clsEnum.e_alm_hzn)

        Try
            ' The clsEnum value is assigned straight to the column range's HorizontalAlignment for
            ' every column from idx1 to idx2 inclusive.
            spdList_Sheet1.Columns(prm_intColIdx1, prm_intColIdx2).HorizontalAlignment = prm_hzn_alm
        Catch ex As Exception
        End Try
    End Sub


    '----------------------------------------------------------------------------------
    '　処理概要　：アクティブ行、列を設定
    '　パラメータ：prm_intRow         :行Index
    '　　　　　　：prm_intCol         :列Index
    '　　　　　　：prm_inti_focus　フォーカス区分
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetActiveCell(ByVal prm_intRow As Integer, _
                                    ByVal prm_intCol As Integer, _
                                    Optional ByVal prm_inti_focus As clsEnum.e_focus_set = clsEnum.e_focus_set.fcs_none)

        ' The previous active row is read before the cell moves, because subSetActiveRowColor
        ' needs it to restore that row's colours.
        Dim intSelRowIdx As Integer '現在選択行の行番号
        Dim blnCellLock As Boolean  'ロック状態
        Try
            '現在選択行の行番号
            intSelRowIdx = fncGetActiveRowIndex()

            ' fcs_form makes this control the parent form's active control, fcs_list focuses the
            ' control itself, and the default changes no focus. A single Try covers every step, so
            ' a failure here skips the cell move and IME setting that follow.
            Select Case prm_inti_focus
                Case clsEnum.e_focus_set.fcs_form
                    Me.ParentForm.ActiveControl = Me

                Case clsEnum.e_focus_set.fcs_list
                    Me.Focus()
                Case Else
            End Select

            ' pri_CellType is refreshed right after the move so it always describes the new active
            ' cell.
            spdList_Sheet1.SetActiveCell(prm_intRow, prm_intCol)

            'セルの型
            pri_CellType = fncGetCellType(prm_intRow, prm_intCol)

            '-----------------------------------------------------------------------------
            '　ime_mode の設定
            '-----------------------------------------------------------------------------
            blnCellLock = fncGetCellLock(prm_intRow, prm_intCol)  'ロック状態

            ' Same IME rule as subResetImeMode: only an unlocked cell in a column whose mode is On
            ' gets On, and every other case ends as Disable.
            If Not blnCellLock Then
                'ime_modeの設定
                subSetImeMode(col_ime_mode(prm_intCol))

                'ボタン始め
                If col_ime_mode(prm_intCol) <> System.Windows.Forms.ImeMode.[On] Then
                    subSetImeMode(System.Windows.Forms.ImeMode.Disable)
                End If

            Else
                subSetImeMode(System.Windows.Forms.ImeMode.Disable)
            End If

            'カレント行色
            If Not prm_intRow = intSelRowIdx Then
                ' The highlight moves only when the row changes; moving within the same row keeps
                ' the saved colours valid.
                subSetActiveRowColor(intSelRowIdx, prm_intRow)
            End If

        Catch ex As Exception
        End Try

    End Sub


    '----------------------------------------------------------------------------------
    '　処理概要　：セルロック設定
    '　パラメータ：省略可　intPrmRowIdx1  ：開始行インデックス　省略可（デフォールトは選択行)
    '　　　　　　：省略可　intPrmColIdx1  ：開始列インデックス　省略可（デフォールトは選択列)
    '　　　　　　：省略可　intPrmRowIdx2  ：終了行インデックス　省略可（デフォールトは開始行)
    '　　　　　　：省略可　intPrmColIdx2  ：終了列インデックス　省略可（デフォールトは開始列)
    '  　　　　　：省略可　blnLock        ：[ True  = ロック / False = ロック解除 ]
    '　　　　　　：省略可　prm_fore_clr   :入力されてる色
    '    　　　　：省略可　prm_bk_clr     :背景色
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetLock(Optional ByVal intPrmRowIdx1 As Integer = -1, _
                          Optional ByVal intPrmColIdx1 As Integer = -1, _
                          Optional ByVal intPrmRowIdx2 As Integer = -1, _
                          Optional ByVal intPrmColIdx2 As Integer = -1, _
                          Optional ByVal blnLock As Boolean = True, _
                          Optional ByVal prm_fore_clr As Color = Nothing, _
                          Optional ByVal prm_bk_clr As Color = Nothing)

        Dim intRowIdx1 As Integer
        Dim intColIdx1 As Integer
        Dim intRowIdx2 As Integer
        Dim intColIdx2 As Integer
        ' Each omitted index falls back to the active cell, and an omitted end index to the
        ' matching start index, so subSetLock() with no arguments locks just the active cell.
        Try

            '開始行インデックス
            intRowIdx1 = If(intPrmRowIdx1 = -1, spdList_Sheet1.ActiveRowIndex, intPrmRowIdx1)
            '開始列インデックス
            intColIdx1 = If(intPrmColIdx1 = -1, spdList_Sheet1.ActiveColumnIndex, intPrmColIdx1)
            '終了行インデックス
            intRowIdx2 = If(intPrmRowIdx2 = -1, intRowIdx1, intPrmRowIdx2)
            '終了列インデックス
            intColIdx2 = If(intPrmColIdx2 = -1, intColIdx1, intPrmColIdx2)

            'ロック設定
            spdList_Sheet1.Cells(intRowIdx1, intColIdx1, intRowIdx2, intColIdx2).Locked = blnLock

            '背景色
            If prm_bk_clr.Name <> "0" Then spdList_Sheet1.Cells(intRowIdx1, intColIdx1, intRowIdx2, intColIdx2).BackColor = prm_bk_clr

            '指定した色に設定する
            If prm_fore_clr.Name <> "0" Then
                ' Text colour priority: an explicit prm_fore_clr first, then clrLockForeColor when
                ' locking, then Black when unlocking. Unlocking therefore always resets the text
                ' colour unless a colour is passed.
                spdList_Sheet1.Cells(intRowIdx1, intColIdx1, intRowIdx2, intColIdx2).ForeColor = prm_fore_clr
            ElseIf blnLock Then
                '前景色
                spdList_Sheet1.Cells(intRowIdx1, intColIdx1, intRowIdx2, intColIdx2).ForeColor = clrLockForeColor
            Else
                '前景色
                spdList_Sheet1.Cells(intRowIdx1, intColIdx1, intRowIdx2, intColIdx2).ForeColor = Color.Black

            End If

        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：列ロック設定
    '　パラメータ：省略可　prm_intColIdx1  ：開始列インデックス　省略可（デフォールトは選択列)
    '　　　　　　：省略可　prm_intColIdx2 ：終了列インデックス　省略可（デフォールトは開始列)
    '  　　　　　：省略可　blnLock        ：[ True  = ロック / False = ロック解除 ]
    '　　　　　　：省略可　prm_fore_clr   :入力されてる色
    '    　　　　：省略可　prm_bk_clr     :背景色
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetColLock(Optional ByVal prm_intColIdx1 As Integer = -1, _
                          Optional ByVal prm_intColIdx2 As Integer = -1, _
                          Optional ByVal blnLock As Boolean = True, _
                          Optional ByVal prm_fore_clr As Color = Nothing, _
                          Optional ByVal prm_bk_clr As Color = Nothing)

        Dim intColIdx1 As Integer
        Dim intColIdx2 As Integer
        ' Column-wide version of subSetLock; it sets the properties on whole columns, so the
        ' settings cover every row, including rows added later.
        Try

            '開始列インデックス
            intColIdx1 = If(prm_intColIdx1 = -1, spdList_Sheet1.ActiveColumnIndex, prm_intColIdx1)
            '終了列インデックス
            intColIdx2 = If(prm_intColIdx2 = -1, intColIdx1, prm_intColIdx2)

            'ロック設定
            spdList_Sheet1.Columns(intColIdx1, intColIdx2).Locked = blnLock

            '背景色
            If prm_bk_clr.Name <> "0" Then spdList_Sheet1.Columns(intColIdx1, intColIdx2).BackColor = prm_bk_clr

            '指定した色に設定する
            If prm_fore_clr.Name <> "0" Then
                ' Same text colour priority as subSetLock: explicit colour, then clrLockForeColor
                ' when locking, then Black.
                spdList_Sheet1.Columns(intColIdx1, intColIdx2).ForeColor = prm_fore_clr
            ElseIf blnLock Then
                '前景色
                spdList_Sheet1.Columns(intColIdx1, intColIdx2).ForeColor = clrLockForeColor
            Else
                '前景色
                spdList_Sheet1.Columns(intColIdx1, intColIdx2).ForeColor = Color.Black

            End If

        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：セルクリア
    '　パラメータ：省略可　intPrmRowIdx1 ：開始行インデックス　省略可（デフォールトは選択行)
    '　　　　　　：省略可　intPrmColIdx1 ：開始列インデックス　省略可（デフォールトは選択列)
    '　　　　　　：省略可　intPrmRowIdx2 ：終了行インデックス　省略可（デフォールトは開始行)
    '　　　　　　：省略可　intPrmColIdx2 ：終了列インデックス　省略可（デフォールトは開始列)
    '　　　　　　：省略可　blnResetCheckLabel：デフォルトの場合はチェックボックスは””を設定する
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetClear(Optional ByVal intPrmRowIdx1 As Integer = -1, _
                           Optional ByVal intPrmColIdx1 As Integer = -1, _
                           Optional ByVal intPrmRowIdx2 As Integer = -1, _
                           Optional ByVal intPrmColIdx2 As Integer = -1, _
                           Optional ByVal blnResetCheckLabel As Boolean = False)

        Try

            '開始行インデックス
            Dim intRowIdx1 As Integer = If(intPrmRowIdx1 = -1, spdList_Sheet1.ActiveRowIndex, intPrmRowIdx1)
            '開始列インデックス
            Dim intColIdx1 As Integer = If(intPrmColIdx1 = -1, spdList_Sheet1.ActiveColumnIndex, intPrmColIdx1)
            '終了行インデックス
            Dim intRowIdx2 As Integer = If(intPrmRowIdx2 = -1, intRowIdx1, intPrmRowIdx2)
            '終了列インデックス
            Dim intColIdx2 As Integer = If(intPrmColIdx2 = -1, intColIdx1, intPrmColIdx2)

            '値をクリアする
            spdList_Sheet1.Cells(intRowIdx1, intColIdx1, intRowIdx2, intColIdx2).ResetValue()
            ' ResetValue clears only the value; the range's cell type is kept unless the reset
            ' flag asks for a checkbox.
            If blnResetCheckLabel Then
                ' Replaces the cell type of the whole range with a new checkbox type with no
                ' caption, whatever type the cells had before.
                Dim CellType As New CheckBoxCellType
                CellType.Caption = ""
                spdList_Sheet1.Cells(intRowIdx1, intColIdx1, intRowIdx2, intColIdx2).CellType = CellType
            End If

        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：列の表示・非表示を設定する
    '　パラメータ：省略可　prm_intColIdx1 ：開始列インデックス　省略可（デフォールトは選択列)
    '　　　　　　：省略可　prm_intColIdx2 ：終了列インデックス　省略可（デフォールトは開始列)
    '　　　　　　：省略可　prm_blnVisible ：行の表示・非表示　省略可（デフォールトは True 表示)
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetColVisible(Optional ByVal prm_intColIdx1 As Integer = -1, _
                                Optional ByVal prm_intColIdx2 As Integer = -1, _
                                Optional ByVal prm_blnVisible As Boolean = True)
        ' Omitted indices fall back to the active column; the range is inclusive.
        Try

            '開始列インデックス
            Dim intColIdx1 As Integer = If(prm_intColIdx1 = -1, spdList_Sheet1.ActiveColumnIndex, prm_intColIdx1)
            '終了列インデックス
            Dim intColIdx2 As Integer = If(prm_intColIdx2 = -1, intColIdx1, prm_intColIdx2)

            '非表示設定
            spdList_Sheet1.Columns(intColIdx1, intColIdx2).Visible = prm_blnVisible

        Catch ex As Exception
        End Try

    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：行の表示・非表示を設定する
    '　パラメータ：省略可　intRowIdx1 ：開始行インデックス　省略可（デフォールトは選択行)
    '　　　　　　：省略可　intRowIdx2 ：終了行インデックス　省略可（デフォールトは開始行)
    '　　　　　　：省略可　intVisible ：行の表示・非表示　省略可（デフォールトは True 表示)
    '   　　　　：省略可　prm_col_head ：列ヘッダー区分
    '　戻り値　　：なし
    '----------------------------------------------------------------------------------
    Public Sub subSetRowVisible(Optional ByVal intPrmRowIdx1 As Integer = -1, _
                                Optional ByVal intPrmRowIdx2 As Integer = -1, _
                                Optional ByVal blnVisible As Boolean = True, _
                                Optional ByVal prm_col_head As Boolean = False)

        ' Omitted indices fall back to the active row. With prm_col_head True, the indices refer
        ' to column-header rows, not data rows.
        Try

            '開始行インデックス
            Dim intRowIdx1 As Integer = If(intPrmRowIdx1 = -1, spdList_Sheet1.ActiveRowIndex, intPrmRowIdx1)
            '終了行インデックス
            Dim intRowIdx2 As Integer = If(intPrmRowIdx2 = -1, intRowIdx1, intPrmRowIdx2)

            '非表示設定
            If Not prm_col_head Then
                spdList_Sheet1.Rows(intRowIdx1, intRowIdx2).Visible = blnVisible
            Else
                spdList_Sheet1.ColumnHeader.Rows(intRowIdx1, intRowIdx2).Visible = blnVisible
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the cell's text, which the sheet then interprets through that cell's type. Not
    ''' wrapped in Try, so an invalid index raises to the caller.
    ''' </summary>
    Public Sub subSetText(ByVal prm_inRowIdx As Integer, _
                          ByVal prm_intColIdx As Integer, _
                          ByVal prm_strText As String)

        spdList_Sheet1.SetText(prm_inRowIdx, prm_intColIdx, prm_strText)

    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：セル値設定
    '　パラメータ：prm_inRowIdx ：行　Index
    '　　　　　　：prm_intColIdx ：列　Index
    '　　　　　　：prm_value ：設定する値
    '----------------------------------------------------------------------------------
    Public Sub subSetValue(ByVal prm_inRowIdx As Integer, _
                           ByVal prm_intColIdx As Integer, _
                           ByVal prm_value As Object)

        ' If the write throws and the cell is numeric, 0 is written instead; for any other cell
        ' type the failure is silently ignored.
        Try

            spdList_Sheet1.SetValue(prm_inRowIdx, prm_intColIdx, prm_value)

        Catch ex As Exception
            'セルの型
            Dim CellType As clsEnum.e_spd_cell_typ = fncGetCellType(prm_inRowIdx, prm_intColIdx)

            '設定しようとしている値が範囲外の場合は０を設定する
            If CellType = clsEnum.e_spd_cell_typ.num Then

                ' A second failure here happens inside Catch, so it is not caught and reaches the
                ' caller.
                spdList_Sheet1.SetValue(prm_inRowIdx, prm_intColIdx, 0)

            End If
        End Try

    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：セル値設定
    '　パラメータ：prm_inRowIdx ：行　Index
    '　　　　　　：prm_intColIdx ：列　Index
    '　　　　　　：prm_value ：設定する値
    '----------------------------------------------------------------------------------
    Public Sub subSetValueEx(ByVal prm_inRowIdx As Integer, _
                             ByVal prm_intColIdx As Integer, _
                             ByVal prm_value As Object)

        ' Variant of subSetValue that clamps a rejected value to the numeric cell's limits instead
        ' of always writing 0.
        Try

            spdList_Sheet1.SetValue(prm_inRowIdx, prm_intColIdx, prm_value)

        Catch ex As Exception
            'セルの型
            Dim intRet As clsEnum.e_spd_cell_typ = fncGetCellType(prm_inRowIdx, prm_intColIdx)

            '設定しようとしている値が範囲外の場合は納まる範囲内の数値にする
            If intRet = clsEnum.e_spd_cell_typ.num Then

                ' The cell type is read as a NumberCellType, which is only reached once
                ' fncGetCellType has reported a numeric cell.
                Dim num_cell As NumberCellType = spdList_Sheet1.GetCellType(prm_inRowIdx, prm_intColIdx)
                Dim num As Object = prm_value

                ' num is an Object, so the comparisons with the limits are made at run time.
                ' Example: with MaximumValue 999, 1500 writes 999; with MinimumValue 0, -5 writes
                ' 0.
                If num > num_cell.MaximumValue Then

                    spdList_Sheet1.SetValue(prm_inRowIdx, prm_intColIdx, num_cell.MaximumValue)

                ElseIf num < num_cell.MinimumValue Then
                    spdList_Sheet1.SetValue(prm_inRowIdx, prm_intColIdx, num_cell.MinimumValue)
                Else
                    ' A value that failed yet lies inside the limits is replaced with 0.
                    spdList_Sheet1.SetValue(prm_inRowIdx, prm_intColIdx, 0)
                End If


            End If
        End Try

    End Sub


    '----------------------------------------------------------------------------------
    '　処理概要　：セルのタグを設定
    '　パラメータ：prm_intRow ：行　Index
    '　　　　　　：prm_intCol ：列　Index
    '　　　　　　：setValue ：設定する値
    '----------------------------------------------------------------------------------
    Public Sub subSetTag(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal setValue As Object)
        ' Writes the tag through pri_Model rather than spdList_Sheet1. With no Try, errors reach
        ' the caller.
        pri_Model.SetTag(prm_intRow, prm_intCol, setValue)
    End Sub

    '----------------------------------------------------------------------------------
    '　処理概要　：明細の行展開を設定する
    '　パラメータ：prm_intRow ：行　Index
    '             : prm_visible 初期状態　展開するか閉じるかを設定する区分
    '----------------------------------------------------------------------------------
    Public Sub subSetRowExpandable(ByVal prm_intRow As Integer, ByVal prm_visible As Boolean)
        Try
            ' prm_visible sets whether the row's child rows start expanded or collapsed.
            Me.spdList.ActiveSheet.SetRowExpandable(prm_intRow, prm_visible)
        Catch ex As Exception
            ' The only method here that reports a failure to the user, showing the exception
            ' message in a message box.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
