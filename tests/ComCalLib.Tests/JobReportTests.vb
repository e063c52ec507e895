''' <summary>
''' 帳票一つに一つ：ホストの印刷画面から試験データ（TestData.sql の学校 20 の2020年6月の献立の行）で印刷し、本に出た値を確かめる
''' </summary>
Public Class JobReportTests

    ''' <summary>
    ''' prm_strCond は subSetCondition の引数を「;」で区切ったもの、prm_strExpect は本のどこかの行に出る文字列を「;」で区切ったもの
    ''' </summary>
    <Theory>
    <InlineData("clsPrintHozonNisshi", "p_HozonNisshi", "20;二十小学校;20;二十枝;20200601;20200602", "6|1|月|試験ごはん")>
    <InlineData("clsPrintKenshoku", "p_Kenshoku1", "20;二十小学校;20;二十枝;20200601;20200602", "2020年 6月 2日 火曜日|二十枝|二十小学校;!試験ミルク")>
    <InlineData("clsPrintKyuushokuNisshi", "p_KyuushokuNisshi", "20;二十小学校;20;二十枝;20200601;20200602", "試験米||100|g|100|5000|g|5000|g||0.4|2000;4575|外税( 10%)：|0|91.5")>
    <InlineData("clsPrintZanshoku", "p_Zanshoku", "20;二十枝;20200601;20200602", "試験ごはん|5000|500|10")>
    <InlineData("clsPrintAlrKonList_1", "p_AlrKonList1", "20;二十小学校;20;二十枝;20200601;20200602;False;0;", "6/2|火|試験ごはん")>
    <InlineData("clsPrintGakkouEiyouHoukoku1", "p_GakkouEiyouHoukoku1", "20;二十小学校;20;二十枝;20200601;20200602", "試験ごはん|／|202001|試験米||100|0|100|40|10|90|322|5.5|0.8")>
    <InlineData("clsPrintSagyouKoutei", "p_SagyouKoutei", "20;二十小学校;20;二十枝;20200601;20200602;8;30", "8:30|00|9:30;!試験ごはん")>
    <InlineData("clsPrintVisualKon", "p_VisualKon", "20;二十小学校;20;二十枝;20200601;20200602", "1.試験ごはん;2.試験ミルク")>
    <InlineData("clsPrintShnMasList", "p_ShnList1", "1;20;20;2001;2002;;", "20-2001-||試験米|")>
    <InlineData("clsPrintKondate", "p_KondateYotei", "20;二十小学校;20;二十枝;20200601;20200602;jisseki;実施;no", "91.5|91.5|91.5;試験牛乳|||206|g|206;0.4|2000;!|4575;10.4|15.8")>
    <InlineData("clsPrintKondate", "p_KondateYotei", "3420;試験三四小学校;3420;三四枝;20290201;20290202;jisseki;実施;no", "試験三四ごはん")>
    <InlineData("clsPrintKonList", "p_KondateList", "20;二十小学校;20;二十枝;20200601;20200602;jisseki;実施;no;True", "小      計|306||||||||||||||||91.5;!612|183")>
    <InlineData("clsPrintEiyoList_M", "p_EiyouListM", "20;二十小学校;20;二十枝;202006;jisseki;実施;no", "1|月|試験ごはん, 試験ミルク;306|496|12.9|8.7")>
    <InlineData("clsPrintChouriTehai", "p_ChouriTehai1", "20;二十小学校;20;二十枝;20200601;20200602;False;False", "試験牛乳|206|g|10300|g;!50|50|50")>
    <InlineData("clsPrintShishutsuKingaku_M", "p_ShishutsuKingaku_M", "20;二十小学校;20;二十枝;202006;0;9999", "試験主食|4575|4575|9150|4575")>
    <InlineData("clsPrintShishutsuKingaku_M", "p_ShishutsuKingaku_M", "20;二十小学校;20;二十枝;202902;0;9999", "試験主食|2000|2000|1000")>
    <InlineData("clsPrintKyuushokuJininDaichou", "p_KyuushokuJininDaichou", "20;二十小学校;20;二十枝;202006;jisseki;実施", "1年|50|50|100")>
    <InlineData("clsPrintEiyoList_Y", "p_EiyouListY", "20;二十小学校;20;二十枝;202004;202103;jisseki;実施;no", "!6|2|612")>
    <InlineData("clsPrintPFCGraph", "p_PfcGraph", "20;二十小学校;20;二十枝;20200601;20200602;jisseki;実施;no", "エネルギー|kcal|650|||496|||76.3;たんぱく質|g|25.0|||12.9|||51.6")>
    <InlineData("clsPrintGakkouEiyouHoukoku2_1", "p_GakkouEiyouHoukoku2", "20;二十小学校;20;二十枝;20200601;20200602;1", "0|0|0|0|650|478|73.5")>
    <InlineData("clsPrintGekkanKon", "p_GekkanKondate", "20;二十小学校;20;二十枝;202006;False", "予定献立|二十小学校;1日|2日;試験ミルク|試験ミルク")>
    <InlineData("clsPrintGekkanKon_Gen", "p_GekkanKondate", "4;試験八校;8;試験八枝;203006;21;試験区分;2;False", "原案献立|試験八校;3日|4日;試験八めし|試験八粥;ｴﾈﾙｷﾞｰ|716|kcal|ｴﾈﾙｷﾞｰ|358|kcal")>  '原案の試験米 100 g・50 g × 358 kcal/100 g × 換算率 2
    <InlineData("clsPrintShuukanKon", "p_ShuukanKondate", "20;二十小学校;20;二十枝;20200601;20200602", "1日 (月)|2日 (火);    試験牛乳|206g|206|    試験牛乳|206g|206")>
    <InlineData("clsPrintKonPlanList", "p_KondatePlanList", "20;二十小学校;20;二十枝;202006", "1|月|試験ごはん|試験ミルク;2|火|試験ごはん|試験ミルク")>
    <InlineData("clsPrintEiyoHoukoku_M", "p_EiyouHoukoku_M", "20;二十小学校;20;二十枝;202006;jisseki;実施;no;1", "ｴﾈﾙｷﾞｰ|たんぱく質;!306|496|12.9;!100|206")>
    <InlineData("clsPrintShnKsiEiyoList", "p_KouseiEiyouList", "20;二十小学校;20;二十枝;20200601;20200602;jisseki;実施;no;0;9999;0", "!試験穀類|100;!試験乳類|206")>
    <InlineData("clsPrintSesshuList_M", "p_SesshuListM", "20;二十小学校;20;二十枝;202006;jisseki;実施;no;0;9999;0", "試験穀類|100|100|200|100|80|125")>
    <InlineData("clsPrintSesshuList_M", "p_SesshuListM", "20;二十小学校;20;二十枝;202902;jisseki;実施;no;0;9999;0", "試験穀類|100|100|50")>
    <InlineData("clsPrintShnKsiGraph", "p_KouseiGraph", "20;二十小学校;20;二十枝;20200601;20200602;jisseki;実施;no;0", "食品構成グラフ;実施|二十枝|二十小学校")>
    Public Sub ReportPrintsTheFiguresOfTheTestData(ByVal prm_strClass As String, ByVal prm_strPrtNo As String, ByVal prm_strCond As String, ByVal prm_strExpect As String)
        ' Passing False prints as the school edition.
        subPrintAndCheck(prm_strClass, prm_strPrtNo, prm_strCond, prm_strExpect, False)
    End Sub

    ''' <summary>
    ''' 帳票を印刷して（prm_blnSisetsu なら施設版で）本の行に期待の文字列があることを確かめる
    ''' </summary>
    Friend Shared Sub subPrintAndCheck(ByVal prm_strClass As String, ByVal prm_strPrtNo As String, ByVal prm_strCond As String, ByVal prm_strExpect As String, ByVal prm_blnSisetsu As Boolean)
        ' A fresh key and reloaded data for each case, so one report cannot affect the next.
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        ' The name in prm_strPrtNo must match a member of e_gmn_prt_no exactly; Enum.Parse throws
        ' otherwise.
        key.gmn_prt_no = CType([Enum].Parse(GetType(clsEnum.e_gmn_prt_no), prm_strPrtNo), clsEnum.e_gmn_prt_no)
        key.kon_gen_no = 2101   '献立原案の帳票はキーの原案番号を読む（試験の原案）
        ' The current edition is kept so that Finally can put back whatever was set before.
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        '学校版・施設版のホストはそれぞれの商品種別で動く
        clsShard.pub_PkgInfo.pkg_shohin_kind = If(prm_blnSisetsu, clsEnum.e_shohin_kind.sisetsu, clsEnum.e_shohin_kind.school)
        Dim lstRows As List(Of String)
        Try
            ' The condition is split on ; without dropping empty fields, so 1;20;20;2001;2002;;
            ' passes seven arguments, the last two empty.
            lstRows = ReportTests.fncPrintBook(key, prm_strClass, prm_strCond.Split(";"c))
        Finally
            ' Restored in Finally so a print that throws cannot leave later tests in the other
            ' edition.
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
        ' Any row that starts with ERR: or MSG: fails the case, even when the expected text is
        ' also present.
        Assert.DoesNotContain(lstRows, Function(s) s.StartsWith("ERR:") OrElse s.StartsWith("MSG:"))
        ' Empty pieces are dropped, and each piece only has to appear inside some row, so
        ' different pieces may match different rows; nothing in a piece is special, and | or a
        ' leading ! must occur in the row text exactly as written.
        For Each strExpect As String In prm_strExpect.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Contains(lstRows, Function(s) s.Contains(strExpect))
        Next
    End Sub

End Class
