''' <summary>
''' 施設版の帳票（clsHPrint*）を施設版のホストの印刷画面から出すテスト（データは TestData.sql の施設 2201・2202、2022年1月の献立）
''' </summary>
Public Class FacilityReportTests

    ''' <summary>施設版で帳票を出し、本の行を返す</summary>
    Private Shared Function fncPrint(ByVal prm_prtNo As clsEnum.e_gmn_prt_no, ByVal prm_strClass As String, ByVal ParamArray prm_strCond() As String) As List(Of String)
        ' Every condition arrives as a separate string through ParamArray, so a report's fields
        ' are listed in order without a joined string.
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        key.gmn_prt_no = prm_prtNo
        ' The package kind is global, so it is saved before switching to the facility edition and
        ' restored in Finally.
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Try
            ' The Finally block still runs after this Return, so the kind is back to its old value
            ' before the caller sees the rows.
            Return ReportTests.fncPrintBook(key, prm_strClass, prm_strCond)
        Finally
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
        End Try
    End Function

    ''' <summary>
    ''' Checks that a single row for the test rice carries both the 表1 and the 別表1 columns.
    ''' </summary>
    <Fact>
    Public Sub FoodListShowsDiabeticAndKidneyTables()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hShnList1, "clsHPrintShnMasList", "1", "1", "1", "2201", "2203", "0", "9")
        Assert.Contains(lstRows, Function(s) s.Contains("試験米") AndAlso s.Contains("|表1|") AndAlso s.Contains("|別表1|"))
    End Sub

    <Fact>
    Public Sub ExchangeListPrintsKcal()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hKoukanTounyou, "clsHPrintPrintKoukanTounyou", "2201", "試験施設A", "20220110", "20220110", "2201", "試験常食", "0", "基本", "2", "予定", "False", "excel_out")
        ' 274 is rice 80 g at 342 kcal per 100 g, rounded: 80 × 3.42 = 273.6.
        Assert.Contains(lstRows, Function(s) s.Contains("試験米") AndAlso s.Contains("|274|"))
    End Sub

    <Fact>
    Public Sub MonthlyMenuPrintsSnackAndDinner()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hGekkanKondate_1, "clsHPrintGekkanKon_1_1", "2201", "試験施設A", "202201", "2201", "試験常食", "0", "基本", "0", "", "p_Print3_yti")
        ' 朝・昼・夕・おやつの4枠と日計（米 274 + 卵 75 + 芋 50 kcal）、見出しは栄養価の略称3文字
        Assert.Contains("Page1!10" & vbLf & "(月)|ごはん|卵焼き|ふかし芋", lstRows)
        Assert.Contains(lstRows, Function(r) r.EndsWith("274|kcal|ｴﾈﾙ|75|kcal|ｴﾈﾙ|50|kcal"))
        ' 399 = 274 + 75 + 50, the day's total over all four slots.
        Assert.Contains(lstRows, Function(r) r.EndsWith("|399|kcal"))
        lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hGekkanKondate_1, "clsHPrintGekkanKon_1_2", "2201", "試験施設A", "202201", "2201", "試験常食", "0", "基本", "0", "", "p_Print3_yti")
        ' おやつなし：朝・昼・夕の3枠で、日計に夕食が入る
        Assert.Contains("Page1!10" & vbLf & "(月)|ごはん|卵焼き", lstRows)
        ' 349 = 274 + 75, which is 399 without the 50 kcal of the potato snack.
        Assert.Contains(lstRows, Function(r) r.EndsWith("|349|kcal"))
    End Sub

    <Fact>
    Public Sub SupplierPaymentReadsTheMainDatabase()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hGyoShiharai, "clsHPrintGyoShiharai", "2201", "試験グループ", "20220110", "20220111", "2201")
        ' Egg 750 g at 2 yen gives 1500, shown as both amount and total, followed by zero columns.
        Assert.Contains("Page1!試験卵|750|g|2|1500|1500|0|0|0|0", lstRows)
    End Sub

    ''' <summary>外税の品だけに税がかかる：外税 300 円の 10% 30 円、内税 200 円には足さず、支払計 530 円</summary>
    <Fact>
    Public Sub SupplierPaymentTaxesOnlyTheOutsideTaxRows()
        ' Facility 3430 in 2029 is a separate block of data that mixes outside-tax and inside-tax
        ' items.
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hGyoShiharai, "clsHPrintGyoShiharai", "3430", "試験三四", "20290301", "20290301", "3430")
        Assert.Contains("Page1!|消費税計||||||30|-|-|-|-||-|", lstRows)
        Assert.Contains("Page1!|支　払　小　計||||||530|-|-|-|-||-|", lstRows)
    End Sub

    <Fact>
    Public Sub OrderSheetForSeveralFacilitiesShowsFacilityQuantities()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hHacchuu2, "clsHPrintHacchuu_3", "2201", "試験グループ", "20220110", "20220111", "2201", "False", "25342")
        ' The egg's 750 g appears after four empty columns in the per-facility layout.
        Assert.Contains(lstRows, Function(s) s.Contains("試験卵||||750|g|"))
    End Sub

    <Fact>
    Public Sub OrderSheetAddsUpTheFacilitiesOfADay()
        ' 二施設が発注した日は入所者区分ごとに二施設の合計、一施設の日はその施設の量
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hHacchuu2, "clsHPrintHacchuu_3", "2731", "試験二七", "20270301", "20270302", "2731", "False", "25342")
        ' In each row the first quantity is the sum of the next two: 6 + 1.5 = 7.5 kg here, and 3
        ' + 0.5 = 3.5 kg below.
        Assert.Contains(lstRows, Function(s) s.Contains("試験二七米||||7.5|kg|6|kg|1.5|kg|"))
        Assert.Contains(lstRows, Function(s) s.Contains("試験二七米||||3.5|kg|3|kg|0.5|kg|"))
    End Sub

    <Fact>
    Public Sub MealCountDayListReadsTheCounts()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hShokusuuNikkei, "clsHPrintShokusuuNikkei", "2201", "試験施設A", "20220110", "20220111", "yotei", "予定")
        ' Class 1 eats 12 breakfasts on 1/10 under the diet 試験常食.
        Assert.Contains(lstRows, Function(s) s.Contains("試験常食|入所者区分1|12|"))
    End Sub

    <Fact>
    Public Sub MaterialCostDayListLeavesUnusedClassColumnsEmpty()
        ' 入所者区分が1つだけのとき、残りの列に区分1の値を繰り返さない
        ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' Changes the shared master table, so the Finally block below must put the rows back for
        ' later tests.
        db.fncDbExec({"DELETE FROM M_入所者区分 WHERE 入所者区分 > 1"})
        Try
            Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hKyushokuZairyoDayKei, "clsHPrintZairyouhiNikkei", "2201", "試験施設A", "2201", "試験常食", "0", "基本", "20220110", "20220110", "yotei", "予定")
            ' Egg 750 g at 2 yen gives 1500, and the remaining class columns stay 0 instead of
            ' repeating class 1's values.
            Assert.Contains(lstRows, Function(s) s.Contains("試験卵||750|1500|0|0|0|0|"))
        Finally
            ' Re-inserts classes 2 to 5, the same range that was deleted, whatever the outcome.
            db.fncDbExec({"INSERT INTO M_入所者区分 (入所者区分, 入所者区分名, 入所者区分略称, 職員フラグ) SELECT 2, '入所者区分2', '区分2', 0 UNION ALL SELECT 3, '入所者区分3', '区分3', 0 UNION ALL SELECT 4, '入所者区分4', '区分4', 0 UNION ALL SELECT 5, '入所者区分5', '区分5', 0"})
        End Try
    End Sub

    <Fact>
    Public Sub SelectedMealCountListReadsTheCounts()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hSelShokusuuList, "clsHPrintSelShokusuuList", "2201", "試験施設A", "20220110", "20220111", "2201", "試験常食", "yotei", "予定", "excel_out")
        ' Class 1's breakfast reads 12, then 0, then a total of 12.
        Assert.Contains("Page1!試験常食|入所者区分1|朝|12|0|12", lstRows)
    End Sub

    <Fact>
    Public Sub MonthlyMealCountListsReadTheCounts()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hShokusuuList_M_1, "clsHPrintShokusuuList_M_1", "2201", "試験施設A", "202201", "2201", "試験常食", "yotei", "予定")
        ' 15 = 12 + 3, breakfast for both classes together; the per-class list below shows class
        ' 1's 12 alone.
        Assert.Contains("Page1!試験常食|朝|15|0|15", lstRows)
        lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hShokusuuList_M_2, "clsHPrintShokusuuList_M_2", "2201", "試験施設A", "202201", "2201", "試験常食", "yotei", "予定")
        Assert.Contains("Page1!入所者区分1|朝|12|0|12", lstRows)
    End Sub

    <Fact>
    Public Sub AgeRequirementAverageHeadsWithTheRegistrationDate()
        ' 年齢区分1・男性の所要量が無くても、作成日は登録のある枠から取る
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hNenreibetuSessyuAvg_1, "clsHPrintNenreibetuSessyuAvg_1", "2201", "試験施設A", "2201", "試験常食", "0", "1", "excel_out")
        Assert.Contains(lstRows, Function(s) s.Contains("|作成日：2022年 1月 5日 (水)|"))
    End Sub

    ''' <summary>栄養価マスタが帳票の栄養価番号（clsEnum.e_eiyo_no）を全て持つこと</summary>

    <Fact>
    Public Sub PfcGraphNamesEveryNutrient()
        ' Worked example: 8.1 g of protein against 65.0 g is 12.46%, shown as 12.5.
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hPfcGraph, "clsHPrintPFCGraph", "2201", "試験施設A", "20220110", "20220111", "2201", "試験常食", "0", "基本", "yotei", "予定")
        Assert.Contains("Page1!たんぱく質|g|65.0|||8.1|||12.5", lstRows)
        ' A row that starts with an empty cell would be a nutrient printed without its name.
        Assert.DoesNotContain(lstRows, Function(s) s.StartsWith("Page1!||"))
    End Sub

    <Fact>
    Public Sub NutritionReportPrintsEveryNutrient()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hTokuteiEiyouHoukoku, "clsHPrintTokuteiEiyouHoukoku", "2201", "試験施設A", "20220110", "20220111", "2201", "試験常食", "0", "基本", "yotei", "予定", "22", "試験構成", "0", "", "True")
        ' 4.8 against 65.0 is 7.38%, shown as 7.4.
        Assert.Contains("Page3!65.0|||||4.8||||7.4|0|||0||0", lstRows)
    End Sub

    ''' <summary>配列の条件（カンマ区切り）を起動が受け取ること</summary>

    <Fact>
    Public Sub ResidentChangeListNamesTheAllergies()
        ' The resident classes 1,3,5 travel as one comma-separated field.
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hNyushosyaChangeList, "clsHPrintNyuushoshaChgList", "2201", "試験施設A", "1,3,5", "20220110", "0", "", "0")
        Assert.Contains(lstRows, Function(r) r.StartsWith("Page1!継続|ID2201|") AndAlso r.EndsWith("|試験卵|試験常食　試験入所|試験常食　試験変更||||"))
    End Sub

    <Fact>
    Public Sub AllergyCheckHeadsDishesByName()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_AlrCheck, "clsHPrintAlrCheck", "2201", "試験施設A", "20220110", "20220110", "0", "0", "0", "2201", "1,2,3,5")
        Assert.Contains("Page1!【ごはん】|【卵焼き】", lstRows)
    End Sub

    <Fact>
    Public Sub AllergyUseListFindsTheAllergenDish()
        ' Resident 2201 is the one the expected row marks with ●.
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hKojinAlyShnUseKon, "clsHPrintAlrShiyouKonList", "2201", "試験施設A", "20220110", "20220110", "0", "0", "0", "2201", "False")
        ' 卵アレルギーの入所者の夕食（卵焼き）に印
        Assert.Contains("Page1!夕|常食/基本|卵焼き|●", lstRows)
    End Sub

    <Fact>
    Public Sub AllergyUseListByFoodHeadsTheMenuDish()
        ' 食品別の様式：見出し【…】は献立の料理名（入所者の主食の料理ではない）
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hKojinAlyShnUseKonShn, "clsHPrintAlrShiyouKonList", "2201", "試験施設A", "20220110", "20220110", "0", "0", "0", "2201", "False")
        Assert.Contains("Page1!夕|常食/基本|【卵焼き】", lstRows)
    End Sub

    <Fact>
    Public Sub MealCountSheetPrintsTheAge()
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hKojinShokusuuKanri, "clsHPrintShokusuuKanri", "2201", "試験施設A", "202201", "0", "", "2201", "True", "excel_out")
        ' The resident born on April 1 of Showa 25 (1950) is 71 in January 2022.
        Assert.Contains(lstRows, Function(s) s.Contains("71歳"))
    End Sub

    <Fact>
    Public Sub MealCountSheetForAMonthBeforeAdmissionHasNoData()
        ' 入所前の月（2021年12月）は誰の履歴も無いので、空の表でなく「該当するデータがありません」
        Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hKojinShokusuuKanri, "clsHPrintShokusuuKanri", "2201", "試験施設A", "202112", "0", "", "2201", "True", "excel_out")
        ' Equal rather than Contains: the no-data message must be the only row.
        Assert.Equal({"MSG:該当するデータがありません。"}, lstRows)
    End Sub

    <Fact>
    Public Sub CookingInstructionsWithTwoResidentClasses()
        ' 入所者区分が2つだけのとき、区分1・2の食数を出して止まらない
        ComCalHost.modStart.fncInitKey()
        Dim db As New clsDbMain
        ' Leaves only classes 1 and 2; Finally re-inserts classes 3 to 5.
        db.fncDbExec({"DELETE FROM M_入所者区分 WHERE 入所者区分 > 2"})
        Try
            Dim lstRows = fncPrint(clsEnum.e_gmn_prt_no.p_hChouriShiji_1, "clsHPrintChouriShiji_1", "2201", "試験施設A", "20220110", "20220110", "2201", "試験常食", "0", "基本", "1", "False")
            ' 12 and 3 are the breakfast counts of classes 1 and 2.
            Assert.Contains("Page1!12|3", lstRows)
            ' 80 g of rice per meal, and 1200 = 80 × 15 meals.
            Assert.Contains("Page1!　試験米||||||||||||80|||1200|||||||||||||||", lstRows)
        Finally
            db.fncDbExec({"INSERT INTO M_入所者区分 (入所者区分, 入所者区分名, 入所者区分略称, 職員フラグ) SELECT 3, '入所者区分3', '区分3', 0 UNION ALL SELECT 4, '入所者区分4', '区分4', 0 UNION ALL SELECT 5, '入所者区分5', '区分5', 0"})
        End Try
    End Sub

    <Fact>
    Public Sub UsageSheetWithTwoTimesReadsTheSecond()
        ' 時間区分を2つ選ぶと2つ目の夕食（4食 × 卵 50 g ＝ 0.2 kg）も読む
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        Dim db As New clsDbMain
        ' Adds 4 planned dinners (time 5) on 1/10 for facility 2201; the Finally block deletes
        ' these rows again.
        db.fncDbExec({"INSERT INTO T_食数予定 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 人数, 学年番号, クラス番号, 設定区分, 性別) VALUES (2201, 5, 2201, 0, '20220110', 4, 0, 0, 1, 0)"})
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_hShikomi3
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Try
            ' The field 1,5 selects both breakfast and dinner, so the report has to read the
            ' second time in the list.
            Dim lstRows = ReportTests.fncPrintBook(key, "clsHPrintShikomi3", "2201", "試験施設A", "20220110", "20220110", "2201", "試験常食", "0", "基本", "1,5", "False", "仕込", "excel_out", "False")
            Assert.Contains("Page1!卵焼き|4食", lstRows)
            Assert.Contains(lstRows, Function(s) s.StartsWith("Page1!　試験卵|||50|0.2|"))
        Finally
            ' Restored before the inserted rows are deleted, so both clean-ups run even if an
            ' assertion fails.
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
            ' Removes only the dinner rows of facility 2201 that this test added.
            db.fncDbExec({"DELETE FROM T_食数予定 WHERE 施設番号 = 2201 AND 時間区分 = 5"})
        End Try
    End Sub

End Class
