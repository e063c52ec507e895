''' <summary>
''' 施設版の帳票一つに一つ：施設版のホストの印刷画面から試験データ（TestData.sql の施設版の帳票の二つのブロック：施設 2201・2202 の2022年1月の献立と、それに足りない行）で印刷し、本に出た値を確かめる
''' </summary>
Public Class FacilityJobReportTests

    ''' <summary>
    ''' prm_strCond は subSetCondition の引数を「;」で区切ったもの、prm_strExpect は本のどこかの行に出る文字列を「;」で区切ったもの。
    ''' 値の出所：米 80 g（342 kcal/100 g）＝274、芋 50 g（100）＝50、卵 50 g（150）＝75 kcal → 1/10 は 399、1/11 は 274（月計は日の値の和 673）。施設 4201 の栄養素等摂取割合は一人分量 12.5 g の卵を端数のまま足す：米 80 g・卵 12.5 g で炭水化物 84.1%、脂質 6.5%。
    ''' 単価 米・芋 1 円/g、卵 2 円/g → 1/10 の一人分 230 円、納品 米 1200 g×2 日、芋 750 g、卵 750 g×2 円 → 計 4650 円。
    ''' 食数 1/10 朝 区分1 12・区分2 3 ＝ 15（米 80 g×15 ＝ 1200 g）。試験茶 100 g×3 円 ＝ 300 円、税 10% 30 円。
    ''' 穀類（食品構成 2050）は米 80 g/日、基準 200 g → 40%。食品構成割当の穀類 200 g（350 kcal/100 g）＝700 kcal は基準 1800 の 38.9%。所要量は施設 2202 の年齢区分 13 の 2050 kcal、在庫は米 500 g×1 円、料理 2050 と基本献立 2050 の 1 番は米 40 g ＝ 137 kcal（1800 の 7.6%）、たんぱく質 2.4 g（65 の 3.7%）。
    ''' </summary>
    <Theory>
    <InlineData("clsHPrintAlrKonList_1", "p_hAlrKonList_1", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本", "1/10|月|朝|ごはん|;||夕|卵焼き|○")>
    <InlineData("clsHPrintAlrKonList_2", "p_hAlrKonList_2", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本;False", "夕|【卵焼き】;|　試験卵||||50|○")>
    <InlineData("clsHPrintEiyoList_M", "p_hEiyouListM", "2201;試験施設A;202201;2201;試験常食;0;基本;yotei;予定", "10|月|180|399|;11|火|80|274|")>
    <InlineData("clsHPrintEiyoList_Y", "p_hEiyouListY", "2201;試験施設A;202201;202201;2201;試験常食;0;基本;yotei;予定", "1|2|260|673|")>
    <InlineData("clsHPrintEiyouNippou", "p_hEiyouNippou", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本;yotei;予定;False", "　試験卵|50|75|;Page1!180|399")>
    <InlineData("clsHPrintEiyouSuitou", "p_hEiyouSuitou", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本;yotei;予定;2050;試験構成", "穀類|160|80|200|-120|40")>
    <InlineData("clsHPrintEiyouSuitou", "p_hEiyouSuitou", "4201;試験施設42;20420110;20420110;4201;試験食;0;基本;yotei;予定;4201;試験構成", "試験四二構成|92.5|;Page1!0|84.1|6.5|0|0")>
    <InlineData("clsHPrintGekkanKon_2", "p_hGekkanKondate_2", "2201;試験施設A;202201;2201;試験常食;0;基本;1;朝;p_Print3_yti", "10日;ごはん")>
    <InlineData("clsHPrintGyoShiharaiKei_Y", "p_hGyoShiharaiKei_Y", "2201;試験グループ;2201;試験業者;202007;202007;excel_out", "2201|試験業者|330|330;10% 対象(税抜)|300|300")>
    <InlineData("clsHPrintHacchuu_1", "p_hHacchuu1", "2201;試験グループ;20220110;20220111;2201;False;25341", "1/10(月)|900|試験米||||1200|g|1/10")>
    <InlineData("clsHPrintHacchuu_2", "p_hHacchuu2", "2201;試験グループ;20220110;20220111;2201;False;25342", "施設A|施設B;1/10(月)|900|試験米||||1200|g|1200|g|1/10")>
    <InlineData("clsHPrintHacchuuList", "p_hGyoHacchuuList", "2201;試験グループ;20220110;20220111;2201;試験業者;excel_out", "|試験米||2400|g|0|1/10|")>
    <InlineData("clsHPrintHachuShnKenshu", "p_hShnKenshuu3", "2201;試験グループ;20220110;20220111;2201;試験業者", "1/10(月)|1/10|試験米|||1200|g")>
    <InlineData("clsHPrintJisshiKon_1", "p_hJisshiKondate_1", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本;False;excel_out;False", " 1月10日(月曜日)| 1月11日(火曜日);　試験卵|50")>
    <InlineData("clsHPrintJisshiKon_2", "p_hJisshiKondate_2", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本;False;excel_out;False", "Page2!　試験米|80;Page1!　試験卵|50")>
    <InlineData("clsHPrintKihonKon_1", "p_hKihonKondate_1", "2050;1;1;2201;試験常食;False", "献立番号1;【試験粥】;　試験米|40.00g|40")>
    <InlineData("clsHPrintKihonKon_2", "p_hKihonKondate_2", "2050;1;1;2201;試験常食;False", "試験原案;　試験米|40.00g|40")>
    <InlineData("clsHPrintKonGenka", "p_hKonGenkaCalc", "2201;試験施設A;2201;試験常食;0;基本;20220110;20220111;yotei;予定;excel_out", "1/10|80|50|100|230;総計|80|50|80|0|100|0|0|310")>
    <InlineData("clsHPrintKonList", "p_hKondateList", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本;yotei;予定", "夕|卵焼き||50|75|;      小      計||180|399|")>
    <InlineData("clsHPrintKyusyokuZairyoavg", "p_hKyushokuZairyoAvg", "2201;試験施設A;2201;試験常食;0;基本;20220110;20220111;2;予定", "1/10(月)|80|0|80|0|40")>
    <InlineData("clsHPrintKyusyokuZairyouhi", "p_hKyushokuZairyoKei", "2201;試験施設A;2201;試験常食;0;基本;20220110;20220111;2;予定", "1/10(月)|3450|0|3450|0|3450;総計|4650")>
    <InlineData("clsHPrintKyuushokuNisshi", "p_hKyuushokuNisshi", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本;yotei;予定", "夕|卵焼き|;入所者区分1|12|12|")>
    <InlineData("clsHPrintMasList", "p_hShokusyuList", "2022;2201;試験施設A", "2201|試験常食|常食|")>
    <InlineData("clsHPrintMasList", "p_hSisetuInfo", "2022;2201;試験施設A", "|試験施設A|施設A|||グループ2201|")>
    <InlineData("clsHPrintNenreibetuSessyuAvg_2", "p_hNenreibetuSessyuAvg_2", "2202;試験施設B;2201;試験常食;0;1;excel_out", "|2|男|0|2,050|")>
    <InlineData("clsHPrintPFCGraph_Gen", "p_hPfcGraph", "2201;試験施設A;2050;1;1;2201;試験常食;0;基本;genan;原案", "エネルギー|kcal|1800|||137|||7.6;たんぱく質|g|65.0|||2.4|||3.7")>
    <InlineData("clsHPrintRyoMasList1", "p_hRyoList", "1;2050;2050;1;1;2050;2050", "試験主食-試験粥類|||2050||試験粥|137")>
    <InlineData("clsHPrintRyoMasList2", "p_hRyouriShousai", "1;2050;2050;1;1;2050;2050", "|01-2201-0|　試験米|40.00|")>
    <InlineData("clsHPrintRyoMasList3", "p_hRyouriRecipe", "1;2050;2050;1;1;2050;2050", "No = 2050|試験粥|;01-2201-0|　試験米|40.00|")>
    <InlineData("clsHPrintSesshuList_M", "p_hSesshuListM", "2201;試験施設A;202201;2201;試験常食;0;基本;yotei;予定;2050;試験構成", "穀類|80|80|80|200|40")>
    <InlineData("clsHPrintShiyouShuukei", "p_hUseShnSum", "2201;試験施設A;2201;試験常食;0;基本;20220110;20220111;yotei;予定;excel_out", "01-2202-0|試験卵||750|750||2|1500;合　　計|4650")>
    <InlineData("clsHPrintShnKenshuu_1", "p_hShnKenshuu1", "2201;試験グループ;20220110;20220111;2201;False;25361", "900|1/10(月)||試験米||||1200|g")>
    <InlineData("clsHPrintShnKenshuu_2", "p_hShnKenshuu2", "2201;試験グループ;20220110;20220111;2201;False;25362", "1/10(月)|900|1/10|試験米||||1200|g")>
    <InlineData("clsHPrintShnKsiEiyoList", "p_hShnKouseiEiyoka", "2201;試験施設A;2201;試験常食;2050;試験構成;0;excel_out", "穀類|350")>
    <InlineData("clsHPrintShnKsiGraph", "p_hKouseiGraph", "2201;試験施設A;20220110;20220111;2201;試験常食;0;基本;yotei;予定;2050;試験構成", "予定|試験常食|基本|試験構成")>
    <InlineData("clsHPrintShnKsiGraph_Gen", "p_hKouseiGraph", "2201;試験施設A;2050;1;1;2201;試験常食;0;基本;genan;原案;2050;試験構成", "原案|試験常食|基本|試験構成")>
    <InlineData("clsHPrintShnKsiList", "p_hShnKouseiList", "2201;試験施設A;2201;試験常食;2050;試験構成;0;excel_out", "穀類|200.00|700;充　足　率||38.9")>
    <InlineData("clsHPrintTanaorosiList", "p_hTanaorosiList", "2201;試験グループ;20200701;20200731;excel_out", "試験米|g||500|g|500|")>
    Public Sub ReportPrintsTheFiguresOfTheTestData(ByVal prm_strClass As String, ByVal prm_strPrtNo As String, ByVal prm_strCond As String, ByVal prm_strExpect As String)
        ' Each case differs only in the report class, the screen print number, the condition
        ' string and the expected text, and the final True is the one argument this theory adds to
        ' the shared check. For example, the monthly list row for 1/10 shows 180 g (rice 80 +
        ' potato 50 + egg 50) and the row for 1/11 shows 80 g of rice only. The cost report's
        ' grand total of 310 yen is the 230 yen of 1/10 plus 80 g of rice at 1 yen on 1/11, and
        ' the material cost of 3450 yen on 1/10 is 1200 + 750 + 750 × 2.
        JobReportTests.subPrintAndCheck(prm_strClass, prm_strPrtNo, prm_strCond, prm_strExpect, True)
    End Sub

    ''' <summary>棟と部屋を指定した測定一覧・体重推移は、棟が同じでも部屋が違う入所者を出さない（試験一郎は 22 棟 1 号室）</summary>
    <Fact>
    Public Sub RoomConditionLeavesOutResidentsOfOtherRooms()
        ' A fresh key comes from the host for this test, and its print number is set again before
        ' each of the two prints below because both prints share this key.
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' Called before any report is printed, as in every test of these files.
        ReportTests.subLoadData()
        ' The package kind is shared global state, so its value is saved here and put back in
        ' Finally even when an assertion throws; otherwise later tests would still run as the
        ' facility edition.
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        ' Switches to the facility edition so that the host takes its facility print path.
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Try
            key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hTukibetuSokutei
            ' The fields are facility, facility name, month range, ward 22, room 2 and resident
            ' 2201. The list-condition theory uses the same fields with room 1 and prints 60.5 and
            ' 59 for this resident, so room 2 is the only reason the book is empty here.
            Dim lstRows = ReportTests.fncPrintBook(key, "clsHPrintSokuteiList", "2201;試験施設A;202201;202212;22;2;2201;0;excel_out".Split(";"c))
            ' When a report has nothing to print, the book comes back as one row holding the MSG:
            ' prefix and the no-data text, not as an empty list.
            Assert.Equal({"MSG:該当するデータがありません。"}, lstRows)
            key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hTaijuuSuiiGraph
            ' The graph takes the same ward, room and resident fields as the list, so with room 2
            ' it must refuse in the same way.
            lstRows = ReportTests.fncPrintBook(key, "clsHPrintTaijuuGraph", "2201;試験施設A;202201;202212;22;2;2201;40;80".Split(";"c))
            Assert.Equal({"MSG:該当するデータがありません。"}, lstRows)
        Finally
            ' Restored whatever the outcome.
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
    End Sub

    ''' <summary>入所者一覧表は選ばれた入所者だけを出す（試験一郎・試験花子は同じ 22 棟 1 号室、選ぶのは試験花子だけ）</summary>
    <Fact>
    Public Sub ResidentListPrintsOnlyTheSelectedResidents()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Try
            key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hNyushosyaList
            ' The last field before excel_out selects the residents. Here it is 2202 only, while
            ' the list-condition theory passes 2201,2202 and prints 2201's row. Both residents
            ' share a ward and room, so only this field can leave 2201 out.
            Dim lstRows = ReportTests.fncPrintBook(key, "clsHPrintNyushosha", "2201;試験施設A;20220110;22;1;2202;excel_out".Split(";"c))
            ' Both directions are checked, so the test fails if the report prints everyone or no
            ' one.
            Assert.Contains(lstRows, Function(s) s.Contains("【ID2202】"))
            Assert.DoesNotContain(lstRows, Function(s) s.Contains("【ID2201】"))
        Finally
            ' Restored even when an assertion fails.
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
    End Sub

    ''' <summary>配列の条件（カンマ区切り）を起動が配列にして渡す帳票。
    ''' 区分1 12×80 g ＝ 960、区分2 3×80 g ＝ 240。試験一郎 165 cm・60.5 kg → BMI 22.2、体重は 1 月 60.5・2 月 59（増減率は始めの体重に対して (59 − 60.5) ÷ 60.5 ＝ -2.48%）。</summary>
    <Theory>
    <InlineData("clsHPrintChouriShiji_2", "p_hChouriShiji_2", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1,2,3,5;False", "12|3|0|0|0|15;　試験米|80|ｇ|1200|")>
    <InlineData("clsHPrintHaishoku", "p_hHaishokuList", "2201;試験施設A;0;基本;20220110;20220110;1,2,3,5", "配食数|2|")>
    <InlineData("clsHPrintHaishoku", "p_hHaishokuList", "2701;試験施設27;0;基本;20270104;20270104;1", "!試験常食|1|1")>
    <InlineData("clsHPrintHaizen", "p_hHaizenList", "2201;試験施設A;0;基本;20220110;20220110;1,2,3,5;22;1;excel_out", "!試験棟|101号|試験一郎|試験常食|")>
    <InlineData("clsHPrintKasanShuukei", "p_hKasanHikasanKei", "2201;試験施設A;20220101;20220131;22;1;2201,2202;False;excel_out", "試験一郎|ID2201|試験棟|101号|")>
    <InlineData("clsHPrintKondate", "p_hKondate", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1,2,3,5;yotei;予定;False", "【ごはん】|【卵焼き】;　試験米|80|　試験卵|50")>
    <InlineData("clsHPrintKojinShokureki", "p_hKojinShokureki", "2201;試験施設A;20220101;20220131;22;1;2201;excel_out", "ID2201|試験一郎|男性|165.0|60.5|22.2|")>
    <InlineData("clsHPrintNyushosha", "p_hNyushosyaList", "2201;試験施設A;20220110;22;1;2201,2202;excel_out", "【ID2201】|昭和25年 4月 1日生|;ｼｹﾝｲﾁﾛｳ|試験常食|入|")>
    <InlineData("clsHPrintRyoChouriSiji", "p_hRyoChouriShiji", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1,2,3,5;False;1;excel_out", "　試験米|80|1200||960|240|")>
    <InlineData("clsHPrintRyoShokusuuList_1", "p_hRyobetuShokusuuList1", "2201;試験施設A;2201;試験常食;20220110;1,2,3,5;朝,おやつ,昼,夕;0;1;入所者区分1;p_hRyobetuShokusuuList1;excel_out", "Page1!12|食;朝|基|ごはん")>
    <InlineData("clsHPrintRyoShokusuuList_3", "p_hRyobetuShokusuuList3", "2201;試験施設A;2201;試験常食;202201;1,2,3,5;朝,おやつ,昼,夕;0;1;入所者区分1;p_hRyobetuShokusuuList3;excel_out", "ごはん|10|10|20")>
    <InlineData("clsHPrintSelMenu", "p_hSelMenu", "2201;試験施設A;20220110;20220116;2201;試験常食;0;基本;1,2,3,5;朝,おやつ,昼,夕", "Page1!2022年 1月10日;Page1!ごはん")>
    <InlineData("clsHPrintShikomi", "p_hShikomi", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1;False", "朝|【ごはん】|;　試験米|1200||80|80g|1200|")>
    <InlineData("clsHPrintShikomi2", "p_hShikomi2", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1;False;仕込;excel_out;False", "|朝食|15食|;ごはん|0食|15食")>
    <InlineData("clsHPrintShikomi3", "p_hShikomi3", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1;False;仕込;excel_out;True", "|朝食|15食|;ごはん|15食;　試験米|||80|1.2|")>
    <InlineData("clsHPrintShikomi2", "p_hShikomi2", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1,2,3,5;False;仕込;excel_out;False", "|朝食|15食|;　試験米|||0|0||80|1.2")>
    <InlineData("clsHPrintShikomi3", "p_hShikomi3", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1;False;仕込;excel_out;False", "|朝食|15食|;ごはん|15食;　試験米|||80|1.2|")>
    <InlineData("clsHPrintShuukanKon", "p_hShuukanKondate", "2201;試験施設A;20220110;2201;試験常食;1,2,3,5;0;True", "朝|基本|ごはん;夕|基本|卵焼き")>
    <InlineData("clsHPrintSokuteiList", "p_hTukibetuSokutei", "2201;試験施設A;202201;202212;22;1;2201;0;excel_out", "試験一郎|ID2201|試験棟|101号|60.5|59")>
    <InlineData("clsHPrintTaijuuGraph", "p_hTaijuuSuiiGraph", "2201;試験施設A;202201;202212;22;1;2201;40;80", "2022/01/05|2022/02/05|;Page1!60.5|59;Page1!-2.48％")>
    <InlineData("clsHPrintKenshoku", "p_hKenshoku", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1,2,3,5;朝,おやつ,昼,夕", "Page1!朝;Page1!卵焼き")>
    <InlineData("clsHPrintKenshoku2", "p_hKenshoku_2", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1,2,3,5;朝,おやつ,昼,夕", "朝| 1月10日;Page1!卵焼き")>
    <InlineData("clsHSelectMenuKei", "p_hSelectMenuKei", "2201;試験施設A;20220110;20220110;2201;試験常食;0;基本;1,2,3,5;朝,おやつ,昼,夕;excel_out", "Page1!ごはん")>
    <InlineData("clsHShokusyuKanjaList", "p_hShokusyuKanjaList", "2201;試験施設A;2201;試験常食;0;基本;20220110;20220110;1,2,3,5;excel_out", "試験常食|試験棟|101号|試験一郎|試験常食|")>
    <InlineData("clsHPrintShokusatu", "p_hShokusatu", "2201;試験施設A;20220110;2201;試験常食;1;朝;22;1;2201;1,1,1,1,1,1,1,1", "|試験棟-101号|;|試験一郎|;|試験卵|")>
    Public Sub ReportWithListConditionsPrintsTheFiguresOfTheTestData(ByVal prm_strClass As String, ByVal prm_strPrtNo As String, ByVal prm_strCond As String, ByVal prm_strExpect As String)
        ' Sends these cases through the same shared check. They differ only in that some
        ' semicolon-separated fields hold comma lists such as 1,2,3,5. Worked example for the
        ' cooking instructions: the class counts 12, 3, 0, 0 and 0 sum to 15, and 15 × 80 g of
        ' rice gives 1200. The same 1200 g appears as 1.2 in the kilogram column of the
        ' preparation sheets.
        ReportPrintsTheFiguresOfTheTestData(prm_strClass, prm_strPrtNo, prm_strCond, prm_strExpect)
    End Sub

End Class
