''' <summary>
''' 学校版の帳票とマスタ一覧表（施設版のマスタ・料理一覧も）：ホストの印刷画面から試験データ（TestData.sql の学校 20 の2020年6月の献立と、マスタ一覧表のためのコード 2101 のマスタの行）で印刷し、本に出た値を確かめる
''' </summary>
Public Class MasterJobReportTests

    ''' <summary>
    ''' prm_strCond は subSetCondition の引数を「;」で区切ったもの、prm_strExpect は本のどこかの行に出る文字列を「;」で区切ったもの
    ''' （試験米 100 g・試験牛乳 206 g を一日 50 食、6/1 の試験ごはんは残食率 10%、単価 0.4 と 0.25）
    ''' </summary>
    <Theory>
    <InlineData("clsPrintAlrCheck", "p_AlrCheck", "20;二十小学校;20;二十枝;20200601;20200602;False;1;1年", "二十枝|1年|二十小学校;　　試験米|100|g|100|　　試験米|100|g|100")>
    <InlineData("clsPrintAlrKonList_2", "p_AlrKonList2", "20;二十小学校;20;二十枝;20200601;20200602;False;1;1年", "2020年 6月 2日 火曜日;　試験牛乳||206|g|206")>
    <InlineData("clsPrintGakkouEiyouHoukoku2_3", "p_GakkouEiyouHoukoku2", "20;二十小学校;20;二十枝;20200601;20200602;3", "202001|試験米|90|100|190|95;試験週報  計|296|306|602|301")>
    <InlineData("clsPrintGakkouEiyouHoukoku2_4", "p_GakkouEiyouHoukoku2", "20;二十小学校;20;二十枝;20200601;20200602;4", "試験週報|296|306|602|301")>
    <InlineData("clsPrintGakkouEiyouHoukoku2_5", "p_GakkouEiyouHoukoku2", "20;二十小学校;20;二十枝;20200601;20200602;5", "二十小学校;Page1!50|;Page1!100")>
    <InlineData("clsPrintSesshuList_M", "p_SesshuListM", "20;二十小学校;20;二十枝;202006;jisseki;実施;no;2101;2102;1", "試験穀類|100|100|200|100;試験乳類|206|206|412|206;換　算　人|50|50|100|50")>
    <InlineData("clsPrintSesshuList_Y", "p_SesshuListY", "20;二十小学校;20;二十枝;202004;202103;jisseki;実施;no;2101;2102;1", "(0回)|(0回)|(2回)|(0回);試験穀類|200|200|100;試験乳類|412|412|206")>
    <InlineData("clsPrintShishutsuKingaku_Y", "p_ShishutsuKingaku_Y", "20;二十小学校;20;二十枝;202004;202103;0;9999", "試験主食|9150|9150|4575")>
    <InlineData("clsPrintShnKsiGraph", "p_KouseiGraph", "20;二十小学校;20;二十枝;20200601;20200602;jisseki;実施;no;1", "2020年 6月 1日 ～ 2020年 6月 2日;実施|二十枝|二十小学校")>
    <InlineData("clsPrintKonGenList", "p_KondateGenanList", "2101;試験原案;20;二十枝;202006", "2020年 6月|二十枝|試験原案;1|試験原案ごはん")>
    <InlineData("clsPrintEiyoList_M_Gen", "p_EiyouListM", "no;20;二十小学校;20;二十枝;202006;1;小学校;1", "1|試験原案ごはん;|120|430|7.3|1.1")>
    <InlineData("clsPrintSesshuList_M_Gen", "p_SesshuListM", "no;20;二十小学校;20;二十枝;202006;1;小学校;1;2101;2102;1", "原案献立|二十枝|小学校;試験穀類|120|120|120")>
    <InlineData("clsPrintEiyoHoukoku_M", "p_EiyouHoukoku_M", "20;二十小学校;20;二十枝;202006;jisseki;実施;no;1", "306|496;試験穀類|試験乳類;100|206;91.5|91.5|91.5")>
    <InlineData("clsPrintShnMasList", "p_ShnList6", "6;20;20;2101;2101;;", "20-2101-|試験ミルク粥|100;試験米|40|40;試験牛乳")>
    <InlineData("clsPrintKenshoku_1", "p_Kenshoku2", "20;二十小学校;20;二十枝;20200601;20200602", "2020年 6月 2日 火曜日|二十枝|二十小学校;試験ミルク")>
    <InlineData("clsPrintShnMasList", "p_ShnList2", "2;20;20;2001;2002;;", "20-2001-|試験米|g|1|0.4")>
    <InlineData("clsPrintShnMasList", "p_ShnList3", "3;20;20;2001;2002;;", "20-2002-|試験牛乳|その他|2101|試験週報|2102|試験乳類|20|試験主食")>
    <InlineData("clsPrintShnMasList", "p_ShnList5", "5;20;20;2001;2002;;", "20-2001-|試験米;20-2002-|試験牛乳")>
    <InlineData("clsPrintRyoMasList1", "p_RyoList", "1;21;21;1;1;2101;2101", "-試験主食||2101||試験ごはん")>
    <InlineData("clsPrintRyoMasList2", "p_RyouriShousai", "2;21;21;1;1;2101;2101", "No = 2101|試験ごはん;20-2001-|試験米|100.00|g|試験切り")>
    <InlineData("clsPrintRyoMasList3", "p_RyouriRecipe", "3;21;21;1;1;2101;2101", "20-2001-|試験米|100.00|試験切り|試験炊飯")>
    <InlineData("clsPrintMasList", "p_Sisetu", "2020", "20|二十小学校|二十小")>
    <InlineData("clsPrintMasList", "p_Gyousha", "2020", "2101|試験米店|米店|03-2100-0001")>
    <InlineData("clsPrintMasList", "p_Sanchi", "2020", "2101|試験産地|試産")>
    <InlineData("clsPrintMasList", "p_Kirikata", "2020", "2101|試験切り")>
    <InlineData("clsPrintMasList", "p_KozukeTani", "2020", "2101|試験袋")>
    <InlineData("clsPrintMasList", "p_ShokuhinGun", "2020", "1|穀類")>
    <InlineData("clsPrintMasList", "p_Holiday", "2020", "2020年度;2101|試験夏休み|2020/07/20|2020/08/31")>
    <InlineData("clsPrintMasList", "p_ShouBunrui", "2020", "2101|試験週報|30.00|5.00")>
    <InlineData("clsPrintMasList", "p_KisoShnList", "2020", "2101|試験穀類")>
    <InlineData("clsPrintMasList", "p_ShiharaiBunrui", "2020", "20|試験主食")>
    <InlineData("clsPrintMasList", "p_System", "2020", "10|8|;A4|100;基本")>
    <InlineData("clsPrintMasList", "p_Kijun", "2020", "試験甲|試験乙;|2525|kcal|kcal")>
    Public Sub ReportPrintsTheFiguresOfTheTestData(ByVal prm_strClass As String, ByVal prm_strPrtNo As String, ByVal prm_strCond As String, ByVal prm_strExpect As String)
        ' Each InlineData row runs once. prm_strCond is the ";"-separated condition list and
        ' prm_strExpect lists row fragments that must appear somewhere in the book. The figures
        ' follow from 50 meals a day. Rice costs 100 g × 50 × 0.4 = 2000 and milk 206 g × 50 ×
        ' 0.25 = 2575, together 4575 a day, so two days give the 9150 and 9,150 shown, with 4575
        ' as the per-day average. Weekly totals work the same way: 296 + 306 = 602, averaging 301.
        ' False is passed here, while the facility-version theories below pass True.
        JobReportTests.subPrintAndCheck(prm_strClass, prm_strPrtNo, prm_strCond, prm_strExpect, False)
    End Sub


    ''' <summary>
    ''' 施設版のマスタ一覧表（clsHPrintMasList）を施設版の印刷画面から出す（年度 2020、施設 20）
    ''' </summary>
    <Theory>
    <InlineData("p_hKijunchi", "二十小学校;エネルギー")>
    <InlineData("p_hGyousha", "2101|試験米店|米店|03-2100-0001")>
    <InlineData("p_hSanchi", "2101|試験産地|試産")>
    <InlineData("p_hKirikata", "2101|試験切り")>
    <InlineData("p_hAllergy", "2101|試験そば")>
    <InlineData("p_KozukeTani", "2101|試験袋")>
    <InlineData("p_hShokuhinGun", "1|穀類")>
    <InlineData("p_hHoliday", "2020年度;2101|試験夏休み|2020/07/20")>
    <InlineData("p_hShnKouseiMst", "21|試験構成群")>
    <InlineData("p_hShokusyuList", "1801|試験給食|試験")>
    <InlineData("p_hNyushosyaKbnList", "1|入所者区分1|区分1")>
    <InlineData("p_hThouriKeijouList", "2101|試験きざみ|きざみ")>
    <InlineData("p_hSippeiList", "2101|試験疾病")>
    <InlineData("p_hTokkiJikouList", "2101|試験特記")>
    <InlineData("p_hUserKanriList", "試験利用者|20|二十小|システム|レ|レ|")>
    <InlineData("p_hTouHeyaList", "22|試験棟")>
    <InlineData("p_hChouriKeitaiList", "1|試験主食")>
    <InlineData("p_hSisetuChouriShokusuuList", "二十小学校;||試験主食")>
    <InlineData("p_hSystemList", "10|8||※軽減税率対象|A4|100")>
    Public Sub FacilityMasterListPrintsTheRowsOfTheTestData(ByVal prm_strPrtNo As String, ByVal prm_strExpect As String)
        ' Only the report number varies. The condition is always year 2020, facility 20 and its
        ' name, passed with True.
        JobReportTests.subPrintAndCheck("clsHPrintMasList", prm_strPrtNo, "2020;20;二十小学校", prm_strExpect, True)
    End Sub

    ''' <summary>
    ''' 施設版の料理一覧表（料理 21-1-2101）を施設版の印刷画面から出す
    ''' </summary>
    <Theory>
    <InlineData("clsHPrintRyoMasList1", "p_hRyoList", "1", "-試験主食|||2101||試験ごはん")>
    <InlineData("clsHPrintRyoMasList2", "p_hRyouriShousai", "2", "No = 2101|試験ごはん;20-2001-|　試験米|100.00|試験切り")>
    <InlineData("clsHPrintRyoMasList3", "p_hRyouriRecipe", "3", "20-2001-|　試験米|100.00|試験切り|試験炊飯")>
    Public Sub FacilityDishListPrintsTheDishOfTheTestData(ByVal prm_strClass As String, ByVal prm_strPrtNo As String, ByVal prm_strYousiki As String, ByVal prm_strExpect As String)
        ' The layout number is prefixed to a fixed condition. For example "2" becomes
        ' "2;21;21;1;1;2101;2101", the same shape as the school-version dish-list rows, but passed
        ' with True.
        JobReportTests.subPrintAndCheck(prm_strClass, prm_strPrtNo, prm_strYousiki & ";21;21;1;1;2101;2101", prm_strExpect, True)
    End Sub

    ''' <summary>
    ''' 配列の条件（学校・枝番の一覧）を取る帳票：起動がカンマ区切りを配列にして渡す
    ''' </summary>
    <Theory>
    <InlineData("clsPrintHaifuKon_1", "p_HaifuKondate1", "20;二十小学校;20;二十枝;202006;1,2,3;False;False;False;False;False", "試験ごはん")>
    <InlineData("clsPrintHaifuKon_2", "p_HaifuKondate2", "20;二十小学校;20;二十枝;202006;1,2,3;False;False;False;False;False", "試験ごはん")>
    <InlineData("clsPrintHaifuKon_3", "p_HaifuKondate3", "20;二十小学校;20;二十枝;202006;1,2,3;False;False;False;False;False", "試験ごはん")>
    <InlineData("clsPrintHacchu_1", "p_Hacchuu1", "20;20;20200601;20200602;0;9999;False;False;False", "6/1(月)|試験米|||5000|g|6/1")>
    <InlineData("clsPrintHacchu_2", "p_Hacchuu2", "20;20;20200601;20200602;0;9999;False;False;False", "6/1(月)|試験米|||5000|g|5000|g|6/1")>
    <InlineData("clsPrintGyoHacchuList", "p_GyoHacchuuList", "20;20;20200601;0;9999;0", "米店|試験米|5000|g|0.4")>
    <InlineData("clsPrintShnKenshuu_1", "p_ShnKenshuu1", "20;20;20200601;20200602;0;9999;False;False;0;0", "6/1(月)|米店|試験米|5000|g")>
    <InlineData("clsPrintShnKenshuu_2", "p_ShnKenshuu2", "20;20;20200601;20200602;0;9999;False;False;0;0", "6/1(月)|6/1|試験米|5000|g")>
    <InlineData("clsPrintGyoShiharai", "p_GyoShiharai", "20;二十小学校;20;20200601;20200630;0;9999;jisseki;False", "月|試験米|5000|g|0.4|2000;合計金額|9,150")>
    Public Sub ArrayConditionReportPrintsTheFiguresOfTheTestData(ByVal prm_strClass As String, ByVal prm_strPrtNo As String, ByVal prm_strCond As String, ByVal prm_strExpect As String)
        ' This delegates to the school-version theory, so the check and the False flag are the
        ' same. The comma list "1,2,3" stays one field of the ";"-split condition. The order
        ' quantities follow the same data: 100 g × 50 meals = 5000 g of rice.
        ReportPrintsTheFiguresOfTheTestData(prm_strClass, prm_strPrtNo, prm_strCond, prm_strExpect)
    End Sub

End Class
