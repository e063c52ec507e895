' Adds a blink-interval setting for the copy frame, live row and column counts, a clipboard
' reader, a date-range setter for single cells, undo snapshot structures, header renderers and the
' control's event delegate signatures. The clipboard reader first sizes the copied block from the
' plain text. When the spreadsheet's own cell range is also on the clipboard, its size is used
' instead. It then returns matching per-row arrays of text and of tab-joined cell tags, which have
' the same shape as the clipboard-changed and pasting delegates declared at the end.
Imports FarPoint.Win.Spread.CellType


Partial Public Class uscComList
    Inherits uscBaseOrgPnl

#Region " Collab "
    ''' <summary>
    ''' Holds the value exactly as it was set, including zero or negative values that turn the timer
    ''' off.
    ''' </summary>
    Private _Prp_TimerInterval As Integer

    ''' <summary>
    ''' Only a positive value starts the timer, with that many milliseconds between ticks (for
    ''' example, 500 ticks every half second); zero or a negative value stops it. Invalidate makes
    ''' the control repaint with the new setting straight away.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Description("コピー枠点滅インターバルを設定します。(0は設定なし)")> _
    Public Property Prp_TimerInterval() As Integer                                                  'プロパティー定義（コピー枠点滅インターバルの設定）
        Get
            Return _Prp_TimerInterval
        End Get
        Set(ByVal Value As Integer)
            _Prp_TimerInterval = Value
            If Value > 0 Then
                TmrTimer.Enabled = True                                                       'Timerを利用可能に設定
                TmrTimer.Interval = Value                                                     'Timer間隔を設定（ミリ秒）
            Else
                TmrTimer.Enabled = False                                                      'Timerを利用不能に設定
            End If
            Me.Invalidate()             '再描画
        End Set
    End Property
#End Region


#Region " Property "
    ''' <summary>
    ''' Read live from the sheet on each call, so the count follows rows added or removed later.
    ''' Browsable(False) hides it from the designer's property grid.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Description("一覧行数を取得します。（読み取り専用）")> _
    Public ReadOnly Property Prp_RowCnt() As Integer       'プロパティー定義（一覧行数取得）
        Get
            Return spdList_Sheet1.RowCount
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Description("一覧列数を取得します。（読み取り専用）")> _
    Public ReadOnly Property Prp_ColCnt() As Integer       'プロパティー定義（一覧列数取得）
        Get
            Return spdList_Sheet1.ColumnCount
        End Get
    End Property
#End Region


#Region " Clipboard "
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''      クリップボードのデータをセットする
    ''' </summary>
    ''' <param name="prm_cldata">   (WRITE)セットされたデータ </param>
    ''' <param name="prm_clip_text">(WRITE)クリップボードのデータ（タブ毎）</param>
    ''' <param name="prm_clip_tag"> (WRITE)クリップボードのデータ（タグ毎）</param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------------
    Private Sub subSetClipborad(ByRef prm_cldata As FarPoint.Win.Spread.CellInfoRange, _
                                ByRef prm_clip_text() As String, _
                                ByRef prm_clip_tag() As String, _
                                ByRef prm_row_cnt As Integer, _
                                ByRef prm_col_cnt As Integer _
                               )
        ' Clipboard.GetData returns Nothing when the clipboard has no spreadsheet range in this
        ' format, for example after text was copied from another application; the code below then
        ' works from the plain text alone.
        Dim cp_datas As FarPoint.Win.Spread.CellInfoRange = Clipboard.GetData("FarPoint.Win.Spread.CellInfoRange")
        Dim tmp_tags() As String
        Dim tmp_datas() As String
        ' Trimming trailing CR and LF stops a final line break in the copied text from adding an
        ' empty last row.
        Dim data_clip As String = Clipboard.GetText().ToString().TrimEnd(ControlChars.Cr, ControlChars.Lf)
        Dim ri As Integer
        Dim ci As Integer
        ri = Me.spdList.ActiveSheet.ActiveRowIndex                                      'クリップボードデータのアクティブスプレッド位置（行）
        ci = Me.spdList.ActiveSheet.ActiveColumnIndex                                   'クリップボードデータのアクティブスプレッド位置（列）

        '---------------------------------------------------
        '   クリップボードデータの取得
        '---------------------------------------------------
        With data_clip
            'ソース中のフェイスバック（\n）をリプレース
            tmp_datas = .Split(System.Environment.NewLine)
            ' The string separator becomes a single Char here, so the split breaks only on
            ' carriage returns and each later piece still starts with the line feed of a CR LF
            ' pair; removing vbLf cleans it, so "a<TAB>b CRLF c" gives the rows "a<TAB>b" and "c".
            For i = 0 To tmp_datas.Length - 1
                tmp_datas(i) = tmp_datas(i).Replace(vbLf, "")
            Next
        End With


        '---------------------------------------------------
        '   クリップボードのデータをタグ、データ（行） に分割
        '---------------------------------------------------
        Dim itm As String = ""

        ' Split always returns at least one element, so an empty clipboard gives one row; the
        ' column count is the number of tab-separated fields in the first line, for example 3 for
        ' "1<TAB>2<TAB>3".
        prm_row_cnt = tmp_datas.Length                                                  'データ行数
        If (prm_row_cnt > 0) Then
            prm_col_cnt = tmp_datas(0).Split(vbTab).Length                              '列数
        End If
        ' The spreadsheet range knows its true size, so its row and column counts replace the
        ' counts taken from the text.
        If (Not IsNothing(cp_datas)) Then
            prm_row_cnt = cp_datas.RowCount                                             'データ行数
            prm_col_cnt = cp_datas.ColumnCount                                          '列数
        End If

        ' One tag line is made for each row, matching the final row count rather than the number
        ' of text lines.
        ReDim tmp_tags(prm_row_cnt - 1)                                                 'クリップタグ格納用
        ' If the range has more rows than the text has lines, the text array is padded with empty
        ' strings, so callers can index the text and tag arrays with the same row number.
        If UBound(tmp_datas) < prm_row_cnt - 1 Then
            For i = UBound(tmp_datas) + 1 To prm_row_cnt - 1
                ReDim Preserve tmp_datas(i)
                tmp_datas(i) = ""
            Next
        End If

        ' Each tag row joins the tags of that row's cells with tabs. Without a range every tag is
        ' empty, so three columns give a row of two tabs; the first &= works because a Nothing
        ' string is treated as empty.
        For i = 0 To prm_row_cnt - 1
            For j = 0 To prm_col_cnt - 1
                ' AndAlso makes sure the range is never indexed when it is Nothing; a missing cell
                ' gives an empty tag.
                If IsNothing(cp_datas) = False AndAlso IsNothing(cp_datas(i, j)) = False Then
                    itm = cp_datas(i, j).Tag
                Else
                    itm = ""
                End If
                tmp_tags(i) &= If(j > 0, vbTab, "") & itm
            Next
        Next

        '---------------------------------------------------
        '   戻り値の設定
        '---------------------------------------------------
        prm_cldata = cp_datas
        ' Results go back through ByRef parameters; prm_cldata may be Nothing when only text was
        ' copied.
        prm_clip_text = tmp_datas
        prm_clip_tag = tmp_tags
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''      クリップボードのデータをペースティングする
    ''' </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------------
    Private Sub subClipboardPasting()
    End Sub
#End Region


    ''' ------------------------------------------------------------------------
    ''' <summary>
    '''      年月日の選択範囲を設定する
    ''' </summary>
    ''' <param name="prm_intRowNo">		(READ)行インデックス</param>
    ''' <param name="prm_intColNo">		(READ)列インデックス</param>
    ''' <param name="prm_strMinDate">   (READ)最小日付</param>
    ''' <param name="prm_strMaxDate">   (READ)最大日付</param>
    ''' <remarks></remarks>
    ''' ------------------------------------------------------------------------
    Public Sub subSetDateMinMax(ByVal prm_intRowNo As Integer, _
                                ByVal prm_intColNo As Integer, _
                                Optional ByVal prm_strMinDate As String = "", _
                                Optional ByVal prm_strMaxDate As String = "")
        ' Any failure is swallowed, so a bad date string or a cell that is not a date cell leaves
        ' the cell as it was, with no error raised.
        Try
            Dim date_cell_type As New DateTimeCellType

            ' The new instance is replaced by the cell's current cell type, so existing settings
            ' are kept; if that type is not a DateTimeCellType, the conversion throws and the
            ' Catch ends the call.
            date_cell_type = spdList_Sheet1.GetCellType(prm_intRowNo, prm_intColNo)
            ' An empty string leaves that limit unchanged; a non-empty one is converted with
            ' CType, which follows the current culture's date format.
            If prm_strMinDate <> "" Then
                date_cell_type.MinimumDate = CType(prm_strMinDate, Date)
            End If
            If prm_strMaxDate <> "" Then
                date_cell_type.MaximumDate = CType(prm_strMaxDate, Date)
            End If
            ' Assigning the adjusted type back to the cell applies the new limits to that cell.
            spdList_Sheet1.Cells(prm_intRowNo, prm_intColNo).CellType = date_cell_type
        Catch ex As Exception
            '処理なし
        End Try
    End Sub


    ''' <summary>
    ''' Snapshot of a block of cells, stored row by row; each srtUndoRow holds the cells of one row.
    ''' </summary>
    Private Structure srtUndo
        Public row() As srtUndoRow
    End Structure

    Private Structure srtUndoRow
        Public cell() As srtCellInfo
    End Structure

    ''' <summary>
    ''' The per-cell state kept for undo: value, tag, locked flag, text colour and button caption.
    ''' </summary>
    Private Structure srtCellInfo
        Public Value As Object
        Public Tag As Object
        Public Locked As Boolean
        Public ForeColor As System.Drawing.Color
        Public BtnText As String
    End Structure


    ''' <summary>
    ''' エンハンスドセルレンダラーのオーバーライド（列ヘッダ）
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MyEnhancedColumnHeaderRenderer
        Inherits EnhancedColumnHeaderRenderer

        ''' <summary>
        ''' The colour passed in becomes the background used for the active header cell.
        ''' </summary>
        Public Sub New(ByVal prm_color As System.Drawing.Color)
            ActiveBackgroundColor = prm_color
        End Sub

        ''' <summary>
        ''' ContainsSelection is cleared before the base painting, so column headers are not drawn
        ''' in the selected style when the sheet selection covers their columns.
        ''' </summary>
        Public Overrides Sub PaintCell(ByVal g As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle, ByVal appearance As FarPoint.Win.Spread.Appearance, ByVal value As Object, ByVal isSelected As Boolean, ByVal isLocked As Boolean, ByVal zoomFactor As Single)
            appearance.ContainsSelection = False
            MyBase.PaintCell(g, r, appearance, value, isSelected, isLocked, zoomFactor)
        End Sub
    End Class

    ''' <summary>
    ''' エンハンスドセルレンダラーのオーバーライド（行ヘッダ）
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MyEnhancedRowHeaderRenderer
        Inherits EnhancedRowHeaderRenderer

        ''' <summary>
        ''' Same colour setup as the column header renderer, applied to row headers.
        ''' </summary>
        Public Sub New(ByVal prm_color As System.Drawing.Color)
            ActiveBackgroundColor = prm_color
        End Sub

        ''' <summary>
        ''' Suppresses selected-style painting for row headers in the same way as for column
        ''' headers.
        ''' </summary>
        Public Overrides Sub PaintCell(ByVal g As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle, ByVal appearance As FarPoint.Win.Spread.Appearance, ByVal value As Object, ByVal isSelected As Boolean, ByVal isLocked As Boolean, ByVal zoomFactor As Single)
            appearance.ContainsSelection = False
            MyBase.PaintCell(g, r, appearance, value, isSelected, isLocked, zoomFactor)
        End Sub
    End Class


    ''' <summary>
    ''' Signatures for the control's events. Parameters passed ByRef let a handler write a value
    ''' back to the code that raised the event.
    ''' </summary>
    Public Delegate Sub evtButtonClickedEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_btn_kind As clsEnum.e_spd_cell_type, ByVal prm_on As Boolean)
    ''' <summary>
    ''' A handler can set prm_cancel to True to pass a cancel request back.
    ''' </summary>
    Public Delegate Sub evtCellClickEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean)
    Public Delegate Sub evtCellDoubleClickEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean)
    Public Delegate Sub evtCellRightClickEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
    Public Delegate Sub evtChangeEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
    ''' <summary>
    ''' Carries the block size and the per-row text and tag arrays, in the shape that
    ''' subSetClipborad produces.
    ''' </summary>
    Public Delegate Sub evtClipboardChangedEventHandler(ByVal prm_row_cnt As Integer, ByVal prm_col_cnt As Integer, ByVal prm_clip_text() As String, ByVal prm_clip_tag() As String)
    Public Delegate Sub evtClipboardPastedEventHandler()
    ''' <summary>
    ''' Adds the paste target cell and a ByRef cancel flag to the clipboard data, so a handler can
    ''' see where the paste lands and refuse it.
    ''' </summary>
    Public Delegate Sub evtClipboardPastingEventHandler(ByVal prm_row As Integer, ByVal prm_col As Integer, ByVal prm_row_cnt As Integer, ByVal prm_col_cnt As Integer, ByVal prm_clip_text() As String, ByVal prm_clip_tag() As String, ByRef prm_cancel As Boolean)
    Public Delegate Sub evtColumnWidthChangedEventHandler(ByVal e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs)
    Public Delegate Sub evtComboSelChangeEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_intIndex As Integer)
    Public Delegate Sub evtConMenuSelectEventHandler(ByVal selected As clsEnum.e_context_menu)
    Public Delegate Sub evtEditModeOffEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object)
    Public Delegate Sub evtEditModeOffNoChangeEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object)
    Public Delegate Sub evtEditModeOnEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
    Public Delegate Sub evtEditModeStartingEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
    Public Delegate Sub evtEnterCellEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
    Public Delegate Sub evtGotFocusEventHandler()
    Public Delegate Sub evtKeyDownBeforeEventHandler(ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Delegate Sub evtKeyDownEventHandler(ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Delegate Sub evtKeyUpEventHandler(ByVal e As System.Windows.Forms.KeyEventArgs)
    ''' <summary>
    ''' The new row and column are ByRef, so a handler can send back a different target cell or set
    ''' a cancel request.
    ''' </summary>
    Public Delegate Sub evtLeaveCellEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer, ByRef prm_cancel As Boolean)
    Public Delegate Sub evtLeftChangeEventHandler(ByVal prm_intCol As Integer)
    Public Delegate Sub evtLostFocusEventHandler()
    Public Delegate Sub evtMouseClickEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_x As Integer, ByVal prm_y As Integer)
    ''' <summary>
    ''' The drag target row and column are ByRef, so a handler can write back different values.
    ''' </summary>
    Public Delegate Sub evtMouseDragEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer)
    Public Delegate Sub evtMouseMoveEventHandler(ByVal prm_intRow As Integer)
    Public Delegate Sub evtMouseMoveExEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
    Public Delegate Sub evtMouseUpEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_x As Integer, ByVal prm_y As Integer)
    Public Delegate Sub evtPasteChangeEventHandler(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object)
    Public Delegate Sub evtTextTipFetchEventHandler(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.TextTipFetchEventArgs)
    Public Delegate Sub evtTopChangeEventHandler(ByVal prm_intRow As Integer)
    Public Delegate Sub evtUndoSeqAddEventHandler(ByVal prm_init As Boolean)
    ''' <summary>
    ''' A handler sets prm_cancel to signal that validation failed.
    ''' </summary>
    Public Delegate Sub evtValidatingEventHandler(ByRef prm_cancel As Boolean)

End Class
