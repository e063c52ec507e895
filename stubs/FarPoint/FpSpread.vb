' Stand-in for the commercial spreadsheet/chart control, written from the library's calls.
' グリッド本体：アクティブシートを描画し、マウス・キー・編集・クリップボードを扱いイベントを発生させる
Imports System.ComponentModel
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace FarPoint.Win.Spread
    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>表示中の行・列（番号、画面上の位置、大きさ）</summary>
        Private Structure srtLine
            Public Index As Integer
            Public Pos As Integer
            Public Size As Integer
        End Structure

        Private pri_active_idx As Integer
        Private pri_init As Integer
        Private pri_editor As Control
        Private pri_edit_row, pri_edit_col As Integer
        Private pri_drag_row As Integer = -1
        Private pri_drag_col As Integer = -1
        Private pri_resize_col As Integer = -1
        Private pri_bars_dirty As Boolean
        Private ReadOnly pri_view As SpreadView
        Private ReadOnly pri_def_col_renderer As New EnhancedColumnHeaderRenderer()
        Private ReadOnly pri_def_row_renderer As New EnhancedRowHeaderRenderer()

        Public Event CellClick As CellClickEventHandler
        Public Event CellDoubleClick As CellClickEventHandler
        Public Event ButtonClicked As EditorNotifyEventHandler
        Public Event ComboSelChange As EditorNotifyEventHandler
        Public Event EditChange As EditorNotifyEventHandler
        Public Event EditModeOn As EventHandler
        Public Event EditModeOff As EventHandler
        Public Event EditModeStarting As EditModeStartingEventHandler
        Public Event EnterCell As EnterCellEventHandler
        Public Event LeaveCell As LeaveCellEventHandler
        Public Event TopChange As TopChangeEventHandler
        Public Event LeftChange As LeftChangeEventHandler
        Public Event ClipboardPasting As ClipboardPastingEventHandler
        Public Event ClipboardPasted As EventHandler
        Public Event ClipboardChanged As EventHandler
        Public Event ColumnWidthChanged As ColumnWidthChangedEventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            pri_view = New SpreadView(Me)
            Sheets = New SheetViewCollection(Me)
            VerticalScrollBar = New ScrollBar(True) With {.Dock = DockStyle.Right}
            HorizontalScrollBar = New ScrollBar(False) With {.Dock = DockStyle.Bottom}
            Controls.Add(VerticalScrollBar)
            Controls.Add(HorizontalScrollBar)
            AddHandler VerticalScrollBar.pri_bar.ValueChanged, Sub() subSetTop(VerticalScrollBar.pri_bar.Value)
            AddHandler HorizontalScrollBar.pri_bar.ValueChanged, Sub() subSetLeft(HorizontalScrollBar.pri_bar.Value + ActiveSheet.FrozenColumnCount)
            BackColor = SystemColors.ControlDark
            TabStop = True
        End Sub

#Region "プロパティ"
        Public ReadOnly Property Sheets As SheetViewCollection
        Public ReadOnly Property HorizontalScrollBar As ScrollBar
        Public ReadOnly Property VerticalScrollBar As ScrollBar
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
        Public Property VerticalScrollBarPolicy As ScrollBarPolicy
        ''' <summary>
        ''' AllowUserZoom is stored, but this stub has no zoom, so Ctrl with the wheel only scrolls
        ''' rows in OnMouseWheel; Spread zooms the sheet with Ctrl and the wheel when this is True.
        ''' </summary>
        Public Property AllowUserZoom As Boolean = True
        Public Property FocusRenderer As IFocusIndicatorRenderer = New DefaultFocusIndicatorRenderer()
        ''' <summary>
        ''' Skin and VisualStyles are only stored, and painting never reads them, unlike Spread,
        ''' which applies them to the control's appearance.
        ''' </summary>
        Public Property Skin As ISpreadSkin
        Public Property VisualStyles As FarPoint.Win.VisualStyles

        Public Property ActiveSheet As SheetView
            Get
                Return If(Sheets.Count = 0, Nothing, Sheets(Math.Min(pri_active_idx, Sheets.Count - 1)))
            End Get
            Set(ByVal value As SheetView)
                For i As Integer = 0 To Sheets.Count - 1
                    If Sheets(i) Is value Then pri_active_idx = i
                Next
                subRefresh()
            End Set
        End Property

        ''' <summary>編集中のコントロール（編集中でなければ Nothing）</summary>
        Public ReadOnly Property EditingControl As Control
            Get
                Return pri_editor
            End Get
        End Property

        Public Property EditMode As Boolean
            Get
                Return pri_editor IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value Then StartCellEditing(Nothing, False) Else StopCellEditing()
            End Set
        End Property
#End Region

#Region "公開メソッド"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            pri_init += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            pri_init = Math.Max(0, pri_init - 1)
            subRefresh()
        End Sub

        ''' <summary>シートを 1 枚の既定シートに戻す</summary>
        Public Sub Reset()
            StopCellEditing()
            Sheets.Clear()
            pri_active_idx = 0
            Sheets.Add(New SheetView())
        End Sub

        ''' <summary>アクティブセルの編集を始める</summary>
        Public Sub StartCellEditing(ByVal eventArgs As EventArgs, ByVal selectAll As Boolean)
            subStartEdit(Nothing, selectAll)
        End Sub

        ''' <summary>編集を確定して終える。編集中でなければ False</summary>
        Public Function StopCellEditing() As Boolean
            Return fncStopEdit(True)
        End Function

        ''' <summary>座標 (x, y) のデータセル。セルが無ければ (-1, -1, -1, -1)</summary>
        Public Function GetCellFromPixel(ByVal rowViewportIndex As Integer, ByVal columnViewportIndex As Integer, ByVal x As Integer, ByVal y As Integer) As CellRange
            Dim r As Integer = fncHit(fncViewRows(), y)
            Dim c As Integer = fncHit(fncViewCols(), x)
            If r < 0 OrElse c < 0 Then Return New CellRange(-1, -1, -1, -1)
            Dim s As CellRange = ActiveSheet.GetSpanCell(r, c)
            If s IsNot Nothing Then Return New CellRange(s.Row, s.Column, 1, 1)
            Return New CellRange(r, c, 1, 1)
        End Function

        ''' <summary>セルの画面上の矩形（画面外は Rectangle.Empty）</summary>
        Public Function GetCellRectangle(ByVal rowViewportIndex As Integer, ByVal columnViewportIndex As Integer, ByVal row As Integer, ByVal column As Integer) As Rectangle
            Return fncCellRect(row, column, fncViewRows(), fncViewCols())
        End Function

        ''' <summary>
        ''' The viewport index is ignored in this method and in the three below; the single top row
        ''' and left column live on the active sheet.
        ''' </summary>
        Public Function GetViewportTopRow(ByVal rowViewportIndex As Integer) As Integer
            Return ActiveSheet.pri_top
        End Function

        Public Sub SetViewportTopRow(ByVal rowViewportIndex As Integer, ByVal row As Integer)
            subSetTop(row)
        End Sub

        Public Function GetViewportLeftColumn(ByVal columnViewportIndex As Integer) As Integer
            Return ActiveSheet.pri_left
        End Function

        Public Sub SetViewportLeftColumn(ByVal columnViewportIndex As Integer, ByVal column As Integer)
            subSetLeft(column)
        End Sub
