' Stand-in for the commercial spreadsheet/chart control, written from the library's calls.
' グラフのモデル（プロット領域・系列・軸・塗り・線）
Namespace FarPoint.Win.Chart
    Public Enum MarkerShape
        Square = 0
        Circle = 1
        Diamond = 2
        Triangle = 3
    End Enum

    Public Enum TextDirection
        [Default] = 0
        Horizontal = 1
        Vertical = 2
    End Enum

    ''' <summary>系列の値・名前の取得元</summary>
    Public MustInherit Class DataSource
        Friend MustOverride Function fncValues() As List(Of Object)
    End Class

    Public MustInherit Class Fill
        Friend MustOverride ReadOnly Property pro_color As Color
    End Class

    Public Class SolidFill
        Inherits Fill
        Public Sub New(ByVal color As Color)
            Me.Color = color
        End Sub
        Public ReadOnly Property Color As Color
        Friend Overrides ReadOnly Property pro_color As Color
            Get
                Return Color
            End Get
        End Property
    End Class

    Public MustInherit Class Line
        Friend MustOverride Function fncPen() As Pen
    End Class

    Public Class SolidLine
        Inherits Line
        Public Sub New(ByVal color As Color)
            Me.New(color, 1.0F)
        End Sub
        Public Sub New(ByVal color As Color, ByVal width As Single)
            Me.Color = color : Me.Width = width
        End Sub
        Public ReadOnly Property Color As Color
        Public ReadOnly Property Width As Single
        Friend Overrides Function fncPen() As Pen
            Return New Pen(Color, Width)
        End Function
    End Class

    Public MustInherit Class Marker
    End Class

    Public Class BuiltinMarker
        Inherits Marker
        Public Sub New(ByVal shape As MarkerShape, ByVal size As Single)
            Me.Shape = shape : Me.Size = size
        End Sub
        Public ReadOnly Property Shape As MarkerShape
        Public ReadOnly Property Size As Single
    End Class

    Public Class NoMarker
        Inherits Marker
    End Class

    Public Class DoubleCollectionItem
        Public Property DataSource As DataSource

        ''' <summary>数値の列。空・数値でないセルは Nothing</summary>
        Friend Function fncGet() As List(Of Double?)
            If DataSource Is Nothing Then Return New List(Of Double?)
            Return DataSource.fncValues().Select(Function(v) If(v IsNot Nothing AndAlso IsNumeric(v), CDbl(v), CType(Nothing, Double?))).ToList()
        End Function
    End Class

    Public Class StringCollectionItem
        Public Property DataSource As DataSource

        Friend Function fncGet() As List(Of String)
            If DataSource Is Nothing Then Return New List(Of String)
            Return DataSource.fncValues().Select(Function(v) Convert.ToString(v)).ToList()
        End Function
    End Class

    ''' <summary>点ごとの塗り（未設定は Nothing）</summary>
    Public Class FillCollection
        Private ReadOnly pri_items As New Dictionary(Of Integer, Fill)
        Default Public Property Item(ByVal index As Integer) As Fill
            Get
                Dim f As Fill = Nothing
                pri_items.TryGetValue(index, f)
                Return f
            End Get
            Set(ByVal value As Fill)
                pri_items(index) = value
            End Set
        End Property
    End Class

    Public MustInherit Class Series
        Public Property SeriesName As String
        Public Property SeriesNameDataSource As DataSource
    End Class

    Public Class BarSeries
        Inherits Series
        Public Property BarBorder As Line
        Public ReadOnly Property BarFills As New FillCollection
        Public ReadOnly Property CategoryNames As New StringCollectionItem
        Public ReadOnly Property Values As New DoubleCollectionItem
    End Class

    Public Class BarSeriesCollection
        Inherits List(Of BarSeries)
    End Class

    ''' <summary>棒を横に並べる系列の組</summary>
    Public Class ClusteredBarSeries
        Inherits Series
        Public Property GapWidth As Single = 1.0F
        Public ReadOnly Property Series As New BarSeriesCollection
    End Class

    Public Class LineSeries
        Inherits Series
        Public ReadOnly Property CategoryNames As New StringCollectionItem
        Public ReadOnly Property Values As New DoubleCollectionItem
        Public ReadOnly Property LineFills As New FillCollection
        Public ReadOnly Property PointFills As New FillCollection
        Public Property PointMarker As Marker
        Public Property LabelVisible As Boolean
        Public Property LabelFill As Fill
        Public Property LabelTextFont As Font
    End Class

    Public Class RadarLineSeries
        Inherits Series
        Public ReadOnly Property CategoryNames As New StringCollectionItem
        Public ReadOnly Property Values As New DoubleCollectionItem
        Public Property LineBorder As Line
        Public Property PointMarker As Marker
    End Class

    Public Class SeriesCollection
        Inherits List(Of Series)
    End Class

    Public Class IndexAxis
        Public Property LabelRotationAngle As Single
        Public Property LabelTextDirection As TextDirection
        Public Property LabelTextFont As Font
        Public Property MajorGridVisible As Boolean
        Public Property RulerLine As Line
        Public Property RulerVisible As Boolean = True
        Public Property TitleOffset As Single
        Public Property TitleTextFont As Font
    End Class

    Public Class RadarIndexAxis
        Public Property LabelTextFont As Font
    End Class

    Public Class ValueAxis
        Public Property AutoMaximum As Boolean = True
        Public Property AutoMinimum As Boolean = True
        Public Property AutoMajorUnit As Boolean = True
        Public Property AutoMinorUnit As Boolean = True
        Public Property AutoLabelUnit As Boolean = True
        Public Property Maximum As Double = 100
        Public Property Minimum As Double
        Public Property MajorUnit As Double = 10
        Public Property LabelUnit As Double = 10
        Public Property LabelFormatter As FarPoint.Win.ILabelFormatter
        Public Property LabelTextFont As Font
        Public Property LabelVisible As Boolean = True
        Public Property MajorGridLine As Line
        Public Property MajorGridVisible As Boolean = True
        Public Property MajorTickVisible As Boolean = True
        Public Property RulerLine As Line
        Public Property RulerVisible As Boolean = True

        ''' <summary>目盛りの範囲と間隔（自動はデータから決める）を (最小, 最大, 目盛間隔, ラベル間隔) で返す</summary>
        Friend Function fncScale(ByVal prm_values As IEnumerable(Of Double)) As Double()
            Dim lo As Double = If(AutoMinimum, Math.Min(0, If(prm_values.Any(), prm_values.Min(), 0)), Minimum)
            Dim hi As Double = If(AutoMaximum, If(prm_values.Any(), prm_values.Max(), 1), Maximum)
            If hi <= lo Then hi = lo + 1
            Dim unit As Double = MajorUnit
            If AutoMajorUnit OrElse unit <= 0 Then
                unit = Math.Pow(10, Math.Floor(Math.Log10((hi - lo) / 5)))
                For Each k As Double In {1, 2, 5, 10}
                    If (hi - lo) / (unit * k) <= 6 Then unit *= k : Exit For
                Next
            End If
            If AutoMaximum Then hi = Math.Ceiling(hi / unit) * unit
            If AutoMinimum Then lo = Math.Floor(lo / unit) * unit
            Return {lo, hi, unit, If(AutoLabelUnit OrElse LabelUnit <= 0, unit, LabelUnit)}
        End Function

        Friend Function fncLabel(ByVal v As Double) As String
            Return If(LabelFormatter IsNot Nothing, LabelFormatter.Format(v), v.ToString("0.##"))
        End Function
    End Class

    Public Class ValueAxisCollection
        Inherits List(Of ValueAxis)
    End Class

    ''' <summary>プロット領域。Location・Size はグラフ全体に対する割合</summary>
    Public MustInherit Class PlotArea
        Public Property Location As PointF = New PointF(0.1F, 0.1F)
        Public Property Size As SizeF = New SizeF(0.8F, 0.8F)
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property YAxes As New ValueAxisCollection From {New ValueAxis()}
    End Class

    Public Class YPlotArea
        Inherits PlotArea
        Public ReadOnly Property XAxis As New IndexAxis
    End Class

    Public Class RadarPlotArea
        Inherits PlotArea
        Public ReadOnly Property XAxis As New RadarIndexAxis
    End Class

    Public Class PlotAreaCollection
        Inherits List(Of PlotArea)
    End Class

    ''' <summary>文字ラベル。Location は割合、Alignment は文字の基準位置（0 左上 ～ 1 右下）</summary>
    Public Class LabelArea
        Public Property Text As String
        Public Property Location As PointF
        Public Property AlignmentX As Single
        Public Property AlignmentY As Single
        Public Property TextFont As Font
    End Class

    Public Class LabelAreaCollection
        Inherits List(Of LabelArea)
    End Class

    Public Class ChartModel
        Public ReadOnly Property PlotAreas As New PlotAreaCollection
        Public ReadOnly Property LabelAreas As New LabelAreaCollection
    End Class
End Namespace
