' Produces a line-chart variant of uscGraphImg whose scale, title text and title font come from a
' strGraphInfoItem. That item is passed to the subSetInit overload, which must be called before
' fncCreateChart. fncCreateChart writes the category captions to sheet row 10 and the values to
' row 12 of spdListImg, then builds one line series bound to those cells and names it from column
' A of row 12. It puts the plot area and a title label into a chart model. Zero values are left as
' empty cells and the chart draws empty values as gaps, so a zero breaks the line instead of
' plotting at zero.
Imports FarPoint.Win.Chart
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Public Class uscGraphImgLine
    Inherits uscGraphImg

#Region "デフォルト"
    ''' <summary>
    ''' Per-chart settings from the caller: axis maximum and minimum, unit steps, title text, and
    ''' title font name and size.
    ''' </summary>
    Public Structure strGraphInfoItem
        Public decGraphMax As Decimal
        Public decGraphMin As Decimal
        Public intLabelUnit As Integer
        Public intMajorUnit As Integer
        Public strLabelText As String
        Public strFont As String
        Public intFontSize As Integer
    End Structure

#End Region


#Region "宣言"
    ''' <summary>
    ''' Set by subSetInit and read by fncCreatePlotArea and fncCreateLabelArea.
    ''' </summary>
    Private pri_strGraphInfo As strGraphInfoItem

    Private pri_intFontSize_LineLabel As Integer

#End Region

#Region "コンストラクタ"
    Public Sub New()
        ''初期値設定
        pro_PlotAreaW = 0.9
        ' Plot area fractions of the chart: 90% wide, 80% high, 8% from the left and 5% from the
        ' top.
        pro_PlotAreaH = 0.8
        pro_PlotAreaX = 0.08
        pro_PlotAreaY = 0.05

        pro_ChartAreaW = 1000
        pro_ChartAreaH = 980

        pro_intFontSize_Category = 14       '14フォント

        pri_intFontSize_LineLabel = 11       '11フォント
    End Sub
#End Region

#Region "プロパティ"
#End Region

#Region "public function"

    Public Overloads Sub subSetInit(ByVal prm_strCategoryList() As String, _
                              ByRef prm_decValueList() As Decimal, _
                             ByVal prm_strImgFileName As String, _
                              ByVal prm_strGrafInfo As uscGraphImgLine.strGraphInfoItem)
        ' Base setup runs first, and then pro_intGraphMax is overwritten from decGraphMax. CInt
        ' rounds half to even, so 37.5 becomes 38 and 36.5 becomes 36. That integer is the clamp
        ' in subSetDataLineValue, while the axis maximum uses the unrounded decimal.
        MyBase.subSetInit(prm_strCategoryList, prm_decValueList, prm_strImgFileName)
        pri_strGraphInfo = prm_strGrafInfo
        pro_intGraphMax = CInt(pri_strGraphInfo.decGraphMax)
    End Sub

#End Region
#Region "private function"

#Region "グラフ作成"
    'オーバーライドメソッド
    Protected Overrides Function fncCreateChart() As FarPoint.Win.Spread.Chart.SpreadChart

        Try
            '（２）ダミーデータの作成 及び 座標軸属性追加
            subSetData(10, Nothing, pro_strCategoryList, True)
            subSetDataLineValue(12, "s_1", pro_decValueList)
            Dim strRefname As String = ""
            ' A1 references are 1-based, so $A$13 is zero-based row 12, column 0, where
            ' subSetDataLineValue wrote s_1.
            strRefname = String.Format("Sheet1!$A${0}:$A${0}", 13)


            '系列の作成
            pro_objSeriesData = fncCreateSeries(c_data_kind.data)

            ' The series name is first copied as text from that cell and then also bound to it as
            ' a data source.
            pro_objSeriesData.SeriesName = spdListImg.ActiveSheet.GetText(12, 0)
            pro_objSeriesData.SeriesNameDataSource = _
                    New FarPoint.Win.Spread.Chart.SeriesDataField(spdListImg, "DataFieldSeriesName", strRefname, FarPoint.Win.Spread.Chart.SegmentDataType.Cell)


            'プロットグラフの作成
            Dim objPlotArea As FarPoint.Win.Chart.PlotArea = fncCreatePlotArea()
            With objPlotArea
                ' Size and location are fractions of the chart, unlike the SpreadChart size below.
                .Size = New SizeF(pro_PlotAreaW, pro_PlotAreaH) '幅, 高さ
                .Location = New PointF(pro_PlotAreaX, pro_PlotAreaY)      'プロットグラフの位置
            End With
            'プロットグラフにデータ系列追加
            subAddSeries(objPlotArea)

            'チャートモデルにプロットグラフ追加(データ系列は既に追加済み)
            Dim objChartModel As New ChartModel()
            objChartModel.PlotAreas.Add(objPlotArea)
            objChartModel.LabelAreas.Add(fncCreateLabelArea())
            'SpreadChartの作成
            Dim objSpreadChart As New FarPoint.Win.Spread.Chart.SpreadChart()
            objSpreadChart.Size = New Size(pro_ChartAreaW, pro_ChartAreaH)  '幅, 高さ
            objSpreadChart.Location = New Point(pro_ChartAreaX, pro_ChartAreaY)       '位置
            ' EmptyValueStyle.Gaps leaves a break in the line wherever a value cell is empty,
            ' which is how zeros written as Nothing appear.
            objSpreadChart.DataSetting = New FarPoint.Win.Spread.Chart.ChartDataSetting(FarPoint.Win.Spread.Chart.EmptyValueStyle.Gaps, False)
            objSpreadChart.Model = objChartModel

            Return objSpreadChart

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Function

    Protected Overrides Function fncCreateSeries(ByVal prm_kind As c_data_kind) As FarPoint.Win.Chart.Series
        Try
            Dim objSeries As New LineSeries
            With objSeries
                .SeriesName = ""
                ' Each point gets a size-10 diamond marker and a value label on a white
                ' background. Every segment and marker from index 0 to pro_intCategryCnt - 1 is
                ' DarkBlue.
                .PointMarker = New BuiltinMarker(FarPoint.Win.Chart.MarkerShape.Diamond, 10)
                .CategoryNames.DataSource = _
                       New FarPoint.Win.Spread.Chart.SeriesDataField(spdListImg, "DataFieldCategoryName", fncGetCellRefStr(c_data_kind.categry), FarPoint.Win.Spread.Chart.SegmentDataType.Cell)
                .Values.DataSource = _
                        New FarPoint.Win.Spread.Chart.SeriesDataField(spdListImg, "DataFieldValue", fncGetCellRefStr(prm_kind))
                .LabelVisible = True
                .LabelFill = New SolidFill(Color.White)
                .LabelTextFont = New Font("ＭＳ ゴシック", pri_intFontSize_LineLabel)

                '系列の色
                Dim objColor As Color
                For i As Integer = 0 To pro_intCategryCnt - 1
                    objColor = Color.DarkBlue
                    .LineFills(i) = New SolidFill(objColor)
                    .PointFills(i) = New SolidFill(objColor)
                Next
            End With
            Return objSeries

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function


    Protected Overrides Function fncCreatePlotArea() As FarPoint.Win.Chart.PlotArea
        Try
            'YPlotAreaの作成
            Dim objPlotArea As New YPlotArea()
            With objPlotArea.XAxis
                .RulerVisible = True
                .RulerLine = New SolidLine(Color.Black)
                .MajorGridVisible = False
                .LabelTextDirection = TextDirection.Default
                ' Category labels are drawn rotated by -40 degrees.
                .LabelRotationAngle = -40
                .LabelTextFont = New Font("ＭＳ ゴシック", pro_intFontSize_Category)
            End With
            With objPlotArea.YAxes(0)
                .RulerVisible = True
                .RulerLine = New SolidLine(Color.Black)
                ' The range is fixed to decGraphMin through decGraphMax from subSetInit, while the
                ' label and grid steps stay automatic.
                .AutoMaximum = False
                .AutoMinimum = False
                .Maximum = pri_strGraphInfo.decGraphMax
                .Minimum = pri_strGraphInfo.decGraphMin
                .LabelTextFont = New Font("ＭＳ ゴシック", pro_intFontSize_Category)


                Dim formatter As New GeneralFormatter
                ' Labels always show one decimal place, so 7 prints as 7.0 and 0.5 as 0.5.
                formatter.SetFormatString("##0.0", False)
                .LabelFormatter = formatter
                .AutoMinorUnit = True
                .AutoMajorUnit = True
                .MajorGridLine = New SolidLine(Color.Black)
            End With
            Return objPlotArea
        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    Protected Overrides Sub subAddSeries(ByRef prm_plotArea As FarPoint.Win.Chart.PlotArea)
        Try
            ' Only a single series is added; no second data set is handled here, unlike the bar
            ' chart.
            prm_plotArea.Series.Add(pro_objSeriesData)
        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region
#Region "ラベル作成"
    Private Function fncCreateLabelArea() As LabelArea
        Try

            Dim objTitleLabel As New LabelArea

            With objTitleLabel
                .Text = pri_strGraphInfo.strLabelText
                ' Location is a fraction of the chart: the title anchor sits at the horizontal
                ' center, 2% from the top. AlignmentX 0.5 centers the text on it, and AlignmentY 0
                ' puts the text's top edge at it.
                .Location = New PointF(0.5, 0.02)
                .AlignmentX = 0.5
                .AlignmentY = 0   '1を指定すると下,0を指定すると上
                .TextFont = New Font(pri_strGraphInfo.strFont, pri_strGraphInfo.intFontSize)
            End With
            Return objTitleLabel
        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function


#End Region

#End Region

#Region "データ作成"
    ''' <summary>
    ''' Writes prm_strName in column 0 of the given row and the values in columns 1 onward, one per
    ''' element. Values above pro_intGraphMax are cut to it, exact zeros become empty cells, and
    ''' negatives pass through. With a maximum of 200, {0, 250, 40} gives an empty cell, 200 and 40.
    ''' </summary>
    Private Sub subSetDataLineValue(ByVal prm_row_idx As Integer, ByVal prm_strName As String, ByRef prm_dataList() As Decimal)
        With spdListImg.ActiveSheet
            .SetText(prm_row_idx, 0, prm_strName)
            Dim decVal As Decimal
            For i As Integer = 1 To prm_dataList.Length
                decVal = prm_dataList(i - 1)
                ' The clamp uses the rounded integer maximum that subSetInit set.
                If decVal > pro_intGraphMax Then
                    decVal = pro_intGraphMax
                End If
                If decVal = 0 Then
                    .SetValue(prm_row_idx, i, Nothing)
                Else
                    .SetValue(prm_row_idx, i, decVal)
                End If
            Next
        End With

    End Sub

#End Region

End Class
