' Shows a bar chart on a spread sheet with two bars per category, one drawn from the array stored
' by subSetValue_All and one from the array stored by subSetValue_Sel, and a pair of percentage
' labels above each category. subSetInit must run first: it loads the categories and colour-group
' counts, adds the chart, fills the label slots and then clears the display. Callers then store
' arrays with subSetValue_All or subSetValue_Sel and show them with subDraw_All or subDraw_Sel,
' which pass the values to the sheet through subSetData and write the labels. The overrides
' fncCreatePlotArea, fncCreateSeries and subAddSeries supply the axes, the coloured bar series and
' their grouping. The value arrays and label arrays are shared state, read by index from 0 to
' pro_intCategryCnt - 1.
Partial Public Class uscEiyokaGraph

#Region "定数定義"
    ''' <summary>
    ''' Upper end of the value axis; with labels and major lines every 50, the axis reads 0, 50, 100
    ''' and 150.
    ''' </summary>
    Private Const pri_conGraphMax As Integer = 150
    ''' <summary>
    ''' The backslash makes % a literal sign rather than a percent scaling, so 85.24 prints as
    ''' "85.2%" and is not multiplied by 100.
    ''' </summary>
    Private Const pri_conLblFmtStr As String = "0.0\%"
#End Region

    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム クリエイタで必要です。
        InitializeComponent()
        ' Plot area size and offset are fractions of the chart area, while the chart area below is
        ' given in pixels.
        pro_PlotAreaW = 0.96
        pro_PlotAreaH = 0.83
        pro_PlotAreaX = 0.038
        pro_PlotAreaY = 0.015

        pro_ChartAreaW = 832
        pro_ChartAreaH = 600
        pro_ChartAreaX = 0
        pro_ChartAreaY = 30

        '  初期化を InitializeComponent() 呼び出しの後で追加します。
        pro_decValueBList = New Decimal() {0}
        pro_decValueList = New Decimal() {0}

        pro_intGraphMax = pri_conGraphMax

        subSetInitSpd()
    End Sub

    Private pri_blnExecFlg As Boolean = False

    ''' <summary>
    ''' Bright (B) and pale (D) shades for the yellow, red and green groups; fncCreateSeries uses
    ''' the bright shade for the base kind and the pale shade for any other kind.
    ''' </summary>
    Private pri_ColorB_Y As Color = Color.FromArgb(255, 255, 0)
    Private pri_ColorD_Y As Color = Color.FromArgb(255, 255, 180)
    Private pri_ColorB_R As Color = Color.FromArgb(255, 0, 0)
    Private pri_ColorD_R As Color = Color.FromArgb(255, 140, 140)
    Private pri_ColorB_G As Color = Color.FromArgb(0, 255, 0)
    Private pri_ColorD_G As Color = Color.FromArgb(160, 255, 160)

    ''' <summary>
    ''' Lengths of the leading yellow run and the red run that follows it; categories past both runs
    ''' are green.
    ''' </summary>
    Private pri_intCnt_Y As Integer
    Private pri_intCnt_R As Integer
    Private pri_intCnt_G As Integer


    ''' <summary>
    ''' One label pair per category: pri_lblBase shows the subDraw_All values and pri_lblData shows
    ''' the subDraw_Sel values.
    ''' </summary>
    Private pri_lblBase() As lblLabel
    Private pri_lblData() As lblLabel

    ''' <summary>
    ''' Held by reference. The draw methods index them up to pro_intCategryCnt - 1, so each array
    ''' needs at least that many elements.
    ''' </summary>
    Private pri_decEiyoAll() As Decimal
    Private pri_decEiyoSel() As Decimal

    Protected Overrides Sub subSetInitSpd()


        Try

            MyBase.subSetInitSpd()


            Dim wkSpd As FarPoint.Win.Spread.FpSpread = spdListImg
            With wkSpd.ActiveSheet

                .HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)

                '  列幅の設定
                .SetColumnWidth(0, 32)
                For cntCol As Integer = 1 To 20
                    .SetColumnWidth(cntCol, 80)
                Next cntCol

            End With

            ' Disabling the sheet keeps it from taking user input.
            wkSpd.Enabled = False
            wkSpd = Nothing

        Catch ex As clsShard.ThrowException

            ' A ThrowException raised further down gets this class and method recorded through
            ' subAddKeiro and is rethrown. Any other exception is wrapped in a new ThrowException.
            ' The same pattern appears in each method here except subSetExecFlg.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Public Overloads Sub subSetInit(ByRef prm_strCategoryList() As String, _
                            ByVal prm_intCnt_Y As Integer, _
                            ByVal prm_intCnt_R As Integer, _
                            ByVal prm_intCnt_G As Integer)


        Try

            ' Layout stays suspended while the setup steps run and is resumed by the last call
            ' below.
            subSetExecFlg(True)

            subSetCategory(prm_strCategoryList)

            ' The count comes from pro_strCategoryList as it stands after subSetCategory.
            pro_intCategryCnt = pro_strCategoryList.Length

            ' These must be stored before anything calls fncCreateSeries, which reads them to pick
            ' each bar's colour group.
            pri_intCnt_Y = prm_intCnt_Y
            pri_intCnt_R = prm_intCnt_R
            pri_intCnt_G = prm_intCnt_G

            subSetData(c_data_kind.categry, Nothing, prm_strCategoryList, True)

            Dim wkChart As FarPoint.Win.Spread.Chart.SpreadChart = fncCreateChart()
            spdListImg.ActiveSheet.Charts.Add(wkChart)


            ' The slot arrays must be filled before subClear, because subClear draws through
            ' subDraw_All and subDraw_Sel, which write to these slots.
            subSetLabel()

            ' Leaves zero bars and hidden labels.
            subClear()


            subSetExecFlg(False)

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Private Sub subSetLabel()
        Try

            ' Only ten label pairs exist, so pro_intCategryCnt must be 10 or less; a larger count
            ' reaches a slot that holds Nothing. Slots past the tenth are never filled.
            ReDim pri_lblBase(Math.Max(pro_intCategryCnt, 9))
            ReDim pri_lblData(Math.Max(pro_intCategryCnt, 9))

            pri_lblBase(0) = lblBase1
            pri_lblBase(1) = lblBase2
            pri_lblBase(2) = lblBase3
            pri_lblBase(3) = lblBase4
            pri_lblBase(4) = lblBase5
            pri_lblBase(5) = lblBase6
            pri_lblBase(6) = lblBase7
            pri_lblBase(7) = lblBase8
            pri_lblBase(8) = lblBase9
            pri_lblBase(9) = lblBase10

            pri_lblData(0) = lblData1
            pri_lblData(1) = lblData2
            pri_lblData(2) = lblData3
            pri_lblData(3) = lblData4
            pri_lblData(4) = lblData5
            pri_lblData(5) = lblData6
            pri_lblData(6) = lblData7
            pri_lblData(7) = lblData8
            pri_lblData(8) = lblData9
            pri_lblData(9) = lblData10

            Dim wkInt As Integer
            For cnt As Integer = 0 To pro_intCategryCnt - 1
                ' Each pair moves 80 to the right per category. Category 0 puts its base label at
                ' x 35 and its data label at x 69; category 1 puts them at 115 and 149.
                wkInt = cnt * 80 + 35
                pri_lblBase(cnt).Location = New Point(wkInt, 5)
                pri_lblData(cnt).Location = New Point(pri_lblBase(cnt).Location.X + 34, 17)
            Next cnt

            ' The three group captions share one row at y 568.
            wkInt = 568
            lblGraph_Y.Location = New Point(80, wkInt)
            lblGraph_R.Location = New Point(344, wkInt)
            lblGraph_G.Location = New Point(610, wkInt)

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Public Sub subSetValue_All(ByVal prm_decBaseList() As Decimal)

        ' Both fields point at the same array, so a subDraw_Sel with no later subSetValue_Sel
        ' draws these same values. The array is stored, not copied, so later edits by the caller
        ' appear on the next draw.
        pri_decEiyoAll = prm_decBaseList
        pri_decEiyoSel = pri_decEiyoAll

    End Sub

    Public Sub subSetValue_Sel(ByVal prm_decDataList() As Decimal)

        pri_decEiyoSel = prm_decDataList

    End Sub

    Public Sub subDraw_All(Optional ByVal prm_blnVisible As Boolean = True)

        Try

            ' Sends the values to the sheet as the base kind, then fills each base label. Passing
            ' False is how subClear hides the labels.
            subSetData(c_data_kind.base, "s_base", pri_decEiyoAll)

            For cnt As Integer = 0 To pro_intCategryCnt - 1
                pri_lblBase(cnt).Text = pri_decEiyoAll(cnt).ToString(pri_conLblFmtStr)
                pri_lblBase(cnt).Visible = prm_blnVisible
            Next cnt

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Public Sub subDraw_Sel(Optional ByVal prm_blnVisible As Boolean = True)

        Try

            subSetData(c_data_kind.data, "s_1", pri_decEiyoSel)

            For cnt As Integer = 0 To pro_intCategryCnt - 1

                ' Each data label gets its text, colour and visibility from subSettingLabel.
                subSettingLabel(pri_decEiyoSel(cnt), pri_lblData(cnt), prm_blnVisible)

            Next cnt

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Private Sub subSettingLabel(ByVal prm_decValue As Decimal, ByRef prm_lblLabel As Label, ByVal prm_blnVisible As Boolean)
        Dim objFontColor As Color
        Try

            ' Values above 100 show in red; values of exactly 100 or less, negatives included,
            ' show in blue. For example, 100.01 is red yet still prints as "100.0%".
            If prm_decValue > 100 Then
                objFontColor = Color.Red
            Else
                objFontColor = Color.Blue
            End If

            With prm_lblLabel
                .Text = prm_decValue.ToString(pri_conLblFmtStr)
                .ForeColor = objFontColor
                .Visible = prm_blnVisible
            End With

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Public Sub subClear()

        Try

            ' Keeps the stored arrays so that clearing changes only the display.
            Dim wkDecEiyoAll() As Decimal = pri_decEiyoAll
            Dim wkDecEiyoSel() As Decimal = pri_decEiyoSel

            ' Creates pro_intCategryCnt zeros (the upper bound is count - 1). subSetValue_All also
            ' points the selected array at it, so both draws below show zeros.
            subSetValue_All(New Decimal(pro_intCategryCnt - 1) {})

            subDraw_All(False)

            subDraw_Sel(False)

            ' Restores the caller's values, so the next draw shows them again.
            pri_decEiyoAll = wkDecEiyoAll
            pri_decEiyoSel = wkDecEiyoSel

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Public Sub subSetExecFlg(ByVal blnExecFlg As Boolean)

        Try
            ' True suspends spread layout during bulk updates; False resumes it and runs the
            ' pending layout at once.
            If blnExecFlg = True Then
                Me.spdListImg.SuspendLayout()
            Else
                Me.spdListImg.ResumeLayout(True)
            End If

            ' Exceptions are caught and dropped here, so this method does not throw to its caller.
            pri_blnExecFlg = blnExecFlg
        Catch ex As Exception

        End Try


    End Sub

    Protected Overrides Sub subAddSeries(ByRef prm_plotArea As FarPoint.Win.Chart.PlotArea)

        Try

            ' Groups the base and data bar series into one clustered series, so each category
            ' shows its two bars side by side; GapWidth sets the space between category groups.
            Dim objSeries As New FarPoint.Win.Chart.ClusteredBarSeries
            objSeries.GapWidth = 0.9

            objSeries.Series.AddRange(New FarPoint.Win.Chart.BarSeries() {pro_objSeriesBase, pro_objSeriesData})

            prm_plotArea.Series.AddRange(New FarPoint.Win.Chart.Series() {objSeries})


        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Protected Overrides Function fncCreatePlotArea() As FarPoint.Win.Chart.PlotArea

        Dim objPlotArea As FarPoint.Win.Chart.YPlotArea

        Try

            objPlotArea = New FarPoint.Win.Chart.YPlotArea()

            With objPlotArea.XAxis
                .MajorGridVisible = True
                .LabelTextFont = New Font("ＭＳ ゴシック", 9)
            End With

            ' Fixed scale from 0 to pro_intGraphMax (150, set in the constructor), with labels and
            ' major lines every 50 instead of automatic values.
            With objPlotArea.YAxes(0)
                .AutoMaximum = False
                .AutoMinimum = False
                .Maximum = pro_intGraphMax
                .Minimum = 0
                .AutoLabelUnit = False
                .LabelUnit = 50
                .AutoMajorUnit = False
                .MajorUnit = 50

                .LabelVisible = True
            End With

            With objPlotArea.XAxis
                .TitleOffset = 20
                .TitleTextFont = New Font("ＭＳ ゴシック", 9)
            End With

            ' Called after the defaults are set, so a subclass override can change any of them;
            ' the base version below does nothing.
            subSetPlotArea(objPlotArea)

            Return objPlotArea

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    Protected Overridable Sub subSetPlotArea(ByRef prm_PlotArea As FarPoint.Win.Chart.YPlotArea)

    End Sub

    Protected Overrides Function fncCreateSeries(ByVal prm_kind As c_data_kind) As FarPoint.Win.Chart.Series


        Try

            Dim objSeries As New FarPoint.Win.Chart.BarSeries()
            With objSeries


                ' Category names are read from the category cells and values from the cells for
                ' prm_kind, both located through fncGetCellRefStr.
                .CategoryNames.DataSource = New FarPoint.Win.Spread.Chart.SeriesDataField(spdListImg, "DataFieldCategoryName", fncGetCellRefStr(c_data_kind.categry), FarPoint.Win.Spread.Chart.SegmentDataType.Text)
                .Values.DataSource = New FarPoint.Win.Spread.Chart.SeriesDataField(spdListImg, "DataFieldValue", fncGetCellRefStr(prm_kind))

                Dim wkColor As Color
                ' Colour depends on position. With pri_intCnt_Y = 3 and pri_intCnt_R = 2, indexes
                ' 0-2 are yellow, 3-4 are red and 5 onward are green.
                For cnt As Integer = 0 To pro_intCategryCnt - 1
                    If cnt < pri_intCnt_Y Then
                        wkColor = IIf(prm_kind = c_data_kind.base, pri_ColorB_Y, pri_ColorD_Y)
                    ElseIf cnt < (pri_intCnt_Y + pri_intCnt_R) Then
                        wkColor = IIf(prm_kind = c_data_kind.base, pri_ColorB_R, pri_ColorD_R)
                    Else
                        wkColor = IIf(prm_kind = c_data_kind.base, pri_ColorB_G, pri_ColorD_G)
                    End If
                    .BarFills(cnt) = New FarPoint.Win.Chart.SolidFill(wkColor)

                Next cnt

                ' Black outlines keep pale bars visible against the background.
                .BarBorder = New FarPoint.Win.Chart.SolidLine(Color.Black)
            End With
            Return objSeries

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

End Class