#End Region

#Region "配置計算"
        Private ReadOnly Property pro_header_h As Integer
            Get
                Dim s As SheetView = ActiveSheet
                If s Is Nothing OrElse Not s.ColumnHeaderVisible OrElse Not s.ColumnHeader.Visible Then Return 0
                Return s.ColumnHeader.pri_rows.Where(Function(d) d.Visible).Sum(Function(d) CInt(d.Size))
            End Get
        End Property

        Private ReadOnly Property pro_header_w As Integer
            Get
                Dim s As SheetView = ActiveSheet
                Return If(s Is Nothing OrElse Not s.RowHeaderVisible, 0, CInt(s.RowHeader.Width))
            End Get
        End Property

        ''' <summary>セルを描ける領域（スクロールバーを除く）</summary>
        Private ReadOnly Property pro_area As Rectangle
            Get
                Return New Rectangle(0, 0, ClientSize.Width - If(VerticalScrollBar.Visible, VerticalScrollBar.Width, 0),
                                     ClientSize.Height - If(HorizontalScrollBar.Visible, HorizontalScrollBar.Height, 0))
            End Get
        End Property

        ''' <summary>画面に入る列（固定列、続いて左端列から）</summary>
        Private Function fncViewCols() As List(Of srtLine)
            Dim res As New List(Of srtLine)
            Dim s As SheetView = ActiveSheet
            If s Is Nothing Then Return res
            Dim x As Integer = pro_header_w
            Dim fz As Integer = Math.Min(s.FrozenColumnCount, s.pri_cols.Count)
            For Each i As Integer In Enumerable.Range(0, fz).Concat(Enumerable.Range(Math.Max(s.pri_left, fz), Math.Max(0, s.pri_cols.Count - Math.Max(s.pri_left, fz))))
                If x >= pro_area.Right Then Exit For
                If s.pri_cols(i).Visible AndAlso s.pri_cols(i).Size > 0 Then
                    res.Add(New srtLine With {.Index = i, .Pos = x, .Size = CInt(s.pri_cols(i).Size)})
                    x += CInt(s.pri_cols(i).Size)
                End If
            Next
            Return res
        End Function

        Private Function fncViewRows() As List(Of srtLine)
            Dim res As New List(Of srtLine)
            Dim s As SheetView = ActiveSheet
            If s Is Nothing Then Return res
            Dim y As Integer = pro_header_h
            For i As Integer = s.pri_top To s.pri_rows.Count - 1
                If y >= pro_area.Bottom Then Exit For
                If s.pri_rows(i).Visible AndAlso s.pri_rows(i).Size > 0 Then
                    res.Add(New srtLine With {.Index = i, .Pos = y, .Size = CInt(s.pri_rows(i).Size)})
                    y += CInt(s.pri_rows(i).Size)
                End If
            Next
            Return res
        End Function

        Private Shared Function fncHit(ByVal prm_lines As List(Of srtLine), ByVal prm_pos As Integer) As Integer
            For Each l As srtLine In prm_lines
                If prm_pos >= l.Pos AndAlso prm_pos < l.Pos + l.Size Then Return l.Index
            Next
            Return -1
        End Function

        ''' <summary>セル（結合はその全体）の画面上の矩形。画面外なら Rectangle.Empty</summary>
        Private Function fncCellRect(ByVal r As Integer, ByVal c As Integer, ByVal prm_rows As List(Of srtLine), ByVal prm_cols As List(Of srtLine)) As Rectangle
            Dim lr = prm_rows.FindIndex(Function(l) l.Index = r)
            Dim lc = prm_cols.FindIndex(Function(l) l.Index = c)
            If lr < 0 OrElse lc < 0 Then Return Rectangle.Empty
            Dim rc As New Rectangle(prm_cols(lc).Pos, prm_rows(lr).Pos, prm_cols(lc).Size, prm_rows(lr).Size)
            Dim sp As CellRange = ActiveSheet.GetSpanCell(r, c)
            If sp IsNot Nothing AndAlso sp.Row = r AndAlso sp.Column = c Then
                rc.Width = prm_cols.Where(Function(l) l.Index >= c AndAlso l.Index < c + sp.ColumnCount).Sum(Function(l) l.Size)
                rc.Height = prm_rows.Where(Function(l) l.Index >= r AndAlso l.Index < r + sp.RowCount).Sum(Function(l) l.Size)
            End If
            Return rc
        End Function
#End Region

#Region "描画"
        Friend Sub subSheetChanged(ByVal prm_sheet As SheetView)
            If prm_sheet Is ActiveSheet Then subRefresh()
        End Sub

        ''' <summary>再描画を予約する（スクロールバーは次の描画の前に合わせる）</summary>
        Private Sub subRefresh()
            If pri_init > 0 OrElse ActiveSheet Is Nothing Then Return
            pri_bars_dirty = True
            Invalidate()
        End Sub

        ''' <summary>スクロールバーの表示と範囲を行数・列数に合わせる</summary>
        Private Sub subUpdateBars()
            Dim s As SheetView = ActiveSheet
            Dim rowsFit As Integer = fncFitCount(s.pri_rows, 0, ClientSize.Height - pro_header_h - HorizontalScrollBar.Height)
            Dim colsFit As Integer = fncFitCount(s.pri_cols, s.FrozenColumnCount, ClientSize.Width - pro_header_w - VerticalScrollBar.Width - s.pri_cols.Take(s.FrozenColumnCount).Where(Function(d) d.Visible).Sum(Function(d) CInt(d.Size)))
            ' 上の二行はバーの場所を引いて数える。全行・全列がバーなしで収まれば（Always でなければ）バーは出ないので、全部が収まる
            If VerticalScrollBarPolicy <> ScrollBarPolicy.Always AndAlso HorizontalScrollBarPolicy <> ScrollBarPolicy.Always AndAlso fncFitCount(s.pri_rows, 0, ClientSize.Height - pro_header_h) = s.pri_rows.Count AndAlso fncFitCount(s.pri_cols, 0, ClientSize.Width - pro_header_w) = s.pri_cols.Count Then
                rowsFit = s.pri_rows.Count : colsFit = s.pri_cols.Count - s.FrozenColumnCount
            End If
            subSetBar(VerticalScrollBar, VerticalScrollBarPolicy, s.pri_rows.Count - rowsFit, rowsFit, s.pri_top)
            subSetBar(HorizontalScrollBar, HorizontalScrollBarPolicy, s.pri_cols.Count - colsFit - s.FrozenColumnCount, colsFit, Math.Max(0, s.pri_left - s.FrozenColumnCount))
        End Sub

        ''' <summary>末尾から数えて領域に収まる行（列）の数</summary>
        Private Shared Function fncFitCount(ByVal prm_lines As List(Of LineData), ByVal prm_first As Integer, ByVal prm_space As Integer) As Integer
            Dim n As Integer = 0
            For i As Integer = prm_lines.Count - 1 To prm_first Step -1
                If prm_lines(i).Visible Then prm_space -= CInt(prm_lines(i).Size)
                If prm_space < 0 Then Exit For
                n += 1
            Next
            Return n
        End Function

        Private Shared Sub subSetBar(ByVal prm_bar As ScrollBar, ByVal prm_policy As ScrollBarPolicy, ByVal prm_max As Integer, ByVal prm_page As Integer, ByVal prm_value As Integer)
            prm_max = Math.Max(0, prm_max)
            prm_bar.Visible = prm_policy = ScrollBarPolicy.Always OrElse (prm_policy = ScrollBarPolicy.AsNeeded AndAlso prm_max > 0)
            prm_bar.pri_bar.LargeChange = Math.Max(1, prm_page)
            ' LargeChange は読み返すと元の Maximum で頭打ちになるので、頁の大きさから上限を出す
            prm_bar.pri_bar.Maximum = prm_max + Math.Max(1, prm_page) - 1
            prm_bar.pri_bar.Value = Math.Max(0, Math.Min(prm_max, prm_value))
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If ActiveSheet IsNot Nothing Then subUpdateBars()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim s As SheetView = ActiveSheet
            g.Clear(BackColor)
            If s Is Nothing Then Return
            If pri_bars_dirty Then
                pri_bars_dirty = False
                subUpdateBars()
            End If
            Dim rows As List(Of srtLine) = fncViewRows()
            Dim cols As List(Of srtLine) = fncViewCols()
            g.SetClip(pro_area)

            For Each lr As srtLine In rows
                For Each lc As srtLine In cols
                    Dim sp As CellRange = s.GetSpanCell(lr.Index, lc.Index)
                    If sp IsNot Nothing AndAlso (sp.Row <> lr.Index OrElse sp.Column <> lc.Index) Then Continue For
                    subPaintCell(g, s, lr.Index, lc.Index, fncCellRect(lr.Index, lc.Index, rows, cols))
                Next
            Next

            Dim act As Rectangle = fncCellRect(s.ActiveRowIndex, s.ActiveColumnIndex, rows, cols)
            If Not act.IsEmpty AndAlso FocusRenderer IsNot Nothing AndAlso (Focused OrElse pri_editor IsNot Nothing) Then FocusRenderer.Paint(g, act)

            subPaintHeaders(g, s, rows, cols)

            For Each ch As Chart.SpreadChart In s.Charts
                Using bmp As Bitmap = ch.RenderImage()
                    g.DrawImage(bmp, pro_header_w + ch.Location.X, pro_header_h + ch.Location.Y)
                End Using
            Next
        End Sub

        ''' <summary>1 セル：背景、セル型ごとの中身、グリッド線、選択の網掛け</summary>
        Private Sub subPaintCell(ByVal g As Graphics, ByVal s As SheetView, ByVal r As Integer, ByVal c As Integer, ByVal rc As Rectangle)
            Dim locked As Boolean = s.fncGetLocked(r, c)
            Dim ct As ICellType = s.GetCellType(r, c)
            Dim back As Color = s.fncStyle(r, c, Function(d) d.BackColor, Function(d) d.BackColor, Function(x) x.IsEmpty)
            If back.IsEmpty Then back = If(locked AndAlso Not s.LockBackColor.IsEmpty, s.LockBackColor, Color.White)
            Dim fore As Color = s.fncStyle(r, c, Function(d) d.ForeColor, Function(d) d.ForeColor, Function(x) x.IsEmpty)
            If fore.IsEmpty Then fore = If(locked AndAlso Not s.LockForeColor.IsEmpty, s.LockForeColor, Color.Black)
            If Not Enabled Then fore = SystemColors.GrayText
            Dim fnt As Font = If(s.fncStyle(r, c, Function(d) d.Font, Function(d) d.Font, Function(x) x Is Nothing), Font)
            Dim ha As CellHorizontalAlignment = s.fncStyle(r, c, Function(d) d.HAlign, Function(d) d.HAlign, Function(x) Not x.HasValue).GetValueOrDefault()
            If ha = CellHorizontalAlignment.General Then ha = If(TypeOf ct Is CellTypeBase, DirectCast(ct, CellTypeBase).pro_align, If(IsNumeric(s.GetValue(r, c)), CellHorizontalAlignment.Right, CellHorizontalAlignment.Left))
            Dim d0 As CellData = s.fncFindCell(r, c)
            Dim va As CellVerticalAlignment = If(d0 Is Nothing, CellVerticalAlignment.General, d0.VAlign.GetValueOrDefault())

            Using b As New SolidBrush(back)
                g.FillRectangle(b, rc)
            End Using
            Dim inner As Rectangle = Rectangle.Inflate(rc, -2, -1)
            Dim v As Object = s.GetValue(r, c)
            If TypeOf ct Is CheckBoxCellType Then
                Dim box As New Rectangle(inner.X + If(ha = CellHorizontalAlignment.Left, 0, (inner.Width - 13) \ If(ha = CellHorizontalAlignment.Right, 1, 2)), inner.Y + (inner.Height - 13) \ 2, 13, 13)
                Dim blnOn As Boolean = v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso CBool(v) OrElse (TypeOf v Is String AndAlso (v.ToString() = "1" OrElse String.Equals(v.ToString(), "True", StringComparison.OrdinalIgnoreCase)))
                ControlPaint.DrawCheckBox(g, box, If(blnOn, ButtonState.Checked, ButtonState.Normal) Or If(locked OrElse Not Enabled, ButtonState.Inactive, ButtonState.Normal))
                TextRenderer.DrawText(g, s.GetText(r, c), fnt, New Rectangle(box.Right + 2, inner.Y, Math.Max(0, inner.Right - box.Right - 2), inner.Height), fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            ElseIf TypeOf ct Is ButtonCellType Then
                Dim bt As ButtonCellType = DirectCast(ct, ButtonCellType)
                Dim face As Rectangle = Rectangle.Inflate(rc, -2, -2)
                ControlPaint.DrawButton(g, Rectangle.Inflate(rc, -1, -1), If(locked OrElse Not Enabled, ButtonState.Inactive, ButtonState.Normal))
                If face.Width > 0 AndAlso face.Height > 0 Then
                    Using bb As New Drawing2D.LinearGradientBrush(face, bt.ButtonColor, If(bt.ButtonColor2.IsEmpty, bt.ButtonColor, bt.ButtonColor2), Drawing2D.LinearGradientMode.Vertical)
                        g.FillRectangle(bb, face)
                    End Using
                End If
                If bt.Picture IsNot Nothing Then g.DrawImage(bt.Picture, face.X + (face.Width - bt.Picture.Width) \ 2, face.Y + (face.Height - bt.Picture.Height) \ 2)
                TextRenderer.DrawText(g, s.GetText(r, c), fnt, inner, fore, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
            ElseIf TypeOf v Is Image Then
                Dim img As Image = DirectCast(v, Image)
                Dim k As Double = Math.Min(1.0, Math.Min(inner.Width / img.Width, inner.Height / img.Height))
                Dim w As Integer = CInt(img.Width * k), h As Integer = CInt(img.Height * k)
                g.DrawImage(img, inner.X + (inner.Width - w) \ 2, inner.Y + (inner.Height - h) \ 2, w, h)
            Else
                If TypeOf ct Is ComboBoxCellType AndAlso Not locked AndAlso r = s.ActiveRowIndex AndAlso c = s.ActiveColumnIndex Then
                    ControlPaint.DrawComboButton(g, New Rectangle(rc.Right - 16, rc.Y + 1, 15, rc.Height - 2), ButtonState.Flat)
                    inner.Width -= 16
                End If
                Dim tf As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis Or
                    If(ha = CellHorizontalAlignment.Right, TextFormatFlags.Right, If(ha = CellHorizontalAlignment.Center, TextFormatFlags.HorizontalCenter, TextFormatFlags.Left)) Or
                    If(va = CellVerticalAlignment.Top, TextFormatFlags.Top, If(va = CellVerticalAlignment.Bottom, TextFormatFlags.Bottom, TextFormatFlags.VerticalCenter))
                If TypeOf ct Is TextCellType AndAlso (DirectCast(ct, TextCellType).Multiline OrElse DirectCast(ct, TextCellType).WordWrap) Then tf = tf Or TextFormatFlags.WordBreak
                TextRenderer.DrawText(g, s.GetText(r, c), fnt, inner, fore, tf)
            End If

            If s.HorizontalGridLine.Type <> GridLineType.None Then
                Using p As New Pen(s.HorizontalGridLine.Color)
                    g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
                End Using
            End If
            If s.VerticalGridLine.Type <> GridLineType.None Then
                Using p As New Pen(s.VerticalGridLine.Color)
                    g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                End Using
            End If
            If d0 IsNot Nothing AndAlso d0.Border IsNot Nothing Then d0.Border.subDraw(g, rc)
            If s.fncIsSelected(r, c) Then
                Using sb As New SolidBrush(Color.FromArgb(70, SystemColors.Highlight))
                    g.FillRectangle(sb, rc)
                End Using
            End If
        End Sub

        ''' <summary>列ヘッダー・行ヘッダー・左上隅（選択を含む見出しは強調）</summary>
        Private Sub subPaintHeaders(ByVal g As Graphics, ByVal s As SheetView, ByVal rows As List(Of srtLine), ByVal cols As List(Of srtLine))
            g.ResetClip()
            Dim hh As Integer = pro_header_h, hw As Integer = pro_header_w
            If hh > 0 Then
                Dim rnd As HeaderRendererBase = If(s.ColumnHeader.DefaultStyle.Renderer, pri_def_col_renderer)
                Dim y As Integer = 0
                For hr As Integer = 0 To s.ColumnHeader.pri_rows.Count - 1
                    Dim hd As LineData = s.ColumnHeader.pri_rows(hr)
                    If Not hd.Visible Then Continue For
                    For Each lc As srtLine In cols
                        Dim hs As CellRange = s.ColumnHeader.pri_spans.FirstOrDefault(Function(x) x.Contains(hr, lc.Index))
                        If hs IsNot Nothing AndAlso (hs.Row <> hr OrElse hs.Column <> lc.Index) Then Continue For
                        Dim hrc As New Rectangle(lc.Pos, y, lc.Size, CInt(hd.Size))
                        If hs IsNot Nothing Then
                            hrc.Width = cols.Where(Function(l) l.Index >= hs.Column AndAlso l.Index < hs.Column + hs.ColumnCount).Sum(Function(l) l.Size)
                            hrc.Height = s.ColumnHeader.pri_rows.Skip(hr).Take(hs.RowCount).Where(Function(d) d.Visible).Sum(Function(d) CInt(d.Size))
                        End If
                        Dim cd As CellData = SheetView.fncFindIn(s.ColumnHeader.pri_rows, hr, lc.Index)
                        Dim ap As New Appearance With {.ContainsSelection = lc.Index = s.ActiveColumnIndex OrElse s.pri_sels.Any(Function(x) x.Column = -1 OrElse (lc.Index >= x.Column AndAlso lc.Index < x.Column + x.ColumnCount)),
                            .BackColor = If(cd Is Nothing, Color.Empty, cd.BackColor), .ForeColor = If(cd Is Nothing, Color.Empty, cd.ForeColor), .Font = If(If(cd Is Nothing, Nothing, cd.Font), Font)}
                        rnd.PaintCell(g, hrc, ap, s.fncHeaderText(hr, lc.Index), False, True, 1.0F)
                    Next
                    y += CInt(hd.Size)
                Next
            End If
            If hw > 0 Then
                Dim rnd As HeaderRendererBase = If(s.RowHeader.DefaultStyle.Renderer, pri_def_row_renderer)
                For Each lr As srtLine In rows
                    Dim ap As New Appearance With {.ContainsSelection = lr.Index = s.ActiveRowIndex, .Font = Font}
                    rnd.PaintCell(g, New Rectangle(0, lr.Pos, hw, lr.Size), ap, (lr.Index + 1).ToString(), False, True, 1.0F)
                Next
                If hh > 0 Then pri_def_row_renderer.PaintCell(g, New Rectangle(0, 0, hw, hh), New Appearance(), "", False, True, 1.0F)
            End If
        End Sub
