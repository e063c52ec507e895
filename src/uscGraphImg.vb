' Builds a chart image from data laid out in the cells of spdListImg, leaving the series and plot
' area types to subclasses. Callers set categories and values through subSetInit or the
' subSetData_* methods, may set size and data count, and then call fncCreateImg. fncCreateImg
' calls fncCreateChart, which writes category, base-line and data rows into the fixed sheet rows
' given by c_data_kind. fncCreateChart then calls the overridable fncCreateSeries,
' fncCreatePlotArea and subAddSeries hooks in that order. The finished chart is added to the sheet
' and, when a file path is set, rendered to a bitmap and saved there.
Option Strict On
Option Explicit On
Imports FarPoint.Win.Spread.Chart
Imports FarPoint.Win.Chart

''' <summary>
''' レーダーチャートとP/L用。グラフイメージを作成するための土台
''' </summary>
''' <remarks></remarks>
Public Class uscGraphImg
    Inherits uscBaseOrgPnl


#Region "宣言部"
    ''' <summary>
    ''' Each member is a zero-based sheet row: categories go to row 10, the base line to 11, and the
    ''' two data series to 12 and 13. Column 0 holds the series name and columns 1 onward hold the
    ''' values.
    ''' </summary>
    Protected Enum c_data_kind As Integer
        categry = 10    '項目
        base = 11       '基本線
        data = 12       'データ1
        data2 = 13      'データ2
        ''' <summary>
        ''' val1 and val2 have the same values as data and data2, so they address the same rows.
        ''' </summary>
        val1 = data     'データ1（棒の色分け）
        val2 = data2    'データ2（棒の色分け）
    End Enum

    ''' <summary>
    ''' Default cap for values written to the sheet and, in the radar subclass, the axis maximum.
    ''' </summary>
    Private Const pri_conGraphMax As Integer = 130  'グラフ最大表示

    'イメージ作るためのデータ
    Protected pro_strImgFileName As String
    ''' <summary>
    ''' The arrays are kept so that fncCreateChart can rewrite the sheet rows from them on each
    ''' build.
    ''' </summary>
    Protected pro_strCategoryList() As String
    Protected pro_decValueList() As Decimal
    Protected pro_decValueList2() As Decimal
    ''' <summary>
    ''' One base-line value per category, each set to 100 by subSetInit.
    ''' </summary>
    Protected pro_decValueBList() As Decimal

    'チャートの土台
    Protected pro_objSeriesBase As FarPoint.Win.Chart.Series
    ''' <summary>
    ''' Set by fncCreateChart and read by subAddSeries; pro_objSeriesData2 is assigned only when
    ''' pro_intDataCnt is greater than 1.
    ''' </summary>
    Protected pro_objSeriesData As FarPoint.Win.Chart.Series
    Protected pro_objSeriesData2 As FarPoint.Win.Chart.Series

    '共通項目
    Protected pro_PlotAreaW As Single       'プロット図面の幅
    Protected pro_PlotAreaH As Single       'プロット図面の高さ
    Protected pro_PlotAreaX As Single       'プロット図面Ｘ座標
    Protected pro_PlotAreaY As Single       'プロット図面Ｙ座標

    ''' <summary>
    ''' Integer chart size used for the SpreadChart Size; subclasses set it in their constructor or
    ''' through subSetChartSize.
    ''' </summary>
    Protected pro_ChartAreaW As Integer     'チャート図面の幅
    Protected pro_ChartAreaH As Integer     'チャート図面の高さ
    Protected pro_ChartAreaX As Integer = 0 'チャート図面の座標
    Protected pro_ChartAreaY As Integer = 0 '
    ''' <summary>
    ''' Set from the category list length by subSetInit; fncGetCellRefStr uses it to size every
    ''' series range.
    ''' </summary>
    Protected pro_intCategryCnt As Integer  '項目数

    ''' <summary>
    ''' Read by the radar subclass when it builds axis label fonts; it can be changed through
    ''' subSetLabelFontSize.
    ''' </summary>
    Protected pro_intFontSize_Category As Integer = 15 '項目の文字サイズ
    Protected pro_intFontSize_Unit As Integer = 12     '値幅

    'データの数
    Protected pro_intDataCnt As Integer = 1
    ''' <summary>
    ''' Starts at pri_conGraphMax, and no method in these classes assigns it afterward; the Decimal
    ''' subSetData overload and the radar Y axis both read it.
    ''' </summary>
    Protected pro_intGraphMax As Integer = pri_conGraphMax

