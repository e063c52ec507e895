Imports System.Drawing

''' <summary>
''' ホストだけが呼ぶ献立・食数・治療食の計算（clsCommon）を試験データの上で呼ぶ
''' </summary>
Public Class HostCalcTests

    ''' <summary>
    ''' xUnit builds a new instance for every test, so the key and the shared test data are set up
    ''' again before each test method.
    ''' </summary>
    Public Sub New()
        ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
    End Sub

    <Fact>
    Public Sub DeliveryAndCookingDatesStepBackOverTheDaysOff()
        Dim clsCom As New clsCommon
        Dim db As New clsDbMain
        '月曜の献立の前日納品：日・土は納品なし、金曜 6/1 は休日で木曜 5/31
        Assert.Equal("20350531", clsCom.fncGetNouhinbiSisetu("20350604", 1, 3501))
        Assert.Equal("20350603", clsCom.fncGetNouhinbiSisetu("20350604", 1, 0))
        Assert.Equal("", clsCom.fncGetNouhinbiSisetu("20350604", -1, 3501))
        '調理日は献立日の前日、日曜は調理日設定で BlueViolet、休日の金曜は赤
        Dim dvHoli As DataView = db.fncGetQueryDataView("SELECT * FROM M_休日")
        Dim dvThoribi As DataView = db.fncGetQueryDataView("SELECT * FROM M_施設調理日設定")
        ' fncGetThoribi returns the colour through this ByRef variable. The same variable is
        ' reused for both calls, and each assert reads it right after its own call.
        Dim clr As Color = Nothing
        Assert.Equal("20350603", clsCom.fncGetThoribi("20350604", 1, 3501, clr, dvHoli, dvThoribi))
        Assert.Equal(Color.BlueViolet, clr)
        Assert.Equal("20350601", clsCom.fncGetThoribi("20350602", 1, 3501, clr, dvHoli, dvThoribi))
        Assert.Equal(Color.Red, clr)
    End Sub

    <Fact>
    Public Sub DeliveryDateOfASupplierClosedOnEveryWeekdayIsNotSearched()
        '業者 3410 は日～土すべて納品なし（休日は納品可）：探さずに返す
        Dim clsCom As New clsCommon
        ' Run on a worker task with a 20-second wait, so an endless search fails the assert
        ' instead of hanging the whole test run.
        Dim tsk = Threading.Tasks.Task.Run(Function() {clsCom.fncGetNouhinbiSisetu("20290110", 1, 3410), clsCom.fncGetNouhinbi("20290110", 1, 3410)})
        Assert.True(tsk.Wait(TimeSpan.FromSeconds(20)))
        Assert.Equal({"20290109", "20290110"}, tsk.Result)
    End Sub

    <Fact>
    Public Sub HeadCountsOfAMealTypeAndPerPortionGroup()
        Dim clsCom As New clsCommon
        '1年 30+予定 2、2年 20（換算率 0.85 で 17）
        Dim shs() As clsShard.srtShs = clsCom.fncGetShsKbnSet(3501, 1, 3501, 0, "20350604")
        ' 30 + 2 + 20 = 52 actual. The converted count is 32 + 20 × 0.85 = 32 + 17 = 49. shs(0)
        ' holds the totals and the later entries hold each grade, with empty grades filtered out
        ' by n > 0.
        Assert.Equal(52, shs(0).jitu_nin)
        Assert.Equal(49D, shs(0).kan_nin)
        Assert.Equal({32, 20}, shs.Skip(1).Select(Function(s) s.jitu_nin).Where(Function(n) n > 0).ToArray)
        ' fncGetShsKoduke is given the same arguments and returns the same two grade counts, one
        ' entry per group, in order.
        Dim kod() As clsShard.srtShsKoduke = clsCom.fncGetShsKoduke(3501, 1, 3501, 0, "20350604")
        Assert.Equal(32, kod(0).jitu_nin)
        Assert.Equal(20, kod(1).jitu_nin)
        Assert.Equal(2, clsCom.fncGetKijunGakunen(3501))
        Assert.Equal(0, clsCom.fncGetKijunGakunen(3599))
    End Sub


    <Fact>
    Public Sub HeadCountsTakeOnlyTheBaseOfTheirMealTime()
        '学校 3410 の 1年1組：朝（時間区分 1）30 人、昼（時間区分 2）40 人の食数基本。朝は 30 人だけ
        Dim shs() As clsShard.srtShs = New clsCommon().fncGetShs(3410, 1, 3410, 0, "20290110")
        Assert.Equal(30, shs(0).jitu_nin)
    End Sub
    <Fact>
    Public Sub BaseMenuFoodSerialIsTheLargestOfItsMenu()
        Dim clsCom As New clsCommon
        ' Only the last argument differs. The menu it selects has food serials up to 5, and the
        ' other one has none, which yields 0.
        Assert.Equal(5, clsCom.fncGetMaxMeiNoGen(3501, "203506", 1, 3501, 0, 1))
        Assert.Equal(0, clsCom.fncGetMaxMeiNoGen(3501, "203506", 1, 3501, 0, 2))
    End Sub

    <Fact>
    Public Sub DietExchangeUnitsOfAFoodFromItsNutrients()
        Dim clsCom As New clsCommon
        '試験米 1-2201（糖尿区分 1・腎臓区分 7、100 g で 342 kcal・たんぱく質 6 g）の 80 g
        Dim dt As DataTable = clsCom.fncGetShnInfo(1, 2201, "0", ", SS.栄養価1 AS エネルギー, SS.栄養価3 AS たんぱく質")
        Assert.Equal(1, dt.Rows.Count)
        Dim row As DataRow = dt.Rows(0)
        ' The food's values are per 100 g, so 80 g is 0.8 of them: 342 × 0.8 = 273.6 kcal and 6 ×
        ' 0.8 = 4.8 g protein.
        Dim decKcal As Decimal = CDec(row("エネルギー")) * 0.8D
        Dim decVal As Decimal, strText As String = Nothing
        clsCom.subGetTounyouKoukanCalc(CInt(row("糖尿区分")), 80D, decKcal, decVal, strText)
        Assert.Equal(3.4D, decVal)
        Assert.Equal("3.4", strText)
        clsCom.subGetJinzouKoukanCalc(CInt(row("腎臓区分")), 80D, decKcal, CDec(row("たんぱく質")) * 0.8D, decVal, strText)
        ' With kidney class 7, the returned value equals the energy passed in, 273.6. With class 1
        ' (next call), the same inputs give 1.6.
        Assert.Equal(273.6D, decVal)
        clsCom.subGetJinzouKoukanCalc(1, 80D, decKcal, CDec(row("たんぱく質")) * 0.8D, decVal, strText)
        Assert.Equal(1.6D, decVal)
        ' Class 6 with 150 g gives the text "＊" while the numeric output is still 0.5, so the text
        ' and the number must be read separately.
        clsCom.subGetTounyouKoukanCalc(6, 150D, decKcal, decVal, strText)
        Assert.Equal("＊", strText)
        Assert.Equal(0.5D, decVal)
    End Sub

    <Fact>
    Public Sub TotalIsSplitByTheRatiosOfTheCounts()
        Dim clsCom As New clsCommon
        ' The ratio string comes from the counts 32, 20 and 0. Splitting 10 gives 10 × 32/52 =
        ' 6.15 and 10 × 20/52 = 3.846, shown as 3.85. The zero count gets 0.
        Dim strRitu As String = clsCom.fncGetHiritu(0, 32D, 20D, 0D)
        Assert.Equal({"6.15", "3.85", "0"}, clsCom.fncGetHirituSuryoString(10D, strRitu))
        '金額は切り捨て、端数は最初の項目へ
        Assert.Equal({"7", "3", "0"}, clsCom.fncGetHirituSuryoString(10D, strRitu, True))
    End Sub

    <Fact>
    Public Sub DishCountCopyChoicesFollowTheFacilitysBasis()
        Dim clsCom As New clsCommon
        '料理の基準食数の施設は「食種」まで三つ、食種の基準食数の施設は二つ
        Assert.Equal(3, clsCom.fncGetRyoShokusuuCopy(3501).Length)
        Assert.Equal(2, clsCom.fncGetRyoShokusuuCopy(20).Length)
    End Sub

End Class
