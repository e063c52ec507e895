''' <summary>
''' 帳票一つに一つ：ホストの印刷画面から試験データ（TestData.sql の issue 20 の行）で印刷し、本に出た値を確かめる
''' </summary>
Public Class JobReportTests

    ''' <summary>
    ''' prm_strCond は subSetCondition の引数を「;」で区切ったもの、prm_strExpect は本のどこかの行に出る文字列を「;」で区切ったもの
    ''' </summary>
    <Theory>
    <InlineData("clsPrintHozonNisshi", "p_HozonNisshi", "2001;二十小学校;20;二十枝;20200601;20200602", "6|1|月|試験ごはん")>
    <InlineData("clsPrintKenshoku", "p_Kenshoku1", "2001;二十小学校;20;二十枝;20200601;20200602", "2020年 6月 2日 火曜日|二十枝|二十小学校;!試験ミルク")>
    <InlineData("clsPrintKyuushokuNisshi", "p_KyuushokuNisshi", "2001;二十小学校;20;二十枝;20200601;20200602", "試験米||100|g|100|5000|g|5000")>
    <InlineData("clsPrintZanshoku", "p_Zanshoku", "20;二十枝;20200601;20200602", "試験ごはん|5000|500|10")>
    <InlineData("clsPrintAlrKonList_1", "p_AlrKonList1", "2001;二十小学校;20;二十枝;20200601;20200602;False;0;", "6/2|火|試験ごはん")>
    <InlineData("clsPrintGakkouEiyouHoukoku1", "p_GakkouEiyouHoukoku1", "2001;二十小学校;20;二十枝;20200601;20200602", "試験ごはん|／|202001|試験米")>
    <InlineData("clsPrintSagyouKoutei", "p_SagyouKoutei", "2001;二十小学校;20;二十枝;20200601;20200602;8;30", "8:30|00|9:30;!試験ごはん")>
    <InlineData("clsPrintVisualKon", "p_VisualKon", "2001;二十小学校;20;二十枝;20200601;20200602", "1.試験ごはん;2.試験ミルク")>
    <InlineData("clsPrintShnMasList", "p_ShnList1", "1;20;20;2001;2002;;", "20-2001-||試験米|")>
    Public Sub ReportPrintsTheFiguresOfTheTestData(ByVal prm_strClass As String, ByVal prm_strPrtNo As String, ByVal prm_strCond As String, ByVal prm_strExpect As String)
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        key.gmn_prt_no = CType([Enum].Parse(GetType(clsEnum.e_gmn_prt_no), prm_strPrtNo), clsEnum.e_gmn_prt_no)
        Dim lstRows = ReportTests.fncPrintBook(key, prm_strClass, prm_strCond.Split(";"c))
        IO.File.WriteAllLines("/tmp/i20/" & prm_strClass & ".txt", lstRows)
        Assert.DoesNotContain(lstRows, Function(s) s.StartsWith("ERR:") OrElse s.StartsWith("MSG:"))
        For Each strExpect As String In prm_strExpect.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Contains(lstRows, Function(s) s.Contains(strExpect))
        Next
    End Sub

End Class