#End Region

#Region "スクロール"
        Private Sub subSetTop(ByVal prm_top As Integer)
            Dim s As SheetView = ActiveSheet
            prm_top = Math.Max(0, Math.Min(prm_top, s.pri_rows.Count - 1))
            If prm_top = s.pri_top Then Return
            Dim old As Integer = s.pri_top
            s.pri_top = prm_top
            subPlaceEditor()
            subRefresh()
            RaiseEvent TopChange(Me, New TopChangeEventArgs(old, prm_top))
        End Sub

        Private Sub subSetLeft(ByVal prm_left As Integer)
            Dim s As SheetView = ActiveSheet
            prm_left = Math.Max(0, Math.Min(Math.Max(prm_left, s.FrozenColumnCount), s.pri_cols.Count - 1))
            If prm_left = s.pri_left Then Return
            Dim old As Integer = s.pri_left
            s.pri_left = prm_left
            subPlaceEditor()
            subRefresh()
            RaiseEvent LeftChange(Me, New LeftChangeEventArgs(old, prm_left))
        End Sub

        ''' <summary>アクティブセルが見えるようにスクロールする（一度で目的の位置へ）</summary>
        Private Sub subShowActive()
            Dim s As SheetView = ActiveSheet
            Dim r As Integer = s.ActiveRowIndex, c As Integer = s.ActiveColumnIndex
            If r >= 0 AndAlso r < s.pri_rows.Count Then
                If r < s.pri_top Then
                    subSetTop(r)
                ElseIf Not fncViewRows().Any(Function(l) l.Index = r AndAlso l.Pos + l.Size <= pro_area.Bottom) Then
                    subSetTop(fncFirstFitting(s.pri_rows, 0, r, pro_area.Height - pro_header_h))
                End If
            End If
            If c >= s.FrozenColumnCount AndAlso c < s.pri_cols.Count Then
                If c < s.pri_left Then
                    subSetLeft(c)
                ElseIf Not fncViewCols().Any(Function(l) l.Index = c AndAlso l.Pos + l.Size <= pro_area.Right) Then
                    Dim fixedW As Integer = s.pri_cols.Take(s.FrozenColumnCount).Where(Function(d) d.Visible).Sum(Function(d) CInt(d.Size))
                    subSetLeft(fncFirstFitting(s.pri_cols, s.FrozenColumnCount, c, pro_area.Width - pro_header_w - fixedW))
                End If
            End If
        End Sub

        ''' <summary>prm_last までを領域に収めるときの最初の行（列）</summary>
        Private Shared Function fncFirstFitting(ByVal prm_lines As List(Of LineData), ByVal prm_min As Integer, ByVal prm_last As Integer, ByVal prm_space As Integer) As Integer
            Dim first As Integer = prm_last
            For i As Integer = prm_last To prm_min Step -1
                If prm_lines(i).Visible Then prm_space -= CInt(prm_lines(i).Size)
                If prm_space < 0 Then Exit For
                first = i
            Next
            Return first
        End Function

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If ActiveSheet IsNot Nothing AndAlso VerticalScrollBarPolicy <> ScrollBarPolicy.Never Then
                subSetTop(Math.Min(ActiveSheet.pri_top - Math.Sign(e.Delta) * 3, VerticalScrollBar.pri_bar.Maximum - VerticalScrollBar.pri_bar.LargeChange + 1))
            End If
        End Sub
