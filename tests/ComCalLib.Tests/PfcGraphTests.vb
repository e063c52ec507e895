Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' ＰＦＣグラフ（uscPFCGraph）：栄養価マスタから初期設定し、値を入れて描いたグラフのテスト
''' </summary>
Public Class PfcGraphTests

    <Fact>
    Public Sub PfcChartLinesFollowTheValues()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim pfc As New uscPFCGraph
        ' After initialisation with the numbers {1, 7}, rows 0 and 1 of the intake table carry the
        ' names and units the nutrient master holds for them.
        pfc.subSetInit(key, {1, 7})

        ' 摂取量の表は栄養価マスタの名称・単位を持つ
        Dim lst = ScreenTests.fncFind(Of uscComList)(pfc, "spdList_Sesshu")
        Assert.Equal({"エネルギー", "kcal", "脂質", "g"}, {lst.fncGetText(0, 0), lst.fncGetText(0, 1), lst.fncGetText(1, 0), lst.fncGetText(1, 1)})

        ' 現在の線（緑）の幅：全体 100% と選択 50% で半分になる
        Dim spd = ScreenTests.fncFind(Of FpSpread)(ScreenTests.fncFind(Of uscGraphImgRadar)(pfc, "uscGraph_PFC"), "spdListImg")
        ' Renders the first chart of the active sheet and treats a pixel as line green when G > 90
        ' and both R and B are below 60. Returns the span from the leftmost to the rightmost such
        ' pixel, or 0 if none is found.
        Dim fncWidth = Function() As Integer
                           Using bmp As Bitmap = spd.ActiveSheet.Charts(0).RenderImage()
                               Dim xs = (From x In Enumerable.Range(0, bmp.Width) From y In Enumerable.Range(0, bmp.Height)
                                         Let c = bmp.GetPixel(x, y) Where c.G > 90 AndAlso c.R < 60 AndAlso c.B < 60 Select x).ToList()
                               Return If(xs.Count = 0, 0, xs.Max() - xs.Min())
                           End Using
                       End Function
        ' The whole-day values are 100 of each amount, with ratios 15, 25 and 60 given for both
        ' ratio arguments.
        pfc.subSetPFCValue_All({100D, 100D, 100D}, {15.0, 25.0, 60.0}, {15.0, 25.0, 60.0})
        pfc.subPFCDraw_All()
        Dim intAll As Integer = fncWidth()
        ' The selection uses half the amounts and half the ratios, so its line should span about
        ' half the width.
        pfc.subSetPFCValue_Sel({50D, 50D, 50D}, {7.5, 12.5, 30.0})
        pfc.subPFCDraw_Sel()
        Dim intSel As Integer = fncWidth()

        ' Checking for a visible line first also keeps intSel from being 0 in the division below.
        Assert.True(intSel > 10, "selection line: " & intSel)
        ' The wide band allows for anti-aliased edges. For example, 200 px against 100 px gives
        ' 2.0.
        Assert.InRange(intAll / intSel, 1.7, 2.3)
        ' Row 1, column 2 shows the second selection ratio, 12.5, with its unit.
        Assert.Equal("12.5 %", ScreenTests.fncFind(Of uscComList)(pfc, "spdList_PFC").fncGetText(1, 2))
    End Sub

End Class
