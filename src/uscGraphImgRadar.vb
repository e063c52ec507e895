' Draws the chart as radar lines: each series is a RadarLineSeries that reads category names and
' values from the sheet rows the base class fills. The series sit on a radar plot with a fixed
' scale from 0 to pro_intGraphMax. The constructor sets a default 420 by 300 chart, which the
' subSetInit overload can replace with one of two preset layouts. Line colors and widths are
' stored per series and read when the base class calls fncCreateSeries, so the subSetLineInfo_*
' setters take effect only if they run before fncCreateImg.
Option Strict On
Option Explicit On
Imports FarPoint.Win.Spread.Chart
Imports FarPoint.Win.Chart

''' <summary>
''' パフォーマンス・レーダー・グラフ小
''' </summary>
''' <remarks></remarks>
Public Class uscGraphImgRadar
    Inherits uscGraphImg

#Region "宣言部"

    '基本線
    Private pri_Color_Base As Color = Color.Black
    ''' <summary>
    ''' Both data lines default to the same color and width, so two data series look alike until one
    ''' of them is changed.
    ''' </summary>
    Private pri_Color_Data1 As Color = Color.LimeGreen
    Private pri_Color_Data2 As Color = Color.LimeGreen

    ''' <summary>
    ''' The base line defaults to 1.4, thinner than the data lines at 3.
    ''' </summary>
    Private pri_Thick_Base As Single = 1.4
    Private pri_Thick_Data1 As Single = 3
    Private pri_Thick_Data2 As Single = 3

#End Region

#Region "New"
    ''' <summary>
    ''' This layout stays in use when subSetInit gets a kind other than 1 or 2.
    ''' </summary>
    Public Sub New()
        '可変して作成するのはグラフの大きさ
        pro_PlotAreaW = 0.8
        pro_PlotAreaH = 0.8

        pro_PlotAreaX = 0.1
        pro_PlotAreaY = 0.1

        pro_ChartAreaW = 420
        pro_ChartAreaH = 300

    End Sub

    ''' <summary>
    ''' The base setup runs first, then subSetGraphSize, so the sizes for kind 1 or 2 replace any
    ''' set earlier through subSetChartSize.
    ''' </summary>
    Public Overloads Sub subSetInit(ByVal prm_strCategoryList() As String, _
                                    ByRef prm_decValueList() As Decimal, _
                                    ByVal prm_strImgFileName As String, _
                                    ByVal prm_graphKind As Integer)

        MyBase.subSetInit(prm_strCategoryList, prm_decValueList, prm_strImgFileName)

        Call subSetGraphSize(prm_graphKind)

    End Sub

    ''' <summary>
    ''' グラフの種類別にサイズ設定
    ''' </summary>
    ''' <param name="prm_graphKind">1:一覧　クリックで拡大</param>
    ''' <remarks></remarks>
    Private Sub subSetGraphSize(ByVal prm_graphKind As Integer)

        ' Kind 1 uses a 1 by 1 plot area at 0.04, 0.12 in a 480 by 360 chart. Kind 2 uses 0.88 by
        ' 0.85 at 0.05, 0.06 in an 840 by 700 chart. Any other value leaves the current sizes.
        Select Case prm_graphKind
            Case 1  '本番
                '可変して作成するのはグラフの大きさ
                pro_PlotAreaW = 1
                pro_PlotAreaH = 1

                pro_PlotAreaX = 0.04
                pro_PlotAreaY = 0.12

                pro_ChartAreaW = 480
                pro_ChartAreaH = 360

            Case 2
                '可変して作成するのはグラフの大きさ
                pro_PlotAreaW = 0.88
                pro_PlotAreaH = 0.85

                pro_PlotAreaX = 0.05
                pro_PlotAreaY = 0.06

                pro_ChartAreaW = 840
                pro_ChartAreaH = 700

        End Select
    End Sub

#End Region

#Region "クラス"

    ''' <summary>
    ''' グラフの種類ごとに系列を作成
    ''' </summary>
    ''' <param name="prm_kind"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncCreateSeries(ByVal prm_kind As c_data_kind) As FarPoint.Win.Chart.Series

#If DEBUG Then
#Else
        Try
#End If
        ' Each call creates a new line with no point markers. Its category names come from row 10
        ' and its values from the row of prm_kind, both spanning pro_intCategryCnt columns.
        Dim radar As New RadarLineSeries

        ' 系列データ(カテゴリ名と値)のデータソースを設定する
        With radar
            .PointMarker = New NoMarker()
            .CategoryNames.DataSource = New SeriesDataField(Me.spdListImg, _
                "DataFieldCategoryName", _
                fncGetCellRefStr(c_data_kind.categry), _
                SegmentDataType.Text)
            .Values.DataSource = New SeriesDataField(spdListImg, _
                "DataFieldValue", _
                fncGetCellRefStr(prm_kind))   '参照データの置き場


            ' val1 and val2 equal data and data2, so they get the same styles here; categry gets
            ' no LineBorder.
            If prm_kind = c_data_kind.base Then
                .LineBorder = New SolidLine(pri_Color_Base, pri_Thick_Base)
            ElseIf prm_kind = c_data_kind.data Then
                .LineBorder = New SolidLine(pri_Color_Data1, pri_Thick_Data1)
            ElseIf prm_kind = c_data_kind.data2 Then
                .LineBorder = New SolidLine(pri_Color_Data2, pri_Thick_Data2)
            End If
        End With

        Return radar

#If DEBUG Then
#Else
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException _
                    (ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
#End If
    End Function

    ''' <summary>
    ''' プロット作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncCreatePlotArea() As FarPoint.Win.Chart.PlotArea

#If DEBUG Then
#Else
        Try
#End If
        Dim radarPlotArea As New RadarPlotArea
        Dim sp_XAxis As RadarIndexAxis = radarPlotArea.XAxis

        'ラベル文字サイズ
        sp_XAxis.LabelTextFont = New Font("ＭＳＰ ゴシック", CSng(Me.pro_intFontSize_Category))

        With radarPlotArea.YAxes(0)
            .LabelTextFont = New Font("ＭＳＰ ゴシック", CSng(Me.pro_intFontSize_Unit))
            .MajorGridVisible = False
            .MajorTickVisible = False

            ' The range is fixed at 0 to pro_intGraphMax (130 by default), the same cap used when
            ' the values were written, so a capped point lands on the axis maximum.
            .AutoMaximum = False
            .AutoMinimum = False
            .Maximum = CDbl(Me.pro_intGraphMax)           'MAX
            .Minimum = 0                                  '最小

            ' Steps of 50 starting at 0 include one at 100, the level of the base line.
            .AutoLabelUnit = False
            .LabelUnit = 50
            .AutoMajorUnit = False
            .MajorUnit = 50

        End With

        Return radarPlotArea

#If DEBUG Then
#Else
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException _
                    (ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
#End If
    End Function

    ''' <summary>
    ''' プロットへ系列追加
    ''' </summary>
    ''' <param name="prm_plotArea"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subAddSeries(ByRef prm_plotArea As FarPoint.Win.Chart.PlotArea)

#If DEBUG Then
#Else
        Try
#End If
        ' The base series is added first, then data 1. pro_objSeriesData2 is added only under the
        ' same count test that created it in fncCreateChart.
        prm_plotArea.Series.Add(pro_objSeriesBase)
        prm_plotArea.Series.Add(pro_objSeriesData)

        If Me.pro_intDataCnt > 1 Then
            prm_plotArea.Series.Add(pro_objSeriesData2)
        End If

#If DEBUG Then
#Else
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException _
                    (ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
#End If
    End Sub

    ''' <summary>
    ''' fncCreateSeries reads these values when the chart is built, so the setters must be called
    ''' before fncCreateImg.
    ''' </summary>
    Public Sub subSetLineInfo_Base(ByVal prm_Color As Color, ByVal prm_Thick As Single)
        pri_Color_Base = prm_Color
        pri_Thick_Base = prm_Thick
    End Sub

    Public Sub subSetLineInfo_Data1(ByVal prm_Color As Color, ByVal prm_Thick As Single)
        pri_Color_Data1 = prm_Color
        pri_Thick_Data1 = prm_Thick
    End Sub

    Public Sub subSetLineInfo_Data2(ByVal prm_Color As Color, ByVal prm_Thick As Single)
        pri_Color_Data2 = prm_Color
        pri_Thick_Data2 = prm_Thick
    End Sub

#End Region

End Class