#End Region

#Region "アクティブセルの移動"
        ''' <summary>LeaveCell（取消可）→ 移動 → EnterCell。移動したら True</summary>
        Private Function fncMoveTo(ByVal prm_row As Integer, ByVal prm_col As Integer, Optional ByVal prm_keep_sel As Boolean = False) As Boolean
            Dim s As SheetView = ActiveSheet
            If s.pri_rows.Count = 0 OrElse s.pri_cols.Count = 0 Then Return False
            prm_row = Math.Max(0, Math.Min(prm_row, s.pri_rows.Count - 1))
            prm_col = Math.Max(0, Math.Min(prm_col, s.pri_cols.Count - 1))
            fncStopEdit(True)
            If prm_row <> s.ActiveRowIndex OrElse prm_col <> s.ActiveColumnIndex Then
                Dim le As New LeaveCellEventArgs(pri_view, s.ActiveRowIndex, s.ActiveColumnIndex, prm_row, prm_col)
                RaiseEvent LeaveCell(Me, le)
                If le.Cancel Then Return False
                prm_row = Math.Max(0, Math.Min(le.NewRow, s.pri_rows.Count - 1))
                prm_col = Math.Max(0, Math.Min(le.NewColumn, s.pri_cols.Count - 1))
                s.SetActiveCell(prm_row, prm_col, Not prm_keep_sel)
                subRowSelect((ModifierKeys And Keys.Control) = Keys.Control)
                subShowActive()
                RaiseEvent EnterCell(Me, New EnterCellEventArgs(pri_view, s.ActiveRowIndex, s.ActiveColumnIndex))
            ElseIf Not prm_keep_sel Then
                s.ClearSelection()
                subRowSelect(False)
            End If
            Return True
        End Function

        ''' <summary>見えている次の行・列へ（結合セルは飛び越す）</summary>
        Private Sub subStep(ByVal prm_dr As Integer, ByVal prm_dc As Integer)
            Dim s As SheetView = ActiveSheet
            Dim r As Integer = s.ActiveRowIndex, c As Integer = s.ActiveColumnIndex
            Dim sp As CellRange = s.GetSpanCell(r, c)
            If sp IsNot Nothing AndAlso prm_dr > 0 Then r = sp.Row + sp.RowCount - 1
            If sp IsNot Nothing AndAlso prm_dc > 0 Then c = sp.Column + sp.ColumnCount - 1
            Do
                r += prm_dr : c += prm_dc
                If r < 0 OrElse c < 0 OrElse r >= s.pri_rows.Count OrElse c >= s.pri_cols.Count Then Return
            Loop Until s.pri_rows(r).Visible AndAlso s.pri_cols(c).Visible
            sp = s.GetSpanCell(r, c)
            If sp IsNot Nothing Then r = sp.Row : c = sp.Column
            fncMoveTo(r, c)
        End Sub
