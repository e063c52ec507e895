Imports System.Drawing
Imports FarPoint.Win.Spread

''' <summary>
''' 食品構成グラフ（uscShnKsiGraph）：食品構成マスタから初期設定し、値を入れて描いたグラフのテスト
''' </summary>
Public Class ShnKsiGraphTests

    ''' <summary>
    ''' 棒の高さ：その色の点がある行の数
    ''' </summary>
    Friend Shared Function fncBarHeight(ByVal prm_spd As FpSpread, ByVal prm_color As Color) As Integer
        Using bmp As Bitmap = prm_spd.ActiveSheet.Charts(0).RenderImage()
            Return (From y In Enumerable.Range(0, bmp.Height) Where Enumerable.Range(0, bmp.Width).Any(Function(x) bmp.GetPixel(x, y).ToArgb() = prm_color.ToArgb())).Count()
        End Using
    End Function

    <Fact>
    Public Sub ShnKsiBarsFollowTheValues()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        db.fncDbExec({"DELETE FROM M_食品構成 WHERE 食品構成グループコード = 901",
                      "INSERT INTO M_食品構成 (食品構成名, 食品構成グループコード, 食品構成コード) VALUES ('穀類', 901, 1)",
                      "INSERT INTO M_食品構成 (食品構成名, 食品構成グループコード, 食品構成コード) VALUES ('いも類', 901, 2)",
                      "INSERT INTO M_食品構成 (食品構成名, 食品構成グループコード, 食品構成コード) VALUES ('豆類', 901, 3)"})
        key.shnksi_grp = "901"
        Dim ctl As New uscShnKsiGraph
        ctl.subSetInit(key)

        ' ３項目は１グラフ２本ずつ：１つ目に穀類・いも類、２つ目に豆類
        Dim spd1 = ScreenTests.fncFind(Of FpSpread)(ScreenTests.fncFind(Of uscGraphImgBar)(ctl, "uscGraph_1"), "spdListImg")
        Dim spd2 = ScreenTests.fncFind(Of FpSpread)(ScreenTests.fncFind(Of uscGraphImgBar)(ctl, "uscGraph_2"), "spdListImg")
        Assert.Equal({"穀類", "いも類", "豆類"}, {spd1.ActiveSheet.GetText(10, 1), spd1.ActiveSheet.GetText(10, 2), spd2.ActiveSheet.GetText(10, 1)})

        ' 全体：穀類 100% の棒（緑）は いも類 50% の棒（橙）の倍
        ctl.subSetValue_All({100D, 50D, 150D}, {10D, 20D, 30D}, {10D, 10D, 45D})
        ctl.subDraw_All()
        Dim intAll As Integer = fncBarHeight(spd1, Color.LimeGreen)
        Assert.True(intAll > 20, "bar: " & intAll)
        Assert.InRange(intAll / fncBarHeight(spd1, Color.Orange), 1.8, 2.2)

        ' 選択：穀類 50% の棒（薄緑）は全体の棒の半分。ラベルは選択の摂取量
        ctl.subSetValue_Sel({50D, 50D, 150D}, {5D, 10D, 45D})
        ctl.subDraw_Sel()
        Assert.InRange(intAll / fncBarHeight(spd1, Color.LightGreen), 1.8, 2.2)
        Assert.Equal({"5.00", "30.00"}, {ScreenTests.fncFind(Of lblLabel)(ctl, "lblSesshu1_1").Text, ScreenTests.fncFind(Of lblLabel)(ctl, "lblBase2_1").Text})
    End Sub

End Class
