' Stand-in for the commercial spreadsheet/chart control, written from the library's calls.
' シート上のグラフ：セル範囲からデータを読み、棒・折れ線・レーダーを描く
Imports System.Drawing.Drawing2D
Imports FarPoint.Win.Chart

Namespace FarPoint.Win.Spread.Chart
    Public Enum EmptyValueStyle
        Zero = 0
        Gaps = 1
    End Enum

    Public Enum SegmentDataType
        Cell = 0
        Text = 1
    End Enum

    Public Class ChartDataSetting
        Public Sub New(ByVal emptyValueStyle As EmptyValueStyle, ByVal plotHidden As Boolean)
            Me.EmptyValueStyle = emptyValueStyle : Me.PlotHidden = plotHidden
        End Sub
        Public ReadOnly Property EmptyValueStyle As EmptyValueStyle
        Public ReadOnly Property PlotHidden As Boolean
    End Class

    ''' <summary>
    ''' グリッドのセル範囲（"Sheet1!$B$13:$G$13"、"Sheet1!B13:G13"、"Sheet1!R13C2:R13C7"）を読むデータ元
    ''' </summary>
    Public Class SeriesDataField
        Inherits DataSource
        Private ReadOnly pri_spread As FpSpread
        Private ReadOnly pri_formula As String
        Private ReadOnly pri_type As SegmentDataType

        Public Sub New(ByVal spread As FpSpread, ByVal name As String, ByVal formula As String)
            Me.New(spread, name, formula, SegmentDataType.Cell)
        End Sub

        Public Sub New(ByVal spread As FpSpread, ByVal name As String, ByVal formula As String, ByVal type As SegmentDataType)
            pri_spread = spread : Me.Name = name : pri_formula = formula : pri_type = type
        End Sub

        Public ReadOnly Property Name As String

        Friend Overrides Function fncValues() As List(Of Object)
            Dim res As New List(Of Object)
            Dim parts() As String = pri_formula.Split("!"c)
            Dim sheet As SheetView = If(parts.Length > 1, pri_spread.Sheets.fncFind(parts(0).Trim("'"c)), Nothing)
            If sheet Is Nothing Then sheet = pri_spread.ActiveSheet
            Dim rg() As Point = SheetView.fncRange(parts(parts.Length - 1), 0, 0)
            If rg Is Nothing Then Throw New FormatException("cell reference: " & pri_formula)
            Dim p1 As Point = rg(0), p2 As Point = rg(1)
            For r As Integer = Math.Min(p1.Y, p2.Y) To Math.Max(p1.Y, p2.Y)
                For c As Integer = Math.Min(p1.X, p2.X) To Math.Max(p1.X, p2.X)
                    res.Add(If(pri_type = SegmentDataType.Text, CObj(sheet.GetText(r, c)), sheet.GetValue(r, c)))
                Next
            Next
            Return res
        End Function

    End Class

    ''' <summary>シートに置くグラフ。RenderImage でモデルを画像にする</summary>
    Public Class SpreadChart
        Private Shared ReadOnly pri_palette As Color() = {Color.RoyalBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple}

        Public Property Model As ChartModel = New ChartModel()
        Public Property Size As Size = New Size(400, 300)
        Public Property Location As Point
        Public Property DataSetting As ChartDataSetting = New ChartDataSetting(EmptyValueStyle.Zero, False)

        Public Function RenderImage() As Bitmap
            Dim bmp As New Bitmap(Math.Max(1, Size.Width), Math.Max(1, Size.Height))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                g.Clear(Color.White)
                g.DrawRectangle(Pens.Gray, 0, 0, bmp.Width - 1, bmp.Height - 1)
                For Each pa As PlotArea In Model.PlotAreas
                    Dim rc As New RectangleF(pa.Location.X * bmp.Width, pa.Location.Y * bmp.Height, pa.Size.Width * bmp.Width, pa.Size.Height * bmp.Height)
                    ' Only radar and Y plot areas are drawn in this stub; any other plot area
                    ' kind, such as a pie or XY area that the charting library renders, fails the
                    ' cast here instead.
                    If TypeOf pa Is RadarPlotArea Then subDrawRadar(g, DirectCast(pa, RadarPlotArea), rc) Else subDrawY(g, DirectCast(pa, YPlotArea), rc)
                Next
                For Each la As LabelArea In Model.LabelAreas
                    Dim f As Font = If(la.TextFont, Control.DefaultFont)
                    Dim sz As SizeF = g.MeasureString(la.Text, f)
                    g.DrawString(la.Text, f, Brushes.Black, la.Location.X * bmp.Width - la.AlignmentX * sz.Width, la.Location.Y * bmp.Height - la.AlignmentY * sz.Height)
                Next
            End Using
            Return bmp
        End Function

        ''' <summary>空の値：Gaps なら Nothing のまま、それ以外は 0</summary>
        Private Function fncValues(ByVal prm_item As DoubleCollectionItem) As List(Of Double?)
            Return prm_item.fncGet().Select(Function(v) If(v.HasValue OrElse DataSetting.EmptyValueStyle = EmptyValueStyle.Gaps, v, 0.0)).ToList()
        End Function

        ''' <summary>棒・折れ線（横に項目、縦に値）</summary>
        Private Sub subDrawY(ByVal g As Graphics, ByVal pa As YPlotArea, ByVal rc As RectangleF)
            Dim bars As New List(Of BarSeries), lines As New List(Of LineSeries), gap As Single = 1.0F
            ' Series kinds other than clustered bars, plain bars and lines are skipped without
            ' drawing anything, whereas the charting library renders types such as area and
            ' stacked bar series.
            For Each s As Series In pa.Series
                If TypeOf s Is ClusteredBarSeries Then
                    bars.AddRange(DirectCast(s, ClusteredBarSeries).Series)
                    gap = DirectCast(s, ClusteredBarSeries).GapWidth
                ElseIf TypeOf s Is BarSeries Then
                    bars.Add(DirectCast(s, BarSeries))
                ElseIf TypeOf s Is LineSeries Then
                    lines.Add(DirectCast(s, LineSeries))
                End If
            Next
            Dim cats As List(Of String) = If(bars.Count > 0, bars(0).CategoryNames.fncGet(), If(lines.Count > 0, lines(0).CategoryNames.fncGet(), New List(Of String)))
            Dim barVals As List(Of List(Of Double?)) = bars.Select(Function(b) fncValues(b.Values)).ToList()
            Dim lineVals As List(Of List(Of Double?)) = lines.Select(Function(l) fncValues(l.Values)).ToList()
            Dim n As Integer = Math.Max(1, Math.Max(cats.Count, barVals.Concat(lineVals).Select(Function(v) v.Count).DefaultIfEmpty(0).Max()))
            Dim ax As ValueAxis = pa.YAxes(0)
            Dim sc() As Double = ax.fncScale(barVals.Concat(lineVals).SelectMany(Function(v) v).Where(Function(v) v.HasValue).Select(Function(v) v.Value))
            Dim vf As Font = If(ax.LabelTextFont, Control.DefaultFont), cf As Font = If(pa.XAxis.LabelTextFont, Control.DefaultFont)

            ' 値ラベルの幅と項目ラベルの高さを空けて作図領域を決める
            Dim labW As Single = If(ax.LabelVisible, g.MeasureString(ax.fncLabel(sc(1)), vf).Width + 4, 0)
            Dim catH As Single = cats.Select(Function(c) fncRotatedHeight(g, c, cf, pa.XAxis.LabelRotationAngle)).DefaultIfEmpty(0).Max() + 4
            Dim area As New RectangleF(rc.X + labW, rc.Y, Math.Max(1, rc.Width - labW), Math.Max(1, rc.Height - catH))
            Dim yOf As Func(Of Double, Single) = Function(v) CSng(area.Bottom - (Math.Min(Math.Max(v, sc(0)), sc(1)) - sc(0)) / (sc(1) - sc(0)) * area.Height)
            Dim band As Single = area.Width / n

            Using gp As Pen = If(ax.MajorGridLine IsNot Nothing, ax.MajorGridLine.fncPen(), New Pen(Color.Gainsboro))
                For v As Double = sc(0) To sc(1) + sc(2) / 1000 Step sc(2)
                    If ax.MajorGridVisible Then g.DrawLine(gp, area.Left, yOf(v), area.Right, yOf(v))
                Next
                If pa.XAxis.MajorGridVisible Then
                    For i As Integer = 0 To n
                        g.DrawLine(gp, area.Left + i * band, area.Top, area.Left + i * band, area.Bottom)
                    Next
                End If
            End Using
            If ax.LabelVisible Then
                For v As Double = sc(0) To sc(1) + sc(3) / 1000 Step sc(3)
                    Dim t As String = ax.fncLabel(v)
                    Dim sz As SizeF = g.MeasureString(t, vf)
                    g.DrawString(t, vf, Brushes.Black, area.Left - sz.Width - 2, yOf(v) - sz.Height / 2)
                Next
            End If

            ' 棒：項目ごとに系列を横に並べる（塗りは点ごとの指定、無ければ系列色）
            If bars.Count > 0 Then
                Dim groupW As Single = band / (1 + Math.Max(0, gap)), barW As Single = groupW / bars.Count
                For k As Integer = 0 To bars.Count - 1
                    For i As Integer = 0 To barVals(k).Count - 1
                        If Not barVals(k)(i).HasValue Then Continue For
                        Dim x As Single = area.Left + i * band + (band - groupW) / 2 + k * barW
                        Dim y0 As Single = yOf(Math.Max(0, sc(0))), y1 As Single = yOf(barVals(k)(i).Value)
                        Dim br As New RectangleF(x, Math.Min(y0, y1), barW, Math.Abs(y0 - y1))
                        Dim f As Fill = bars(k).BarFills(i)
                        Using b As New SolidBrush(If(f Is Nothing, pri_palette(k Mod pri_palette.Length), f.pro_color))
                            g.FillRectangle(b, br)
                        End Using
                        If bars(k).BarBorder IsNot Nothing Then
                            Using p As Pen = bars(k).BarBorder.fncPen()
                                g.DrawRectangle(p, br.X, br.Y, br.Width, br.Height)
                            End Using
                        End If
                    Next
                Next
            End If

            ' 折れ線：空の値で線を切る。マーカーと値ラベル
            For k As Integer = 0 To lines.Count - 1
                Dim ls As LineSeries = lines(k), vals As List(Of Double?) = lineVals(k)
                Dim pts As List(Of PointF) = vals.Select(Function(v, i) If(v.HasValue, New PointF(area.Left + (i + 0.5F) * band, yOf(v.Value)), PointF.Empty)).ToList()
                For i As Integer = 1 To vals.Count - 1
                    If vals(i - 1).HasValue AndAlso vals(i).HasValue Then
                        Using p As New Pen(fncFillColor(ls.LineFills(i - 1), k), 2)
                            g.DrawLine(p, pts(i - 1), pts(i))
                        End Using
                    End If
                Next
                For i As Integer = 0 To vals.Count - 1
                    If Not vals(i).HasValue Then Continue For
                    subDrawMarker(g, ls.PointMarker, pts(i), fncFillColor(ls.PointFills(i), k))
                    If ls.LabelVisible Then
                        Dim t As String = ax.fncLabel(vals(i).Value), lf As Font = If(ls.LabelTextFont, Control.DefaultFont)
                        Dim sz As SizeF = g.MeasureString(t, lf)
                        Dim lr As New RectangleF(pts(i).X - sz.Width / 2, pts(i).Y - sz.Height - 6, sz.Width, sz.Height)
                        If ls.LabelFill IsNot Nothing Then
                            Using b As New SolidBrush(ls.LabelFill.pro_color)
                                g.FillRectangle(b, lr)
                            End Using
                        End If
                        g.DrawString(t, lf, Brushes.Black, lr.Location)
                    End If
                Next
            Next

            ' 軸線と項目ラベル
            If ax.RulerVisible Then
                Using p As Pen = If(ax.RulerLine IsNot Nothing, ax.RulerLine.fncPen(), New Pen(Color.Black))
                    g.DrawLine(p, area.Left, area.Top, area.Left, area.Bottom)
                End Using
            End If
            If pa.XAxis.RulerVisible Then
                Using p As Pen = If(pa.XAxis.RulerLine IsNot Nothing, pa.XAxis.RulerLine.fncPen(), New Pen(Color.Black))
                    g.DrawLine(p, area.Left, yOf(Math.Max(0, sc(0))), area.Right, yOf(Math.Max(0, sc(0))))
                End Using
            End If
            For i As Integer = 0 To cats.Count - 1
                subDrawCategory(g, cats(i), cf, area.Left + (i + 0.5F) * band, area.Bottom + 2, band, pa.XAxis.LabelRotationAngle)
            Next
        End Sub

        ''' <summary>レーダー：項目ごとの放射線、値ラベル、系列の閉じた折れ線</summary>
        Private Sub subDrawRadar(ByVal g As Graphics, ByVal pa As RadarPlotArea, ByVal rc As RectangleF)
            Dim ser As List(Of RadarLineSeries) = pa.Series.OfType(Of RadarLineSeries)().ToList()
            If ser.Count = 0 Then Return
            Dim cats As List(Of String) = ser(0).CategoryNames.fncGet()
            Dim vals As List(Of List(Of Double?)) = ser.Select(Function(s) s.Values.fncGet()).ToList()
            Dim n As Integer = Math.Max(3, cats.Count)
            Dim ax As ValueAxis = pa.YAxes(0)
            Dim sc() As Double = ax.fncScale(vals.SelectMany(Function(v) v).Where(Function(v) v.HasValue).Select(Function(v) v.Value))
            Dim cf As Font = If(pa.XAxis.LabelTextFont, Control.DefaultFont), vf As Font = If(ax.LabelTextFont, Control.DefaultFont)
            Dim labH As Single = g.MeasureString("Ag", cf).Height
            Dim labW As Single = cats.Select(Function(c) g.MeasureString(c, cf).Width).DefaultIfEmpty(0).Max()
            Dim center As New PointF(rc.X + rc.Width / 2, rc.Y + rc.Height / 2)
            Dim radius As Single = Math.Max(10, Math.Min(rc.Width / 2 - labW - 4, rc.Height / 2 - labH - 4))
            Dim pt As Func(Of Integer, Double, PointF) =
                Function(i, v)
                    Dim a As Double = -Math.PI / 2 + 2 * Math.PI * i / n
                    Dim k As Double = (Math.Min(Math.Max(v, sc(0)), sc(1)) - sc(0)) / (sc(1) - sc(0)) * radius
                    Return New PointF(CSng(center.X + k * Math.Cos(a)), CSng(center.Y + k * Math.Sin(a)))
                End Function

            For i As Integer = 0 To n - 1
                g.DrawLine(Pens.Silver, center, pt(i, sc(1)))
            Next
            For v As Double = sc(0) + sc(2) To sc(1) + sc(2) / 1000 Step sc(2)
                If ax.MajorGridVisible Then g.DrawPolygon(Pens.Gainsboro, Enumerable.Range(0, n).Select(Function(i) pt(i, v)).ToArray())
            Next
            If ax.LabelVisible Then
                For v As Double = sc(0) To sc(1) + sc(3) / 1000 Step sc(3)
                    g.DrawString(ax.fncLabel(v), vf, Brushes.DimGray, pt(0, v).X + 2, pt(0, v).Y - g.MeasureString("0", vf).Height / 2)
                Next
            End If
            For k As Integer = 0 To ser.Count - 1
                Dim pts As PointF() = Enumerable.Range(0, n).Select(Function(i) pt(i, If(i < vals(k).Count, vals(k)(i).GetValueOrDefault(), 0))).ToArray()
                Using p As Pen = If(ser(k).LineBorder IsNot Nothing, ser(k).LineBorder.fncPen(), New Pen(pri_palette(k Mod pri_palette.Length), 2))
                    g.DrawPolygon(p, pts)
                    For Each q As PointF In pts
                        subDrawMarker(g, ser(k).PointMarker, q, p.Color)
                    Next
                End Using
            Next
            For i As Integer = 0 To cats.Count - 1
                Dim e As PointF = pt(i, sc(1))
                Dim sz As SizeF = g.MeasureString(cats(i), cf)
                Dim dx As Single = e.X - center.X, dy As Single = e.Y - center.Y
                Dim x As Single = If(Math.Abs(dx) < 1, e.X - sz.Width / 2, If(dx > 0, e.X + 4, e.X - sz.Width - 4))
                Dim y As Single = If(Math.Abs(dy) < 1, e.Y - sz.Height / 2, If(dy > 0, e.Y + 2, e.Y - sz.Height - 2))
                If Math.Abs(dx) < 1 Then y = If(dy > 0, e.Y + 2, e.Y - sz.Height - 2)
                g.DrawString(cats(i), cf, Brushes.Black, x, y)
            Next
        End Sub

        Private Shared Function fncFillColor(ByVal prm_fill As Fill, ByVal prm_series As Integer) As Color
            Return If(prm_fill Is Nothing, pri_palette(prm_series Mod pri_palette.Length), prm_fill.pro_color)
        End Function

        Private Shared Sub subDrawMarker(ByVal g As Graphics, ByVal prm_marker As Marker, ByVal p As PointF, ByVal prm_color As Color)
            Dim bm As BuiltinMarker = TryCast(prm_marker, BuiltinMarker)
            If bm Is Nothing Then Return
            Dim h As Single = bm.Size / 2
            Using b As New SolidBrush(prm_color)
                Select Case bm.Shape
                    Case MarkerShape.Diamond
                        g.FillPolygon(b, {New PointF(p.X, p.Y - h), New PointF(p.X + h, p.Y), New PointF(p.X, p.Y + h), New PointF(p.X - h, p.Y)})
                    Case MarkerShape.Triangle
                        g.FillPolygon(b, {New PointF(p.X, p.Y - h), New PointF(p.X + h, p.Y + h), New PointF(p.X - h, p.Y + h)})
                    Case MarkerShape.Circle
                        g.FillEllipse(b, p.X - h, p.Y - h, bm.Size, bm.Size)
                    Case Else
                        g.FillRectangle(b, p.X - h, p.Y - h, bm.Size, bm.Size)
                End Select
            End Using
        End Sub

        Private Shared Function fncRotatedHeight(ByVal g As Graphics, ByVal t As String, ByVal f As Font, ByVal prm_angle As Single) As Single
            Dim sz As SizeF = g.MeasureString(t, f)
            Dim a As Double = Math.Abs(prm_angle) * Math.PI / 180
            Return CSng(sz.Width * Math.Sin(a) + sz.Height * Math.Cos(a))
        End Function

        ''' <summary>項目ラベル（回転角があれば右端を基準点に合わせて傾ける）</summary>
        Private Shared Sub subDrawCategory(ByVal g As Graphics, ByVal t As String, ByVal f As Font, ByVal x As Single, ByVal y As Single, ByVal band As Single, ByVal prm_angle As Single)
            If prm_angle = 0 Then
                Using sf As New StringFormat With {.Alignment = StringAlignment.Center}
                    g.DrawString(t, f, Brushes.Black, New RectangleF(x - band / 2, y, band, 1000), sf)
                End Using
                Return
            End If
            Dim st As GraphicsState = g.Save()
            g.TranslateTransform(x, y)
            g.RotateTransform(prm_angle)
            Dim sz As SizeF = g.MeasureString(t, f)
            g.DrawString(t, f, Brushes.Black, -sz.Width, 0)
            g.Restore(st)
        End Sub
    End Class

    ''' <summary>シート上のグラフの集まり。追加でシートを再描画する</summary>
    Public Class SpreadChartCollection
        Inherits System.Collections.ObjectModel.Collection(Of SpreadChart)
        Private ReadOnly pri_sheet As SheetView

        Friend Sub New(ByVal prm_sheet As SheetView)
            pri_sheet = prm_sheet
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SpreadChart)
            MyBase.InsertItem(index, item)
            pri_sheet.subRepaint()
        End Sub
    End Class
End Namespace
