' Stand-in for the commercial spreadsheet/chart control, written from the library's calls.
' セル型（表示書式・入力変換）、エディタ、ヘッダー描画
Namespace FarPoint.Win
    ''' <summary>罫線の種類（値は線の太さ・形の区分）</summary>
    Public Enum ComplexBorderSideStyle
        None = 0
        HairLine = 1
        Dotted = 2
        DashDotDot = 3
        DashDot = 4
        ThinLine = 6
        MediumLine = 11
        ThickLine = 12
        DoubleLine = 13
    End Enum

    Public Class ComplexBorderSide
        Public Sub New(ByVal style As ComplexBorderSideStyle)
            Me.New(Color.Black, style)
        End Sub
        Public Sub New(ByVal color As Color, ByVal style As ComplexBorderSideStyle)
            Me.Color = color : Me.Style = style
        End Sub
        Public ReadOnly Property Color As Color
        Public ReadOnly Property Style As ComplexBorderSideStyle

        ''' <summary>辺を描く（二重線は内側にもう 1 本）</summary>
        Friend Sub subDraw(ByVal g As Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal dx As Integer, ByVal dy As Integer)
            If Style = ComplexBorderSideStyle.None Then Return
            Dim w As Single = If(Style = ComplexBorderSideStyle.MediumLine, 2.0F, If(Style = ComplexBorderSideStyle.ThickLine, 3.0F, 1.0F))
            Using p As New Pen(Color, w)
                Select Case Style
                    Case ComplexBorderSideStyle.Dotted, ComplexBorderSideStyle.HairLine : p.DashStyle = Drawing2D.DashStyle.Dot
                    Case ComplexBorderSideStyle.DashDot : p.DashStyle = Drawing2D.DashStyle.DashDot
                    Case ComplexBorderSideStyle.DashDotDot : p.DashStyle = Drawing2D.DashStyle.DashDotDot
                End Select
                g.DrawLine(p, x1, y1, x2, y2)
                If Style = ComplexBorderSideStyle.DoubleLine Then g.DrawLine(p, x1 + dx * 2, y1 + dy * 2, x2 + dx * 2, y2 + dy * 2)
            End Using
        End Sub
    End Class

    Public Class ComplexBorder
        Public Sub New(ByVal left As ComplexBorderSide, ByVal top As ComplexBorderSide, ByVal right As ComplexBorderSide, ByVal bottom As ComplexBorderSide)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub
        Public ReadOnly Property Left As ComplexBorderSide
        Public ReadOnly Property Top As ComplexBorderSide
        Public ReadOnly Property Right As ComplexBorderSide
        Public ReadOnly Property Bottom As ComplexBorderSide

        Friend Sub subDraw(ByVal g As Graphics, ByVal r As Rectangle)
            If Left IsNot Nothing Then Left.subDraw(g, r.Left, r.Top, r.Left, r.Bottom - 1, 1, 0)
            If Top IsNot Nothing Then Top.subDraw(g, r.Left, r.Top, r.Right - 1, r.Top, 0, 1)
            If Right IsNot Nothing Then Right.subDraw(g, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1, -1, 0)
            If Bottom IsNot Nothing Then Bottom.subDraw(g, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1, 0, -1)
        End Sub
    End Class

    ''' <summary>コンボボックスセルの編集コントロール</summary>
    ''' <summary>
    ''' コンボボックスセルの編集コントロール。文字セルと同じ編集欄（GeneralEditor）に一覧を付けたもの。
    ''' 上下キーまたは一覧のクリックで選ぶ。
    ''' </summary>
    Public Class FpCombo
        Inherits Spread.CellType.GeneralEditor
        Private ReadOnly pri_list As New DropList(Me)
        Private pri_index As Integer = -1

        Public Event SelectedIndexChanged As EventHandler

        Public ReadOnly Property Items As New List(Of String)

        ''' <summary>False なら一覧にない文字は入力できない</summary>
        Public Property Editable As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
                BackColor = SystemColors.Window
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return pri_index
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= Items.Count OrElse value = pri_index Then Return
                pri_index = value
                Text = If(value < 0, "", Items(value))
                SelectAll()
                pri_list.Invalidate()
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>一覧を編集欄の下（入らなければ上）に出す</summary>
        Public Property DroppedDown As Boolean
            Get
                Return pri_list.Visible
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso Parent IsNot Nothing AndAlso Items.Count > 0 Then
                    Dim h As Integer = Math.Min(8, Items.Count) * pri_list.pro_item_h + 2
                    Dim y As Integer = If(Bottom + h > Parent.ClientSize.Height AndAlso Top - h >= 0, Top - h, Bottom + 2)
                    pri_list.Bounds = New Rectangle(Left, y, Math.Max(Width, 80), h)
                    If pri_list.Parent IsNot Parent Then Parent.Controls.Add(pri_list)
                    pri_list.BringToFront()
                End If
                pri_list.Visible = value AndAlso Items.Count > 0
            End Set
        End Property

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down
                    SelectedIndex = Math.Max(0, Math.Min(Items.Count - 1, pri_index + If(e.KeyCode = Keys.Up, -1, 1)))
                    e.Handled = True
                Case Keys.F4
                    DroppedDown = Not DroppedDown
                    e.Handled = True
            End Select
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then DroppedDown = False
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then pri_list.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>一覧（フォーカスを取らないので、クリックしても編集は終わらない）</summary>
        Private Class DropList
            Inherits Control
            Private ReadOnly pri_owner As FpCombo

            Public Sub New(ByVal prm_owner As FpCombo)
                pri_owner = prm_owner
                SetStyle(ControlStyles.Selectable, False)
                SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
                Visible = False
                BackColor = SystemColors.Window
            End Sub

            Friend ReadOnly Property pro_item_h As Integer
                Get
                    Return pri_owner.Font.Height + 2
                End Get
            End Property

            Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
                e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
                For i As Integer = 0 To pri_owner.Items.Count - 1
                    Dim r As New Rectangle(1, 1 + i * pro_item_h, Width - 2, pro_item_h)
                    If i = pri_owner.SelectedIndex Then e.Graphics.FillRectangle(SystemBrushes.Highlight, r)
                    TextRenderer.DrawText(e.Graphics, pri_owner.Items(i), pri_owner.Font, r, If(i = pri_owner.SelectedIndex, SystemColors.HighlightText, SystemColors.WindowText), TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
                Next
            End Sub

            Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
                MyBase.OnMouseDown(e)
                Dim idx As Integer = (e.Y - 1) \ pro_item_h
                If idx >= 0 AndAlso idx < pri_owner.Items.Count Then
                    Visible = False
                    pri_owner.SelectedIndex = idx
                End If
            End Sub
        End Class
    End Class
End Namespace

Namespace FarPoint.Win.Spread
    ''' <summary>セル描画時の外観（ヘッダー描画に渡す）</summary>
    Public Class Appearance
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property ContainsSelection As Boolean
    End Class
End Namespace

Namespace FarPoint.Win.Spread.CellType
    ''' <summary>
    ''' This interface declares no members in the stub, unlike FarPoint Spread, where ICellType
    ''' carries the formatting, parsing, editor and painting members that cell types implement.
    ''' </summary>
    Public Interface ICellType
    End Interface

    ''' <summary>セル型の共通部分：値 → 表示文字列、入力文字列 → 値</summary>
    Public MustInherit Class CellTypeBase
        Implements ICellType

        Friend Overridable Function fncFormat(ByVal prm_value As Object) As String
            Return If(prm_value Is Nothing, "", Convert.ToString(prm_value))
        End Function

        Friend Overridable Function fncParse(ByVal prm_text As String) As Object
            Return If(String.IsNullOrEmpty(prm_text), Nothing, prm_text)
        End Function

        Friend Overridable ReadOnly Property pro_align As CellHorizontalAlignment
            Get
                Return CellHorizontalAlignment.Left
            End Get
        End Property
    End Class

    Public Class TextCellType
        Inherits CellTypeBase
        Public Property MaxLength As Integer = 255
        Public Property Multiline As Boolean
        Public Property WordWrap As Boolean
    End Class

    Public Class NumberCellType
        Inherits CellTypeBase
        Public Property DecimalPlaces As Integer = 2
        Public Property MaximumValue As Double = 99999999999999.0
        Public Property MinimumValue As Double = -99999999999999.0
        Public Property NullDisplay As String = ""
        Public Property ShowSeparator As Boolean
        Public Property SpinDecimalIncrement As Single = 1

        Friend Overrides Function fncFormat(ByVal prm_value As Object) As String
            Dim d As Double
            If prm_value Is Nothing OrElse Not Double.TryParse(Convert.ToString(prm_value), Globalization.NumberStyles.Any, Nothing, d) Then Return NullDisplay
            Return d.ToString(If(ShowSeparator, "N", "F") & Math.Max(0, DecimalPlaces).ToString())
        End Function

        ''' <summary>数値に変換し、最小値・最大値に収める。空や数値でない文字は Nothing</summary>
        Friend Overrides Function fncParse(ByVal prm_text As String) As Object
            Dim d As Double
            If Not Double.TryParse(prm_text, Globalization.NumberStyles.Any, Nothing, d) Then Return Nothing
            Return Math.Round(Math.Min(MaximumValue, Math.Max(MinimumValue, d)), Math.Min(15, Math.Max(0, DecimalPlaces)))
        End Function

        Friend Overrides ReadOnly Property pro_align As CellHorizontalAlignment
            Get
                Return CellHorizontalAlignment.Right
            End Get
        End Property

        ''' <summary>数値の入力に使える文字（数字・符号・小数点・桁区切り）</summary>
        Friend Shared Function fncNumChar(ByVal prm_char As Char) As Boolean
            Return Char.IsDigit(prm_char) OrElse "-+.,".IndexOf(prm_char) >= 0
        End Function
    End Class

    Public Class CheckBoxCellType
        Inherits CellTypeBase
        Public Property Caption As String = ""
        Public Property ThreeState As Boolean

        Friend Overrides Function fncFormat(ByVal prm_value As Object) As String
            Return Caption
        End Function

        Friend Overrides Function fncParse(ByVal prm_text As String) As Object
            Dim b As Boolean
            If Boolean.TryParse(prm_text, b) Then Return b
            Return prm_text = "1"
        End Function

        Friend Overrides ReadOnly Property pro_align As CellHorizontalAlignment
            Get
                Return CellHorizontalAlignment.Center
            End Get
        End Property
    End Class

    Public Class ButtonCellType
        Inherits CellTypeBase
        Public Property Text As String = ""
        Public Property Picture As Image
        Public Property ButtonColor As Color = SystemColors.Control
        Public Property ButtonColor2 As Color = Color.Empty

        Friend Overrides Function fncFormat(ByVal prm_value As Object) As String
            Return If(prm_value Is Nothing OrElse TypeOf prm_value Is Boolean, Text, Convert.ToString(prm_value))
        End Function

        Friend Overrides ReadOnly Property pro_align As CellHorizontalAlignment
            Get
                Return CellHorizontalAlignment.Center
            End Get
        End Property
    End Class

    Public Enum EditorValue
        [String] = 0
        Index = 1
        ItemData = 2
    End Enum

    ''' <summary>コンボボックス。値は EditorValue に従い文字列・番号・ItemData のどれかを持つ</summary>
    Public Class ComboBoxCellType
        Inherits CellTypeBase
        Public Property Items As String() = New String() {}
        Public Property ItemData As String() = New String() {}
        Public Property Editable As Boolean
        Public Property EditorValue As EditorValue

        Friend Function fncIndexOf(ByVal prm_value As Object) As Integer
            If prm_value Is Nothing Then Return -1
            Select Case EditorValue
                Case EditorValue.Index
                    Return If(IsNumeric(prm_value), CInt(prm_value), -1)
                Case EditorValue.ItemData
                    Return Array.IndexOf(ItemData, Convert.ToString(prm_value))
                Case Else
                    Return Array.IndexOf(Items, Convert.ToString(prm_value))
            End Select
        End Function

        Friend Function fncValueAt(ByVal prm_idx As Integer, ByVal prm_text As String) As Object
            If prm_idx < 0 Then Return If(Editable AndAlso prm_text <> "", prm_text, Nothing)
            Select Case EditorValue
                Case EditorValue.Index
                    Return prm_idx
                Case EditorValue.ItemData
                    Return If(prm_idx < ItemData.Length, ItemData(prm_idx), Nothing)
                Case Else
                    Return Items(prm_idx)
            End Select
        End Function

        Friend Overrides Function fncFormat(ByVal prm_value As Object) As String
            Dim idx As Integer = fncIndexOf(prm_value)
            If idx >= 0 AndAlso idx < Items.Length Then Return Items(idx)
            Return If(EditorValue = EditorValue.String AndAlso prm_value IsNot Nothing, Convert.ToString(prm_value), "")
        End Function

        Friend Overrides Function fncParse(ByVal prm_text As String) As Object
            Return fncValueAt(Array.IndexOf(Items, prm_text), prm_text)
        End Function
    End Class

    ''' <summary>
    ''' This class has an empty body in the stub, unlike FarPoint Spread, whose
    ''' MultiColumnComboBoxCellType has list source and column settings and its own display and
    ''' parsing behaviour.
    ''' </summary>
    Public Class MultiColumnComboBoxCellType
        Inherits CellTypeBase
    End Class

    Public Enum DateTimeFormat
        ShortDate = 0
        LongDate = 1
        TimeOnly = 2
        ShortDateWithTime = 3
        UserDefined = 4
    End Enum

    Public Class DateTimeCellType
        Inherits CellTypeBase
        Public Property DateTimeFormat As DateTimeFormat
        Public Property DropDownButton As Boolean
        Public Property SpinButton As Boolean
        ''' <summary>空のセルの編集を始めたときの初期値</summary>
        Public Property DefaultDateTime As Date = Date.Today
        Public Property MinimumDate As Date = New Date(1900, 1, 1)
        Public Property MaximumDate As Date = New Date(2999, 12, 31)
        Public Property UserDefinedFormat As String = "yyyy/MM/dd"

        Friend Overrides Function fncFormat(ByVal prm_value As Object) As String
            If prm_value Is Nothing OrElse Not IsDate(prm_value) Then Return ""
            Dim fmts() As String = {"yyyy/MM/dd", "yyyy年M月d日", "HH:mm", "yyyy/MM/dd HH:mm", UserDefinedFormat}
            Return CDate(prm_value).ToString(fmts(DateTimeFormat))
        End Function

        Friend Overrides Function fncParse(ByVal prm_text As String) As Object
            Dim d As Date
            If Not Date.TryParse(prm_text, d) Then Return Nothing
            Return If(d < MinimumDate, MinimumDate, If(d > MaximumDate, MaximumDate, d))
        End Function
    End Class

    ''' <summary>文字・数値・日付セルの編集コントロール</summary>
    Public Class GeneralEditor
        Inherits TextBox
        ''' <summary>上余白（セル内で編集欄を下げる量）</summary>
        Public Property MarginTop As Integer

        ''' <summary>Enter・Tab・Esc・上下はグリッドの移動に使うため入力キーとして受ける</summary>
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return fncGridKey(keyData) OrElse MyBase.IsInputKey(keyData)
        End Function

        Friend Shared Function fncGridKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Escape, Keys.Up, Keys.Down
                    Return True
            End Select
            Return False
        End Function
    End Class

    ''' <summary>複数列コンボの編集コントロール（一覧は SubEditor のグリッド）</summary>
    Public Class MultiColumnEditor
        Inherits Control
        Public ReadOnly Property SubEditor As Control = New FpSpread()
    End Class

    ''' <summary>ヘッダーセルの描画。選択を含む見出しは ActiveBackgroundColor で塗る</summary>
    Public MustInherit Class HeaderRendererBase
        Public Property ActiveBackgroundColor As Color = Color.FromArgb(255, 213, 141)

        Public Overridable Sub PaintCell(ByVal g As Graphics, ByVal r As Rectangle, ByVal appearance As Appearance, ByVal value As Object, ByVal isSelected As Boolean, ByVal isLocked As Boolean, ByVal zoomFactor As Single)
            Dim back As Color = If(appearance.ContainsSelection, ActiveBackgroundColor, If(appearance.BackColor.IsEmpty, SystemColors.Control, appearance.BackColor))
            Using b As New SolidBrush(back)
                g.FillRectangle(b, r)
            End Using
            g.DrawRectangle(Pens.Gray, r.X, r.Y, r.Width - 1, r.Height - 1)
            TextRenderer.DrawText(g, Convert.ToString(value), If(appearance.Font, Control.DefaultFont), r,
                                  If(appearance.ForeColor.IsEmpty, Color.Black, appearance.ForeColor),
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
        End Sub
    End Class

    Public Class EnhancedColumnHeaderRenderer
        Inherits HeaderRendererBase
    End Class

    Public Class EnhancedRowHeaderRenderer
        Inherits HeaderRendererBase
    End Class
End Namespace
