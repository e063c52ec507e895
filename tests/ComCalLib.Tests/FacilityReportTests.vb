''' <summary>
''' 施設版の帳票（clsHPrint*）を施設版のホストの印刷画面から出すテスト（データは TestData.sql の issue 22）
''' </summary>
Public Class FacilityReportTests

    ''' <summary>施設版で帳票を出し、本の行を返す</summary>
    Private Shared Function fncPrint(ByVal prm_prtNo As clsEnum.e_gmn_prt_no, ByVal prm_strClass As String, ByVal ParamArray prm_strCond() As String) As List(Of String)
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        key.gmn_prt_no = prm_prtNo
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Try
            Dim lst = ReportTests.fncPrintBook(key, prm_strClass, prm_strCond) : IO.File.WriteAllLines("/tmp/i22/" & prm_strClass & ".txt", lst) : Return lst
        Finally
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
    End Function

    <Fact>
    Public Sub FoodListShowsDiabeticAndKidneyTables()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hShnList1, "clsHPrintShnMasList", "1", "1", "1", "2201", "2203", "0", "9")
        Assert.Contains(lstRows, Function(s) s.Contains("試験米") AndAlso s.Contains("|表1|") AndAlso s.Contains("|別表1|"))
    End Sub

    <Fact>
    Public Sub ExchangeListPrintsKcal()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hKoukanTounyou, "clsHPrintPrintKoukanTounyou", "2201", "試験施設A", "20220110", "20220110", "2201", "試験常食", "0", "基本", "2", "予定", "False", "excel_out")
        Assert.Contains(lstRows, Function(s) s.Contains("試験米") AndAlso s.Contains("|274|"))
    End Sub

    <Fact>
    Public Sub MonthlyMenuPrintsSnackAndDinner()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hGekkanKondate_1, "clsHPrintGekkanKon_1_1", "2201", "試験施設A", "202201", "2201", "試験常食", "0", "基本", "0", "", "p_Print149_yti")
        Assert.Contains(lstRows, Function(s) s.Contains("ふかし芋"))
        lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hGekkanKondate_1, "clsHPrintGekkanKon_1_2", "2201", "試験施設A", "202201", "2201", "試験常食", "0", "基本", "0", "", "p_Print149_yti")
        Assert.Contains(lstRows, Function(s) s.Contains("卵焼き"))
    End Sub

End Class