#End Region

#Region "New"
    ''' <summary>
    ''' spdListImg is configured only after InitializeComponent has run.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        subSetInitSpd()
    End Sub
    Protected Overridable Sub subSetInitSpd()
        Try
            With Me.spdListImg
                Dim sp_sheet As FarPoint.Win.Spread.SheetView
                ' Reset runs first so that it does not wipe the scroll bar and header settings
                ' applied below.
                Me.spdListImg.Reset()

                .HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
                .VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
                sp_sheet = .ActiveSheet
                With sp_sheet
                    .ColumnHeaderVisible = False
                    .RowHeaderVisible = False
                    ' Puts the active cell at row 100, column 100, well outside rows 10 to 13 that
                    ' hold the chart data.
                    .SetActiveCell(100, 100)
                End With
                sp_sheet = Nothing
            End With
        Catch ex As clsShard.ThrowException
            ' An exception already of the project's type gets this class and method added through
            ' subAddKeiro and is rethrown; any other exception is wrapped in a new one that
            ' carries the same location.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException _
                    (ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' The category list must not be Nothing, because its Length sets pro_intCategryCnt.
    ''' </summary>
    Public Overridable Sub subSetInit(ByRef prm_strCategoryList() As String, _
                                      ByRef prm_decValueList() As Decimal, ByVal prm_strImgFileName As String)
        '画像ファイル名
        pro_strImgFileName = prm_strImgFileName

        'カテゴリの設定
        subSetCategory(prm_strCategoryList)
        pro_decValueList = prm_decValueList
        ' Data 2 refers to the same array as data 1 until subSetData_Data2 replaces it.
        pro_decValueList2 = pro_decValueList

        'カテゴリ数
        pro_intCategryCnt = pro_strCategoryList.Length

        '基本線の配列を作成
        ReDim pro_decValueBList(pro_intCategryCnt - 1)
        ' For example, 5 categories give a ReDim to indexes 0 to 4, and each of the five entries
        ' is set to 100.
        For intX As Integer = 1 To pro_intCategryCnt
            pro_decValueBList(intX - 1) = New Decimal(100)
        Next

    End Sub
    Public Function fncGetCategryCnt() As Integer
        Return pro_intCategryCnt
    End Function
    Public Function fncGetGraphMax() As Integer
        Return pro_intGraphMax
    End Function

#End Region

#Region "クラス、主処理"
    Protected Overridable Sub subSetCategory(ByRef prm_strCategoryList() As String)
        pro_strCategoryList = prm_strCategoryList
    End Sub

    ''' <summary>
    ''' チャートを作成(チャートをJpgだかpngなのかでイメージ作成)
    ''' </summary>
    ''' <remarks></remarks>
    Public Function fncCreateImg() As Object

#If DEBUG Then
#Else
        ' In DEBUG builds the Try and both Catch blocks are compiled out, so exceptions reach the
        ' caller unwrapped.
        Try
#End If
        Dim sp_Chart As SpreadChart = fncCreateChart()

        'チャート貼り付け
        spdListImg.ActiveSheet.Charts.Add(sp_Chart)

        '画像ファイル作成
        If pro_strImgFileName = "" Then
            ' VB treats Nothing as equal to "", so both an empty path and an unset path return
            ' here: the chart has been added to the sheet, but no file is written.
            Return pro_strImgFileName
        End If

        Dim sp_image As Bitmap
        ' The image is rendered from the chart just built.
        Dim sp_img2 As SpreadChart = sp_Chart

        sp_image = sp_img2.RenderImage()
        ' Finally disposes the bitmap even when Save throws, for example on a path that cannot be
        ' written.
        Try
            sp_image.Save(pro_strImgFileName)
        Finally
            sp_image.Dispose()
        End Try

        Return pro_strImgFileName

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
    ''' Only values below 3 are accepted; 3 or more leaves the previous count. Data 2 is included
    ''' only for a count above 1, so 0 and 1 behave alike.
    ''' </summary>
    Public Sub subSetDataCnt(ByVal prm_intDataCnt As Integer)

        If prm_intDataCnt < 3 Then
            Me.pro_intDataCnt = prm_intDataCnt
        End If
    End Sub

    ''' <summary>
    ''' チャート作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncCreateChart() As SpreadChart
        ' The hooks' results have properties set on them directly, so fncCreateSeries and
        ' fncCreatePlotArea must return real objects.
        Try
            Dim dataRange As String
            Dim sp_chart_model As ChartModel
            Dim sp_plotArea As PlotArea

            '---------------------------------------------------------
            'チャート用データ作成
            '---------------------------------------------------------
            'カテゴリ
            Call subSetData(CInt(c_data_kind.categry), Nothing, pro_strCategoryList, True)
            '基本線
            Call subSetData(CInt(c_data_kind.base), "s_base", pro_decValueBList)
            'データ1
            Call subSetData(CInt(c_data_kind.data), "s_1", pro_decValueList)

            'データ2
            If Me.pro_intDataCnt > 1 Then
                ' When only one series is used, row 13 is not rewritten and keeps whatever an
                ' earlier call left there.
                Call subSetData(CInt(c_data_kind.data2), "s_2", pro_decValueList2)
            End If

            'チャート&プロット図面作成
            '参照となるセル
            dataRange = ""
            '基本線
            dataRange = String.Format("Sheet1!$A${0}:$A${0}", CInt(c_data_kind.base) + 1)

            pro_objSeriesBase = fncCreateSeries(c_data_kind.base)
            With pro_objSeriesBase
                .SeriesName = spdListImg.ActiveSheet.GetText(CInt(c_data_kind.base), 0)
                .SeriesNameDataSource = New SeriesDataField(spdListImg, "DataFieldSeriesName", dataRange, SegmentDataType.Text)
            End With

            'データ
            dataRange = String.Format("Sheet1!$A${0}:$A${0}", CInt(c_data_kind.data) + 1)
            pro_objSeriesData = fncCreateSeries(c_data_kind.data)
            With pro_objSeriesData
                .SeriesName = spdListImg.ActiveSheet.GetText(CInt(c_data_kind.data), 0)
                .SeriesNameDataSource = New SeriesDataField(spdListImg, "DataFieldSeriesName", dataRange, SegmentDataType.Text)
            End With
            'データ2
            If Me.pro_intDataCnt > 1 Then
                dataRange = String.Format("Sheet1!$A${0}:$A${0}", CInt(c_data_kind.data2) + 1)
                pro_objSeriesData2 = fncCreateSeries(c_data_kind.data2)
                With pro_objSeriesData2
                    .SeriesName = spdListImg.ActiveSheet.GetText(CInt(c_data_kind.data2), 0)
                    .SeriesNameDataSource = New SeriesDataField(spdListImg, "DataFieldSeriesName", dataRange, SegmentDataType.Text)
                End With
            End If

            sp_plotArea = fncCreatePlotArea()

            'チャートサイズ
            With sp_plotArea
                ' In the radar subclass these Single fields are fractions, such as 0.8 by 0.8 at
                ' 0.1, 0.1.
                .Size = New SizeF(pro_PlotAreaW, pro_PlotAreaH)
                .Location = New PointF(pro_PlotAreaX, pro_PlotAreaY)
            End With

            '系列追加
            Call subAddSeries(sp_plotArea)

            ' チャート オブジェクトを作成する
            sp_chart_model = New ChartModel()
            sp_chart_model.PlotAreas.Add(sp_plotArea)

            Dim sp_Chart As New SpreadChart

            With sp_Chart
                ' The location stays at 0, 0 unless a subclass changes the fields.
                .Size = New Size(pro_ChartAreaW, pro_ChartAreaH)
                .Location = New Point(pro_ChartAreaX, pro_ChartAreaY)
            End With


            '表示設定
            sp_Chart.Model = sp_chart_model

            Return sp_Chart

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException _
                    (ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Function


    ''' <summary>
    ''' Item i of the list goes to column i+1, so 3 categories fill columns 1 to 3. The category row
    ''' passes Nothing as its name.
    ''' </summary>
    Protected Sub subSetData(ByVal prm_row_idx As Integer, ByVal prm_strName As String, ByRef prm_dataList() As String, Optional ByVal prm_blnStyle As Boolean = False)
        With Me.spdListImg.ActiveSheet
            .SetText(prm_row_idx, 0, prm_strName)
            For intX As Integer = 1 To prm_dataList.Length
                If prm_blnStyle Then
                End If
                .SetText(prm_row_idx, intX, prm_dataList(intX - 1))
            Next
        End With
    End Sub
    Protected Sub subSetData(ByVal prm_row_idx As Integer, ByVal prm_strName As String, ByRef prm_dataList() As Decimal)
        Dim decValue As Decimal
        With Me.spdListImg.ActiveSheet
            .SetText(prm_row_idx, 0, prm_strName)
            For intX As Integer = 1 To prm_dataList.Length
                decValue = prm_dataList(intX - 1)
                ' Values above pro_intGraphMax are capped: 150 is written as 130, while 95 is
                ' unchanged. There is no lower limit.
                If CDec(pro_intGraphMax) < decValue Then
                    decValue = CDec(pro_intGraphMax)
                End If
                .SetValue(prm_row_idx, intX, decValue)
            Next
        End With
    End Sub

    ''' <summary>
    ''' グラフの種類ごとに系列を作成
    ''' </summary>
    ''' <param name="prm_kind"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncCreateSeries(ByVal prm_kind As c_data_kind) As FarPoint.Win.Chart.Series
        ' The base hook returns Nothing, so a subclass has to override this method and
        ' fncCreatePlotArea.
        Return Nothing
    End Function

    ''' <summary>
    ''' プロット作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncCreatePlotArea() As FarPoint.Win.Chart.PlotArea
        Return Nothing
    End Function

    ''' <summary>
    ''' プロットへ系列追加
    ''' </summary>
    ''' <param name="prm_plotArea"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub subAddSeries(ByRef prm_plotArea As FarPoint.Win.Chart.PlotArea)

    End Sub

    ''' <summary>
    ''' Spreadのセル座標文字列取得
    ''' </summary>
    ''' <param name="prm_kind"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetCellRefStr(ByVal prm_kind As c_data_kind) As String
        Dim start_colNo As Integer
        Dim rowNo As Integer
        Dim retText As String

        start_colNo = 1
        rowNo = CInt(prm_kind)

        ' For kind data with 5 categories, the range covers row 12, columns 1 to 5; the result is
        ' then prefixed with "Sheet1!".
        retText = Me.spdListImg.ActiveSheet.Cells(rowNo, start_colNo, rowNo, start_colNo + Me.pro_intCategryCnt - 1).ToString
        Return "Sheet1!" & retText
    End Function

    ''' <summary>
    ''' カテゴリデータをスプレッドへセット
    ''' </summary>
    ''' <param name="prm_strCategoryList"></param>
    ''' <remarks></remarks>
    Public Sub subSetData_Category(ByVal prm_strCategoryList() As String)
        ' Writes row 10 at once; fncCreateChart later rewrites the row from the same stored list.
        Call subSetCategory(prm_strCategoryList)
        Call subSetData(CInt(c_data_kind.categry), Nothing, Me.pro_strCategoryList, True)
    End Sub
    ''' <summary>
    ''' データをスプレッドへセット
    ''' </summary>
    ''' <param name="prm_decValueList"></param>
    ''' <remarks></remarks>
    Public Sub subSetData_Data1(ByVal prm_decValueList() As Decimal)
        Me.pro_decValueList = prm_decValueList
        Call subSetData(CInt(c_data_kind.data), "s_1", Me.pro_decValueList)
    End Sub

    Public Sub subSetData_Data2(ByVal prm_decValueList() As Decimal)
        ' Replaces the array that subSetInit shares with data 1, so the two series can differ.
        Me.pro_decValueList2 = prm_decValueList
        Call subSetData(CInt(c_data_kind.data2), "s_2", Me.pro_decValueList2)
    End Sub


    ''' <summary>
    ''' A later radar subSetInit with kind 1 or 2 overwrites this size.
    ''' </summary>
    Public Sub subSetChartSize(ByVal prm_ChartAreaW As Integer, ByVal prm_ChartAreaH As Integer)
        Me.pro_ChartAreaW = prm_ChartAreaW
        Me.pro_ChartAreaH = prm_ChartAreaH
    End Sub

    Public Sub subSetLabelFontSize(ByVal prm_intFSize_C As Integer, ByVal prm_intFSize_U As Integer)
        Me.pro_intFontSize_Category = prm_intFSize_C
        Me.pro_intFontSize_Unit = prm_intFSize_U
    End Sub

#End Region


End Class