#End Region

#Region "マウス"
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If Not Focused Then Focus()
            fncStopEdit(True)
            MyBase.OnMouseDown(e)
            Dim s As SheetView = ActiveSheet
            If s Is Nothing OrElse Not pro_area.Contains(e.Location) Then Return
            Dim rows As List(Of srtLine) = fncViewRows(), cols As List(Of srtLine) = fncViewCols()
            Dim r As Integer = fncHit(rows, e.Y), c As Integer = fncHit(cols, e.X)
            Dim inColHead As Boolean = e.Y < pro_header_h, inRowHead As Boolean = e.X < pro_header_w
            ' Only the right edge of a column header starts a drag resize in this stub; Spread
            ' also lets users drag row edges in the row header to change row heights.
            pri_resize_col = If(inColHead AndAlso e.Button = MouseButtons.Left, fncResizeColAt(e.X), -1)
            If pri_resize_col >= 0 Then Return
            If inColHead Then r = fncHeaderRowAt(e.Y)
            If (Not inColHead AndAlso r < 0) OrElse (Not inRowHead AndAlso c < 0) Then Return
            Dim sp As CellRange = If(inColHead OrElse inRowHead, Nothing, s.GetSpanCell(r, c))
            If sp IsNot Nothing Then r = sp.Row : c = sp.Column
            Dim ce As New CellClickEventArgs(pri_view, r, If(inRowHead, -1, c), e.X, e.Y, e.Button, inColHead, inRowHead)
            RaiseEvent CellClick(Me, ce)
            If ce.Cancel OrElse (inColHead AndAlso inRowHead) Then Return
            If inColHead Then
                s.pri_sels.Clear() : s.AddSelection(-1, c, -1, 1)
            ElseIf inRowHead Then
                If fncMoveTo(r, s.ActiveColumnIndex) Then s.AddSelection(r, -1, 1, -1)
            ElseIf (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso e.Button = MouseButtons.Left Then
                subSelectTo(r, c)
            ElseIf fncMoveTo(r, c) AndAlso e.Button = MouseButtons.Left Then
                pri_drag_row = r : pri_drag_col = c
                subClickCellType(r, c)
            End If
        End Sub

        Private Function fncHeaderRowAt(ByVal y As Integer) As Integer
            Dim s As SheetView = ActiveSheet, top As Integer = 0
            For i As Integer = 0 To s.ColumnHeader.pri_rows.Count - 1
                If Not s.ColumnHeader.pri_rows(i).Visible Then Continue For
                top += CInt(s.ColumnHeader.pri_rows(i).Size)
                If y < top Then Return i
            Next
            Return 0
        End Function

        ''' <summary>アクティブセルから (r, c) までを選択範囲にする</summary>
        Private Sub subSelectTo(ByVal r As Integer, ByVal c As Integer)
            Dim s As SheetView = ActiveSheet
            s.pri_sels.Clear()
            s.AddSelection(Math.Min(r, s.ActiveRowIndex), Math.Min(c, s.ActiveColumnIndex), Math.Abs(r - s.ActiveRowIndex) + 1, Math.Abs(c - s.ActiveColumnIndex) + 1)
        End Sub

        ''' <summary>チェックボックスは値を反転、ボタンは押下として ButtonClicked（ロックされたボタンも押せる）、コンボは一覧を開く</summary>
        Private Sub subClickCellType(ByVal r As Integer, ByVal c As Integer)
            Dim s As SheetView = ActiveSheet
            Dim ct As ICellType = s.GetCellType(r, c)
            If s.fncGetLocked(r, c) AndAlso Not TypeOf ct Is ButtonCellType Then Return
            If TypeOf ct Is CheckBoxCellType Then
                Dim v As Object = s.GetValue(r, c)
                s.Models.Data.SetValue(r, c, Not (v IsNot Nothing AndAlso CBool(If(TypeOf v Is String AndAlso Not IsNumeric(v), Boolean.TryParse(CStr(v), Nothing) AndAlso CBool(v), v))))
                RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(pri_view, Nothing, r, c))
            ElseIf TypeOf ct Is ButtonCellType Then
                RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(pri_view, Nothing, r, c))
            ElseIf TypeOf ct Is ComboBoxCellType Then
                subStartEdit(Nothing, False)
            End If
        End Sub

        ''' <summary>列見出しの右端（±3 ピクセル）にある幅変更できる列。無ければ -1</summary>
        Private Function fncResizeColAt(ByVal x As Integer) As Integer
            For Each l As srtLine In fncViewCols()
                If Math.Abs(l.Pos + l.Size - x) <= 3 AndAlso ActiveSheet.pri_cols(l.Index).Resizable Then Return l.Index
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If ActiveSheet Is Nothing Then Return
            If pri_resize_col >= 0 Then
                Dim l As srtLine = fncViewCols().FirstOrDefault(Function(x) x.Index = pri_resize_col)
                If l.Size > 0 Then ActiveSheet.Columns(pri_resize_col).Width = Math.Max(4, e.X - l.Pos)
                Return
            End If
            If e.Button = MouseButtons.None AndAlso e.Y < pro_header_h AndAlso fncResizeColAt(e.X) >= 0 Then Cursor.Current = Cursors.VSplit
            If pri_drag_row < 0 OrElse e.Button <> MouseButtons.Left Then Return
            Dim cr As CellRange = GetCellFromPixel(0, 0, e.X, e.Y)
            If cr.Row >= 0 AndAlso (cr.Row <> pri_drag_row OrElse cr.Column <> pri_drag_col) Then subSelectTo(cr.Row, cr.Column)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            pri_drag_row = -1 : pri_drag_col = -1
            If pri_resize_col >= 0 Then
                Dim c As Integer = pri_resize_col
                pri_resize_col = -1
                RaiseEvent ColumnWidthChanged(Me, New ColumnWidthChangedEventArgs(c))
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim s As SheetView = ActiveSheet
            If s Is Nothing OrElse Not pro_area.Contains(e.Location) Then Return
            Dim inColHead As Boolean = e.Y < pro_header_h
            Dim cr As CellRange = GetCellFromPixel(0, 0, e.X, e.Y)
            Dim c As Integer = If(inColHead, fncHit(fncViewCols(), e.X), cr.Column)
            If c < 0 OrElse (Not inColHead AndAlso cr.Row < 0) Then Return
            Dim ce As New CellClickEventArgs(pri_view, If(inColHead, fncHeaderRowAt(e.Y), cr.Row), c, e.X, e.Y, e.Button, inColHead, False)
            RaiseEvent CellDoubleClick(Me, ce)
            If Not ce.Cancel AndAlso Not inColHead AndAlso e.Button = MouseButtons.Left AndAlso cr.Row = s.ActiveRowIndex AndAlso c = s.ActiveColumnIndex Then subStartEdit(Nothing, False)
        End Sub
#End Region

#Region "キー"
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Tab, Keys.Enter, Keys.Escape, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>入力文字はグリッドが受ける（メニューのショートカットに渡さず、OnKeyPress で編集を始める）</summary>
        Protected Overrides Function IsInputChar(ByVal charCode As Char) As Boolean
            Return True
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse ActiveSheet Is Nothing Then Return
            Dim s As SheetView = ActiveSheet
            Dim pageRows As Integer = Math.Max(1, fncViewRows().Count - 1)
            e.Handled = True
            Select Case e.KeyCode
                Case Keys.Up : subStep(-1, 0)
                Case Keys.Down, Keys.Enter : subStep(If(e.Shift AndAlso e.KeyCode = Keys.Enter, -1, 1), 0)
                Case Keys.Left : subStep(0, -1)
                Case Keys.Right : subStep(0, 1)
                Case Keys.Tab : subStep(0, If(e.Shift, -1, 1))
                Case Keys.Home : fncMoveTo(If(e.Control, 0, s.ActiveRowIndex), 0)
                Case Keys.End : fncMoveTo(If(e.Control, s.RowCount - 1, s.ActiveRowIndex), s.ColumnCount - 1)
                Case Keys.PageUp : fncMoveTo(s.ActiveRowIndex - pageRows, s.ActiveColumnIndex)
                Case Keys.PageDown : fncMoveTo(s.ActiveRowIndex + pageRows, s.ActiveColumnIndex)
                Case Keys.F2 : subStartEdit(Nothing, False)
                Case Keys.Space
                    If TypeOf s.GetCellType(s.ActiveRowIndex, s.ActiveColumnIndex) Is CheckBoxCellType OrElse TypeOf s.GetCellType(s.ActiveRowIndex, s.ActiveColumnIndex) Is ButtonCellType Then
                        subClickCellType(s.ActiveRowIndex, s.ActiveColumnIndex)
                    Else
                        e.Handled = False
                    End If
                Case Keys.Delete
                    For Each rg As CellRange In fncSelOrActive()
                        subEachCell(rg, Sub(r, c) If Not s.fncGetLocked(r, c) AndAlso s.GetValue(r, c) IsNot Nothing Then s.Models.Data.SetValue(r, c, Nothing))
                    Next
                Case Keys.C, Keys.Insert
                    If e.Control Then subCopy() Else e.Handled = False
                Case Keys.V
                    If e.Control Then subPaste() Else e.Handled = False
                Case Else
                    e.Handled = False
            End Select
            If e.Handled Then e.SuppressKeyPress = True
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse pri_editor IsNot Nothing OrElse ActiveSheet Is Nothing Then Return
            Dim ct As ICellType = ActiveSheet.GetCellType(ActiveSheet.ActiveRowIndex, ActiveSheet.ActiveColumnIndex)
            If TypeOf ct Is CheckBoxCellType OrElse TypeOf ct Is ButtonCellType Then Return
            If TypeOf ct Is NumberCellType AndAlso Not NumberCellType.fncNumChar(e.KeyChar) Then Return
            e.Handled = True
            subStartEdit(e.KeyChar.ToString(), False)
        End Sub
#End Region

#Region "クリップボード"
        Private Function fncSelOrActive() As List(Of CellRange)
            Dim s As SheetView = ActiveSheet
            Dim res As List(Of CellRange) = s.pri_sels.ToList()
            If res.Count = 0 Then res.Add(New CellRange(s.ActiveRowIndex, s.ActiveColumnIndex, 1, 1))
            Return res
        End Function

        ''' <summary>範囲内の各セル（-1 は行全体・列全体）に対して処理する</summary>
        Private Sub subEachCell(ByVal rg As CellRange, ByVal prm_act As Action(Of Integer, Integer))
            Dim s As SheetView = ActiveSheet
            Dim r1 As Integer = If(rg.Row < 0, 0, rg.Row), r2 As Integer = If(rg.Row < 0, s.RowCount, rg.Row + rg.RowCount) - 1
            Dim c1 As Integer = If(rg.Column < 0, 0, rg.Column), c2 As Integer = If(rg.Column < 0, s.ColumnCount, rg.Column + rg.ColumnCount) - 1
            For r As Integer = r1 To Math.Min(r2, s.RowCount - 1)
                For c As Integer = c1 To Math.Min(c2, s.ColumnCount - 1)
                    prm_act(r, c)
                Next
            Next
        End Sub

        ''' <summary>最初の選択範囲（無ければアクティブセル）をタブ区切りでコピーする</summary>
        Private Sub subCopy()
            Dim s As SheetView = ActiveSheet
            Dim sb As New System.Text.StringBuilder()
            Dim lastRow As Integer = -1
            subEachCell(fncSelOrActive()(0), Sub(r, c)
                                                 If lastRow >= 0 Then sb.Append(If(r <> lastRow, vbCrLf, vbTab))
                                                 lastRow = r
                                                 sb.Append(s.GetText(r, c))
                                             End Sub)
            If sb.Length = 0 Then Return
            Clipboard.SetText(sb.ToString())
            RaiseEvent ClipboardChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>ClipboardPasting（Handled で取消）の後、タブ区切り文字をアクティブセルから貼る</summary>
        Private Sub subPaste()
            Dim ce As New ClipboardPastingEventArgs()
            RaiseEvent ClipboardPasting(Me, ce)
            If ce.Handled OrElse Not Clipboard.ContainsText() Then Return
            Dim s As SheetView = ActiveSheet
            Dim top As CellRange = fncSelOrActive()(0)
            Dim r0 As Integer = Math.Max(0, top.Row), c0 As Integer = Math.Max(0, top.Column)
            Dim lines() As String = Clipboard.GetText().TrimEnd(ControlChars.Cr, ControlChars.Lf).Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
            For i As Integer = 0 To lines.Length - 1
                Dim items() As String = lines(i).Split(ControlChars.Tab)
                For j As Integer = 0 To items.Length - 1
                    Dim r As Integer = r0 + i, c As Integer = c0 + j
                    If r < s.RowCount AndAlso c < s.ColumnCount AndAlso Not s.fncGetLocked(r, c) Then s.Models.Data.SetValue(r, c, s.fncParse(r, c, items(j)))
                Next
            Next
            RaiseEvent ClipboardPasted(Me, EventArgs.Empty)
        End Sub
#End Region

#Region "編集"
        ''' <summary>アクティブセルに編集コントロールを置く（ロック・チェック・ボタンは除く）</summary>
        Private Sub subStartEdit(ByVal prm_text As String, ByVal prm_select_all As Boolean)
            Dim s As SheetView = ActiveSheet
            If pri_editor IsNot Nothing OrElse s Is Nothing OrElse s.RowCount = 0 OrElse s.ColumnCount = 0 Then Return
            Dim r As Integer = s.ActiveRowIndex, c As Integer = s.ActiveColumnIndex
            Dim ct As ICellType = s.GetCellType(r, c)
            If s.fncGetLocked(r, c) OrElse TypeOf ct Is CheckBoxCellType OrElse TypeOf ct Is ButtonCellType OrElse Not fncEditable() Then Return
            Dim se As New EditModeStartingEventArgs()
            RaiseEvent EditModeStarting(Me, se)
            If se.Cancel Then Return
            subShowActive()
            Dim fnt As Font = If(s.fncStyle(r, c, Function(d) d.Font, Function(d) d.Font, Function(x) x Is Nothing), Font)
            Dim ed As Control
            If TypeOf ct Is ComboBoxCellType Then
                Dim cb As ComboBoxCellType = DirectCast(ct, ComboBoxCellType)
                Dim combo As New FpCombo With {.BorderStyle = BorderStyle.None, .Font = fnt, .Editable = cb.Editable}
                combo.Items.AddRange(cb.Items)
                combo.SelectedIndex = Math.Min(cb.fncIndexOf(s.GetValue(r, c)), cb.Items.Length - 1)
                If combo.SelectedIndex < 0 AndAlso cb.Editable Then combo.Text = s.GetText(r, c)
                AddHandler combo.SelectedIndexChanged, Sub() RaiseEvent ComboSelChange(Me, New EditorNotifyEventArgs(pri_view, combo, r, c))
                ed = combo
            Else
                Dim tb As New GeneralEditor With {.BorderStyle = BorderStyle.None, .Font = fnt}
                Dim v As Object = s.GetValue(r, c)
                If TypeOf ct Is TextCellType Then
                    tb.Multiline = DirectCast(ct, TextCellType).Multiline
                    tb.MaxLength = DirectCast(ct, TextCellType).MaxLength
                End If
                If v Is Nothing AndAlso prm_text Is Nothing AndAlso TypeOf ct Is DateTimeCellType Then prm_text = DirectCast(ct, DateTimeCellType).fncFormat(DirectCast(ct, DateTimeCellType).DefaultDateTime)
                tb.Text = If(prm_text, If(TypeOf ct Is NumberCellType AndAlso IsNumeric(v), CDbl(v).ToString(), s.GetText(r, c)))
                If TypeOf ct Is NumberCellType Then
                    tb.TextAlign = HorizontalAlignment.Right
                    AddHandler tb.KeyPress, Sub(o, ke) ke.Handled = Not (Char.IsControl(ke.KeyChar) OrElse NumberCellType.fncNumChar(ke.KeyChar))
                End If
                AddHandler tb.TextChanged, Sub() RaiseEvent EditChange(Me, New EditorNotifyEventArgs(pri_view, tb, r, c))
                ed = tb
            End If
            pri_edit_row = r : pri_edit_col = c
            AddHandler ed.KeyDown, AddressOf subEditorKeyDown
            AddHandler ed.Leave, Sub() If pri_editor Is ed Then fncStopEdit(True)
            pri_editor = ed
            subPlaceEditor()
            Controls.Add(ed)
            ed.Focus()
            Dim edt As GeneralEditor = DirectCast(ed, GeneralEditor)
            If prm_select_all OrElse TypeOf ed Is FpCombo Then edt.SelectAll() Else edt.Select(edt.TextLength, 0)
            If TypeOf ed Is FpCombo Then DirectCast(ed, FpCombo).DroppedDown = True
            RaiseEvent EditModeOn(Me, EventArgs.Empty)
            Invalidate()
        End Sub

        ''' <summary>操作モードが編集を許すか</summary>
        Private Function fncEditable() As Boolean
            Select Case ActiveSheet.OperationMode
                Case OperationMode.Normal, OperationMode.RowMode
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>行モード系では、アクティブ行全体を選択範囲にする（MultiSelect は Ctrl で追加）</summary>
        Private Sub subRowSelect(ByVal prm_add As Boolean)
            Dim s As SheetView = ActiveSheet
            If s.OperationMode < OperationMode.RowMode Then Return
            If Not (prm_add AndAlso s.OperationMode >= OperationMode.MultiSelect) Then s.pri_sels.Clear()
            s.AddSelection(s.ActiveRowIndex, -1, 1, -1)
        End Sub

        ''' <summary>編集コントロールをセルの位置に合わせる（画面外なら隠す）</summary>
        Private Sub subPlaceEditor()
            If pri_editor Is Nothing Then Return
            Dim rc As Rectangle = fncCellRect(pri_edit_row, pri_edit_col, fncViewRows(), fncViewCols())
            pri_editor.Visible = Not rc.IsEmpty
            If rc.IsEmpty Then Return
            rc.Inflate(-2, -2)
            If Not DirectCast(pri_editor, GeneralEditor).Multiline Then
                Dim h As Integer = pri_editor.PreferredSize.Height
                rc = New Rectangle(rc.X, rc.Y + Math.Max(0, (rc.Height - h) \ 2), rc.Width, Math.Min(rc.Height, h))
            End If
            pri_editor.Bounds = rc
        End Sub

        ''' <summary>編集を終える。prm_commit なら入力をセル型で変換して値にする</summary>
        Private Function fncStopEdit(ByVal prm_commit As Boolean) As Boolean
            Dim ed As Control = pri_editor
            If ed Is Nothing Then Return False
            pri_editor = Nothing
            Dim s As SheetView = ActiveSheet
            If prm_commit Then
                Dim ct As ICellType = s.GetCellType(pri_edit_row, pri_edit_col)
                Dim v As Object
                If TypeOf ed Is FpCombo Then
                    v = DirectCast(ct, ComboBoxCellType).fncValueAt(DirectCast(ed, FpCombo).Items.IndexOf(ed.Text), ed.Text)
                Else
                    v = s.fncParse(pri_edit_row, pri_edit_col, ed.Text)
                End If
                If Not Object.Equals(v, s.GetValue(pri_edit_row, pri_edit_col)) Then s.Models.Data.SetValue(pri_edit_row, pri_edit_col, v)
            End If
            ' 編集コントロール自身のイベント中に呼ばれることがあるので、破棄は後で行う
            If ed.ContainsFocus Then Focus()
            ed.Visible = False
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(Sub()
                                                  Controls.Remove(ed)
                                                  ed.Dispose()
                                              End Sub))
            Else
                Controls.Remove(ed)
                ed.Dispose()
            End If
            RaiseEvent EditModeOff(Me, EventArgs.Empty)
            Invalidate()
            Return True
        End Function

        ''' <summary>編集中のキー：KeyDown を通知した後、Enter・Tab・Esc・上下で確定・取消・移動</summary>
        Private Sub subEditorKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim multi As Boolean = TypeOf sender Is GeneralEditor AndAlso DirectCast(sender, GeneralEditor).Multiline
            Select Case e.KeyCode
                Case Keys.Escape
                    fncStopEdit(False)
                Case Keys.Enter
                    If multi AndAlso e.Alt Then Return
                    fncStopEdit(True) : subStep(If(e.Shift, -1, 1), 0)
                Case Keys.Tab
                    fncStopEdit(True) : subStep(0, If(e.Shift, -1, 1))
                Case Keys.Up, Keys.Down
                    If multi OrElse TypeOf sender Is FpCombo Then Return
                    fncStopEdit(True) : subStep(If(e.KeyCode = Keys.Up, -1, 1), 0)
                Case Else
                    Return
            End Select
            e.Handled = True : e.SuppressKeyPress = True
        End Sub
#End Region
    End Class
End Namespace
