' Stand-in for the commercial spreadsheet/chart control, written from the library's calls.
' イベント引数・デリゲート、スクロールバー・描画部品・シート集合
Imports FarPoint.Win.Spread.Model

Namespace FarPoint.Win.Spread
    Public Class CellClickEventArgs
        Inherits EventArgs
        Public Sub New(ByVal view As SpreadView, ByVal row As Integer, ByVal column As Integer, ByVal x As Integer, ByVal y As Integer, ByVal button As MouseButtons, ByVal columnHeader As Boolean, ByVal rowHeader As Boolean)
            Me.View = view : Me.Row = row : Me.Column = column : Me.X = x : Me.Y = y
            Me.Button = button : Me.ColumnHeader = columnHeader : Me.RowHeader = rowHeader
        End Sub
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer
        Public ReadOnly Property Button As MouseButtons
        Public ReadOnly Property ColumnHeader As Boolean
        Public ReadOnly Property RowHeader As Boolean
        Public Property Cancel As Boolean
    End Class

    Public Class EditorNotifyEventArgs
        Inherits EventArgs
        Public Sub New(ByVal view As SpreadView, ByVal editingControl As Control, ByVal row As Integer, ByVal column As Integer)
            Me.View = view : Me.EditingControl = editingControl : Me.Row = row : Me.Column = column
        End Sub
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property EditingControl As Control
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
    End Class

    Public Class EnterCellEventArgs
        Inherits EventArgs
        Public Sub New(ByVal view As SpreadView, ByVal row As Integer, ByVal column As Integer)
            Me.View = view : Me.Row = row : Me.Column = column
        End Sub
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
    End Class

    Public Class LeaveCellEventArgs
        Inherits EventArgs
        Public Sub New(ByVal view As SpreadView, ByVal row As Integer, ByVal column As Integer, ByVal newRow As Integer, ByVal newColumn As Integer)
            Me.View = view : Me.Row = row : Me.Column = column : Me.NewRow = newRow : Me.NewColumn = newColumn
        End Sub
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Property NewRow As Integer
        Public Property NewColumn As Integer
        Public Property Cancel As Boolean
    End Class

    Public Class TopChangeEventArgs
        Inherits EventArgs
        Public Sub New(ByVal oldTop As Integer, ByVal newTop As Integer)
            Me.OldTop = oldTop : Me.NewTop = newTop
        End Sub
        Public ReadOnly Property OldTop As Integer
        Public ReadOnly Property NewTop As Integer
    End Class

    Public Class LeftChangeEventArgs
        Inherits EventArgs
        Public Sub New(ByVal oldLeft As Integer, ByVal newLeft As Integer)
            Me.OldLeft = oldLeft : Me.NewLeft = newLeft
        End Sub
        Public ReadOnly Property OldLeft As Integer
        Public ReadOnly Property NewLeft As Integer
    End Class

    Public Class ClipboardPastingEventArgs
        Inherits EventArgs
        Public Property Handled As Boolean
    End Class

    Public Class EditModeStartingEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
    End Class

    Public Class ColumnWidthChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal column As Integer)
            Me.Column = column
        End Sub
        Public ReadOnly Property Column As Integer
    End Class

    ''' <summary>
    ''' Carries no data in this stub, and the grid here declares no event that uses it; Spread's
    ''' text-tip event arguments also carry the cell and the tip text.
    ''' </summary>
    Public Class TextTipFetchEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub CellClickEventHandler(ByVal sender As Object, ByVal e As CellClickEventArgs)
    Public Delegate Sub EditorNotifyEventHandler(ByVal sender As Object, ByVal e As EditorNotifyEventArgs)
    Public Delegate Sub EnterCellEventHandler(ByVal sender As Object, ByVal e As EnterCellEventArgs)
    Public Delegate Sub LeaveCellEventHandler(ByVal sender As Object, ByVal e As LeaveCellEventArgs)
    Public Delegate Sub TopChangeEventHandler(ByVal sender As Object, ByVal e As TopChangeEventArgs)
    Public Delegate Sub LeftChangeEventHandler(ByVal sender As Object, ByVal e As LeftChangeEventArgs)
    Public Delegate Sub ClipboardPastingEventHandler(ByVal sender As Object, ByVal e As ClipboardPastingEventArgs)
    Public Delegate Sub ColumnWidthChangedEventHandler(ByVal sender As Object, ByVal e As ColumnWidthChangedEventArgs)
    Public Delegate Sub EditModeStartingEventHandler(ByVal sender As Object, ByVal e As EditModeStartingEventArgs)

    ''' <summary>表示中のシートへの窓口（イベント引数の View）</summary>
    Public Class SpreadView
        Private ReadOnly pri_spread As FpSpread
        Friend Sub New(ByVal prm_spread As FpSpread)
            pri_spread = prm_spread
        End Sub
        Public Function GetSheetView() As SheetView
            Return pri_spread.ActiveSheet
        End Function
    End Class

    ''' <summary>シートの集まり。追加されたシートは持ち主のグリッドを覚える</summary>
    Public Class SheetViewCollection
        Private ReadOnly pri_owner As FpSpread
        Private ReadOnly pri_list As New List(Of SheetView)

        Friend Sub New(ByVal prm_owner As FpSpread)
            pri_owner = prm_owner
        End Sub

        Public Sub Add(ByVal sheet As SheetView)
            sheet.pri_owner = pri_owner
            pri_list.Add(sheet)
            pri_owner.subSheetChanged(sheet)
        End Sub

        Public Sub AddRange(ByVal sheets() As SheetView)
            For Each s As SheetView In sheets
                Add(s)
            Next
        End Sub

        Friend Sub Clear()
            pri_list.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pri_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SheetView
            Get
                Return pri_list(index)
            End Get
        End Property

        Friend Function fncFind(ByVal prm_name As String) As SheetView
            Return pri_list.FirstOrDefault(Function(s) String.Equals(s.SheetName, prm_name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Enum ScrollBarPolicy
        AsNeeded = 0
        Always = 1
        Never = 2
    End Enum

    Public Interface IScrollBarRenderer
    End Interface

    Public Class DefaultScrollBarRenderer
        Implements IScrollBarRenderer
    End Class

    Public Class EnhancedScrollBarRenderer
        Implements IScrollBarRenderer
        ''' <summary>
        ''' Only stored in this stub and never read when drawing, unlike Spread, where the enhanced
        ''' renderer paints the scroll bar's track in this colour.
        ''' </summary>
        Public Property TrackBarBackgroundColor As Color
    End Class

    ''' <summary>スクロールバーに並べるボタンの指定（カンマ区切り）</summary>
    Public Class FpScrollBarButtonCollection
        Public Sub New(ByVal buttons As String)
            Names = buttons.Split(","c).Select(Function(s) s.Trim()).ToArray()
        End Sub
        Public ReadOnly Property Names As String()
    End Class

    ''' <summary>グリッドのスクロールバー（中に標準のスクロールバーを持つ）</summary>
    Public Class ScrollBar
        Inherits Control
        Friend ReadOnly pri_bar As System.Windows.Forms.ScrollBar

        Friend Sub New(ByVal prm_vertical As Boolean)
            pri_bar = If(prm_vertical, CType(New VScrollBar(), System.Windows.Forms.ScrollBar), New HScrollBar())
            pri_bar.Dock = DockStyle.Fill
            Size = If(prm_vertical, New Size(SystemInformation.VerticalScrollBarWidth, 100), New Size(100, SystemInformation.HorizontalScrollBarHeight))
            Controls.Add(pri_bar)
            TabStop = False
        End Sub

        ''' <summary>
        ''' Buttons and Renderer are only stored here: the bar is always a plain Windows Forms
        ''' scroll bar, whereas Spread lays out the listed buttons and draws the bar with the
        ''' renderer.
        ''' </summary>
        Public Property Buttons As FpScrollBarButtonCollection
        Public Property Renderer As IScrollBarRenderer
    End Class

    ''' <summary>アクティブセルの枠の描画</summary>
    Public Interface IFocusIndicatorRenderer
        Sub Paint(ByVal g As Graphics, ByVal r As Rectangle)
    End Interface

    Public Class DefaultFocusIndicatorRenderer
        Implements IFocusIndicatorRenderer
        Public Property Thickness As Integer = 2

        Public Sub New()
            Me.New(2)
        End Sub

        Public Sub New(ByVal thickness As Integer)
            Me.Thickness = thickness
        End Sub

        Public Sub Paint(ByVal g As Graphics, ByVal r As Rectangle) Implements IFocusIndicatorRenderer.Paint
            If Thickness <= 0 Then Return
            Using p As New Pen(Color.Black, Thickness) With {.Alignment = Drawing2D.PenAlignment.Inset}
                g.DrawRectangle(p, r)
            End Using
        End Sub
    End Class

    ''' <summary>アクティブセルを指定の色・太さの枠で示す</summary>
    Public Class SolidFocusIndicatorRenderer
        Implements IFocusIndicatorRenderer
        Public Sub New(ByVal color As Color, ByVal thickness As Integer)
            Me.Color = color : Me.Thickness = thickness
        End Sub
        Public ReadOnly Property Color As Color
        Public ReadOnly Property Thickness As Integer

        Public Sub Paint(ByVal g As Graphics, ByVal r As Rectangle) Implements IFocusIndicatorRenderer.Paint
            If Thickness <= 0 OrElse Color.A = 0 Then Return
            Using p As New Pen(Color, Thickness) With {.Alignment = Drawing2D.PenAlignment.Inset}
                g.DrawRectangle(p, r)
            End Using
        End Sub
    End Class

    Public Interface ISpreadSkin
    End Interface

    Public Class SpreadSkin
        Implements ISpreadSkin
    End Class

    Public Class DefaultSpreadSkins
        ''' <summary>
        ''' Classic is an empty skin in this stub and nothing applies it; in Spread it is a
        ''' predefined skin that sets the sheet's look when applied.
        ''' </summary>
        Public Shared ReadOnly Property Classic As SpreadSkin = New SpreadSkin()
    End Class
End Namespace
