' Produces a bar-chart variant of uscGraphImg with a fixed layout, a 980 by 340 chart and a 0 to
' 200 value scale. The overrides supply wrapped category captions, colored bar series, a
' fixed-scale plot area and the grouping of series. Series read categories and values through cell
' references into spdListImg that fncGetCellRefStr builds, so those cells must be filled before
' fncCreateSeries runs. A second series joins the first only when pro_intDataCnt is above 1, and
' both sit side by side in one clustered group.
Imports FarPoint.Win.Chart
Imports FarPoint.Win.Spread

Public Class uscGraphImgBar
    Inherits uscGraphImg

#Region "宣言"
    ''' <summary>
    ''' Upper end of the Y axis. It is copied into pro_intGraphMax, so fncCreatePlotArea draws 0 to
    ''' 200 in steps of 50.
    ''' </summary>
    Private Const pri_conGraphMax As Integer = 200
#End Region
#Region "コンストラクタ"
    Public Sub New()

        ' Plot area values are fractions of the chart: 95% wide, 60% high, and offset 4% from the
        ' left and the top.
        pro_PlotAreaW = 0.95
        pro_PlotAreaH = 0.6
        pro_PlotAreaX = 0.04
        pro_PlotAreaY = 0.04

        pro_ChartAreaW = 980
        pro_ChartAreaH = 340

        pro_intGraphMax = pri_conGraphMax

        pro_intFontSize_Category = 12

    End Sub
#End Region
#Region "public function"
#End Region
#Region "private function"

#Region "データ作成"

    Protected Overrides Sub subSetCategory(ByRef prm_strCategoryList() As String)
        ' One output slot per input caption; an empty input gives an empty list.
        ReDim pro_strCategoryList(prm_strCategoryList.Length - 1)
        For i As Integer = 0 To prm_strCategoryList.Length - 1
            ' Each caption is cut into 14-character pieces and rejoined with line breaks, so a
            ' 30-character caption becomes lines of 14, 14 and 2 characters.
            Dim strList As String() = pro_clsCom.fncGetNewLineText(prm_strCategoryList(i), 14) '14文字ごとに改行する
            Dim strVal As String = ""
            For j As Integer = 0 To strList.Length - 1
                If Not j = 0 Then
                    strVal += Environment.NewLine
                End If
                strVal += strList(j)

            Next
            pro_strCategoryList(i) = strVal
        Next

    End Sub

#End Region

#Region "グラフ作成"
    Protected Overrides Function fncCreateSeries(ByVal prm_kind As c_data_kind) As FarPoint.Win.Chart.Series
        Try
            'データ系列
            Dim objSeries As New BarSeries

            With objSeries
                .CategoryNames.DataSource = New FarPoint.Win.Spread.Chart.SeriesDataField(spdListImg, "DataFieldCategoryName", fncGetCellRefStr(c_data_kind.categry), FarPoint.Win.Spread.Chart.SegmentDataType.Cell)
                .Values.DataSource = New FarPoint.Win.Spread.Chart.SeriesDataField(spdListImg, "DataFieldValue", fncGetCellRefStr(prm_kind))
                Dim objColor As Color
                'バーの色
                For i As Integer = 0 To pro_intCategryCnt - 1
                    ' Colors alternate by category index. Even bars use LimeGreen for val1 and
                    ' LightGreen for val2, and odd bars use Orange and Gold, so category 0 of val1
                    ' is LimeGreen and category 1 is Orange.
                    If i Mod 2 = 0 Then
                        Select Case prm_kind
                            Case c_data_kind.val1
                                objColor = Color.LimeGreen
                            Case c_data_kind.val2
                                objColor = Color.LightGreen
                        End Select
                    Else
                        Select Case prm_kind
                            Case c_data_kind.val1
                                objColor = Color.Orange
                            Case c_data_kind.val2
                                objColor = Color.Gold
                        End Select
                    End If

                    objSeries.BarFills(i) = New SolidFill(objColor)
                Next
            End With
            Return objSeries
        Catch tex As clsShard.ThrowException
            ' A ThrowException gets this type and method appended to its call path and is
            ' rethrown. Any other exception is wrapped in a new ThrowException carrying the same
            ' path, so callers see one exception type.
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
                .MajorGridVisible = True
                .LabelTextDirection = TextDirection.Horizontal
                .LabelTextFont = New Font("ＭＳ ゴシック", pro_intFontSize_Category)
            End With
            ' Automatic scaling is off. The axis runs from 0 to pro_intGraphMax with labels and
            ' grid every 50, which gives 0, 50, 100, 150 and 200 for the default maximum.
            With objPlotArea.YAxes(0)
                .AutoMaximum = False
                .AutoMinimum = False
                .Maximum = pro_intGraphMax
                .Minimum = 0
                .AutoLabelUnit = False
                .LabelUnit = 50
                .AutoMajorUnit = False
                .MajorUnit = 50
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
            'BarSeriesCollectionの作成
            '*** 棒グラフの定義 ***
            Dim objSeriesGroup As New ClusteredBarSeries()

            'グラフ種類を追加してグラフ作成
            objSeriesGroup.Series.AddRange(New BarSeries() {Me.pro_objSeriesData})
            ' pro_objSeriesData2 is added only when more than one data set exists. The clustered
            ' group places the bars of each category next to each other.
            If pro_intDataCnt > 1 Then
                objSeriesGroup.Series.AddRange(New BarSeries() {Me.pro_objSeriesData2})
            End If
            prm_plotArea.Series.AddRange(New FarPoint.Win.Chart.Series() {objSeriesGroup})
        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region
#End Region
End Class
