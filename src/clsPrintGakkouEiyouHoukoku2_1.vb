''' <summary>
''' Fills one sheet of a school nutrition report for one school, branch and date range.
''' fncOvrGetDataTable fetches food rows from T_献立実績食品. subOvrDataSet walks those rows in order over
''' at most five distinct 献立日 values. For days whose fncGetJinin count is positive, it counts dishes
''' per cooking-form category (subGetBunruiCnt) and sums nutrients (subCalcEiyo) and ingredient cost
''' (subCalcKingaku). subSetItemData then writes counts, shares, nutrient standards, averages,
''' fulfilment ratios and average cost into fixed sheet cells through subDataItemSet.
''' subSetBunruiKoumoku must fill the category tables before any counting, and subGetKijunEiyoInfo
''' loads the standards just before they are written.
''' </summary>
Public Class clsPrintGakkouEiyouHoukoku2_1
    Inherits clsPrintGakkouEiyouHoukoku2

    ''' <summary>
    ''' Equals the 33 pairs in pri_BunruiCd and sizes both pri_srtBunrui and the per-category
    ''' counter array built in subOvrDataSet.
    ''' </summary>
    Private Const pri_Keitai_Cnt As Integer = 33

    ''' <summary>
    ''' Slot i holds the i-th (大, 小) pair; subSetItemData prints slots 0 to 15 in the left column
    ''' pair and 16 to 32 in the right one.
    ''' </summary>
    Private pri_srtBunrui(pri_Keitai_Cnt - 1) As srtBunruiCd
    ''' <summary>
    ''' 66 numbers read two at a time, so "1,1" is slot 0, "1,2" slot 1, and "3,10" slot 21; pairs
    ''' 3-3 and 4-1 are absent here and reach a slot only through pri_BunruiFukuCd.
    ''' </summary>
    Private Const pri_BunruiCd As String = "1,1,1,2,1,3,1,4,1,5,1,6,1,7,1,8,6,1,6,2,6,3,6,4,2,1,3,1,3,2,3,4,3,5,3,6,3,7,3,8,3,9,3,10,4,4,4,2,4,3,4,5,4,6,4,7,4,8,5,1,5,2,5,3,5,4"
    Protected Structure srtBunruiCd
        Dim intDaiBun As Integer
        Dim intSyoBun As Integer
    End Structure

    Private pri_srtBunruiFuku() As srtBunruiFukuCd
    ''' <summary>
    ''' Groups of four: a source pair, then the pair whose slot receives its count, so "3,3,3,2"
    ''' counts rows of category 3-3 in the slot holding 3-2.
    ''' </summary>
    Private Const pri_BunruiFukuCd As String = "3,3,3,2,4,1,4,2"
    Protected Structure srtBunruiFukuCd
        Dim intDaiBun As Integer
        Dim intSyoBun As Integer
        Dim intOutDaiBun As Integer
        Dim intOutSyoBun As Integer
    End Structure

    ''' <summary>
    ''' Nutrient numbers whose standards are printed; their order sets each entry's index in
    ''' pri_srtKijunEiyoInfo, so 54 lands at index 3.
    ''' </summary>
    Private pri_intKijunEiyoNoList() As Integer = New Integer() {1, 3, 7, 54, 15, 16, 18, 19, 31, 38, 39, 46, 53}
    ''' <summary>
    ''' Taken from the list length when the object is built, giving 13 standard entries.
    ''' </summary>
    Private pri_intKijunEiyoCnt As Integer = pri_intKijunEiyoNoList.Length
    ''' <summary>
    ''' Rebuilt from pri_intKijunEiyoNoList on each subGetKijunEiyoInfo call so IndexOf can map a
    ''' nutrient number to its slot.
    ''' </summary>
    Private pri_KijunEiyoNoList As ArrayList = New ArrayList
    Private pri_srtKijunEiyoInfo() As clsShard.srtEiyoka

    ''' <summary>
    ''' Sheet column numbers for header items, handed to the base-class fields in the constructor.
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 6
        date_YM = 4
        eda = 1
        todofuken = 17
        school = 11
    End Enum

    ''' <summary>
    ''' Sheet column numbers for list items; kon_cnt and jissi_kaisu_2 share column 9 but are
    ''' written on different rows.
    ''' </summary>
    Private Enum c_list_col As Integer
        kon_cnt = 9
        jissi_kaisu_1 = 4
        jissi_ritsu_1 = 5
        jissi_kaisu_2 = 9
        jissi_ritsu_2 = 10
        eiyo_kijun = 15
        eiyo_heikin = 16
        eiyo_jusoku = 17
    End Enum

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_intCol_title = c_header_col.title
        pro_intCol_date = c_header_col.date_YM
        pro_intCol_todofuken = c_header_col.todofuken
        pro_intCol_eda = c_header_col.eda
        pro_intCol_school = c_header_col.school
    End Sub

    '-- シート固有のデータテーブル取得
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim strWhere As String = ""
            Dim strSort As String = ""

            ' Base filter on school, branch and the start/end dates of the print conditions.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立実績食品", pro_srtCdtn.srtSchool.intNo, pro_srtCdtn.srtEda.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)
            ' Keeps only rows whose 個付番号 is 0.
            strWhere = strWhere & "AND (T_献立実績食品.個付番号 = 0)" & Environment.NewLine

            '複合食品区分
            If pro_srtCdtn.intYoshiki = 0 Then
                ' When intYoshiki is 0, rows with a 構成明細番号 of 2 or more are dropped; this extra
                ' condition travels in the fifth argument of fncGetTblData.
                strSort = "AND (M_複合食品.構成明細番号 is null or M_複合食品.構成明細番号 < 2)" & Environment.NewLine
            End If

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print16, "", strWhere, "", strSort)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '-- シート固有のデータセット
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim strYMD As String = ""
            Dim strOLDYMD As String = ""

            Dim intRyourichangou As Integer = 0
            Dim intOLDRyourichangou As Integer = 0

            Dim intMeiCnt As Integer = 0

            Dim intKonCnt As Integer = 0

            ' One counter per category slot, in pri_srtBunrui order; the nutrient array gets
            ' pro_intEiyoCnt + 1 elements, one more than the loops use.
            Dim intKeitaiCnt() As Integer = New Integer(pri_Keitai_Cnt - 1) {}          '-- 摂食者人数算出用領域
            Dim dblTotalEiyoka() As Double = New Double(pro_intEiyoCnt) {}              '-- 栄養価集計領域
            Dim dblKingaku As Double = 0                                                '-- 食材料費算出用領域
            Dim lngJinin As Long = 0

            '-- 給与栄養目標分類コード
            subSetBunruiKoumoku()

            ' Grouping relies on rows arriving sorted by 献立日 and then 料理番号, because changes are
            ' detected only against the previous row.
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                With prm_dt.Rows(i)

                    strYMD = .Item("献立日").ToString
                    intRyourichangou = Integer.Parse(.Item("料理番号"))

                    If Not (strYMD = strOLDYMD) Then
                        ' Stops on reaching a sixth distinct date, so only the first five dates
                        ' are read. Days with no eaters still use up one of the five but add
                        ' nothing to intKonCnt.
                        If intMeiCnt >= 5 Then Exit For
                        ' Resetting the previous dish number makes the first dish of each day
                        ' count even if it has the same 料理番号 as the last dish of the day before.
                        intOLDRyourichangou = 0
                        intMeiCnt += 1
                        ' Looked up once per date and kept in lngJinin for every row of that date.
                        lngJinin = fncGetJinin(pro_srtCdtn.srtSchool.intNo, pro_srtCdtn.srtEda.intNo, strYMD, True)
                        If lngJinin > 0 Then intKonCnt += 1
                    End If

                    ' Rows on days with zero eaters add nothing to counts, nutrients or cost.
                    If lngJinin > 0 Then
                        '-- 摂食者人数、栄養価、食材料
                        If Not (intOLDRyourichangou = intRyourichangou) Then
                            ' Counted once per run of rows sharing a 料理番号, so a dish made of
                            ' several foods adds 1, not one per food.
                            subGetBunruiCnt(prm_dt.Rows(i), intKeitaiCnt)
                        End If

                        '-- 栄養価の集計
                        Call subCalcEiyo(prm_dt.Rows(i), dblTotalEiyoka)

                        '-- 食材料費の集計
                        Call subCalcKingaku(prm_dt.Rows(i), dblKingaku)

                    End If

                    strOLDYMD = strYMD
                    intOLDRyourichangou = intRyourichangou

                    ' If the progress bar reports a stop, the sub returns without writing anything
                    ' to the sheet.
                    If Not (fncPrgrsBarCountUp()) Then Exit Sub
                End With
            Next

            '-- data set
            Call subSetItemData(intKeitaiCnt, intKonCnt, dblTotalEiyoka, dblKingaku)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Refills both category tables from the constant strings on every call; the string values are
    ''' converted implicitly to Integer.
    ''' </summary>
    Private Sub subSetBunruiKoumoku()
        Try
            Dim ary_cd() As String = Split(pri_BunruiCd, ",")

            ' Bound 32 is pri_Keitai_Cnt - 1.
            For i As Integer = 0 To 32
                pri_srtBunrui(i).intDaiBun = ary_cd(i * 2)
                pri_srtBunrui(i).intSyoBun = ary_cd(i * 2 + 1)
            Next

            ary_cd = Split(pri_BunruiFukuCd, ",")

            ' Length / 4 is a floating-point division; 8 numbers give 2, so entries 0 and 1 are
            ' built.
            For i As Integer = 0 To (ary_cd.Length / 4) - 1
                ' Grows the array one element per group while keeping earlier entries.
                ReDim Preserve pri_srtBunruiFuku(i)
                pri_srtBunruiFuku(i).intDaiBun = ary_cd(i * 4)
                pri_srtBunruiFuku(i).intSyoBun = ary_cd(i * 4 + 1)
                pri_srtBunruiFuku(i).intOutDaiBun = ary_cd(i * 4 + 2)
                pri_srtBunruiFuku(i).intOutSyoBun = ary_cd(i * 4 + 3)
            Next

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds 1 to at most one slot for the row's 調理形態大分類/小分類. Example: a 3-2 row matches slot 14
    ''' directly. A 3-3 row has no direct slot, so it is counted in slot 14 through the composite
    ''' table. A 4-1 row is counted in slot 23 (4-2). Codes found in neither table add nothing.
    ''' </summary>
    Private Sub subGetBunruiCnt(ByVal prm_dtRow As DataRow, ByRef prm_keitaiCnt() As Integer)
        Try
            Dim bolFuku As Boolean

            '-- 分類ごとの摂食者数
            '-- 基本分類
            For i As Integer = 0 To 32
                bolFuku = False

                ' A direct match on the slot's own pair counts the row there.
                If pri_srtBunrui(i).intDaiBun = Integer.Parse(prm_dtRow("調理形態大分類")) And _
                   pri_srtBunrui(i).intSyoBun = Integer.Parse(prm_dtRow("調理形態小分類")) Then
                    prm_keitaiCnt(i) += 1
                    bolFuku = True
                End If

                '-- 複合分類
                For j As Integer = 0 To pri_srtBunruiFuku.Length - 1
                    ' Composite entries whose output pair is this slot count rows carrying the
                    ' entry's source pair into this slot.
                    If pri_srtBunruiFuku(j).intOutDaiBun = pri_srtBunrui(i).intDaiBun And _
                       pri_srtBunruiFuku(j).intOutSyoBun = pri_srtBunrui(i).intSyoBun Then
                        If pri_srtBunruiFuku(j).intDaiBun = Integer.Parse(prm_dtRow("調理形態大分類")) And _
                           pri_srtBunruiFuku(j).intSyoBun = Integer.Parse(prm_dtRow("調理形態小分類")) Then
                            prm_keitaiCnt(i) += 1
                        End If
                    End If
                Next

                ' Ends the scan at the first direct match; rows with only a composite match scan
                ' all 33 slots.
                If bolFuku Then Exit For
            Next


        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '-- 栄養価の集計
    Private Sub subCalcEiyo(ByVal prm_dtRow As DataRow, ByRef prm_TotalEiyo As Double())

        Dim dblEiyo() As Double
        Dim dblBunryou As Double
        Dim dblUseG As Double
        Dim dblZan As Double

        Try
            ' 個付 rows use the per-piece portion weight; others use 一人分量g1.
            If prm_dtRow("個付フラグ") = True Then
                dblBunryou = CDbl(prm_dtRow("個付一人分量g"))
            Else
                dblBunryou = CDbl(prm_dtRow("一人分量g1"))
            End If

            dblZan = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dtRow("残食率"))
            ' Net eaten weight is the portion less its leftover percentage, e.g. 50 g with 残食率 10
            ' gives 50 - 5 = 45 g, passed through fncHasuShori with 2.
            dblUseG = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblBunryou - (dblBunryou * dblZan / 100), 2)

            '-- 食材料ごとの栄養価を取得
            dblEiyo = pro_clsCom.fncGetEiyoka(pro_srtEiyoInfo, prm_dtRow("食品群"), prm_dtRow("食品コード"), prm_dtRow("食品枝番").ToString, dblUseG, False, pro_sys_inf.netu)

            '-- 食品分量無視は考慮不要

            '-- 栄養価の集計
            For i As Integer = 0 To pro_intEiyoCnt - 1
                ' Each nutrient total grows by this food's values, indexed the same way
                ' fncGetEiyoka returns them.
                prm_TotalEiyo(i) += dblEiyo(i)
            Next
        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '-- 食材料費の集計
    Private Sub subCalcKingaku(ByVal prm_dtRow As DataRow, ByRef prm_TotalKingaku As Double)

        ' Adds one food row's cost, with tax when applicable, to the running total. Unlike
        ' subCalcEiyo, no leftover percentage is deducted.
        Dim dblWaste As Double
        Dim dblAsIsG As Double
        Dim dblUseG As Double

        Dim dblUsekin_k As Double       '使用金額
        Dim dblZei_k As Double          '税金額

        Try
            '-- 廃棄率
            If prm_dtRow("個付フラグ") = True Or prm_dtRow("一人分量単位") <> 0 Then
                ' Waste is ignored for 個付 rows and for portions not measured in unit 0.
                dblWaste = 0.0
            Else
                dblWaste = prm_dtRow("廃棄率")
            End If

            '-- 一人分使用量(g-ml)
            '-- 個付一人分量g"
            If prm_dtRow("個付フラグ") = True Then
                dblAsIsG = prm_dtRow("個付一人分量g")
            Else
                dblAsIsG = prm_dtRow("一人分量g1")
            End If

            '-- 使用量(g-ml) -> 純使用量(g)に変換
            If prm_dtRow("一人分量単位") = 0 And dblWaste <> 100.0 Then
                ' Turns the edible weight into the gross weight bought, e.g. 45 g at 10% waste
                ' gives 45 / 90 * 100 = 50 g. A waste of 100 would divide by zero, so it falls to
                ' the else branch.
                dblUseG = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblAsIsG / (100.0 - dblWaste) * 100.0, 2)
            Else
                dblUseG = dblAsIsG
            End If

            '-- 実数単価の取得
            Dim dblBunryou As Double = 0.0                  '-- 個付内容量 / 実績使用量換算
            Dim dblTanka As Double = 0.0                    '-- 個付単価 / 納品単価
            dblZei_k = 0.0

            '-- 個付フラグがONの場合
            If prm_dtRow("個付フラグ") = True Then

                If prm_dtRow("個付内容量") > 0 Then
                    ' Number of pieces used: weight divided by content per piece; a content of 0
                    ' or less gives zero pieces and so zero cost.
                    dblBunryou = dblUseG / prm_dtRow("個付内容量")
                Else
                    dblBunryou = 0.0
                End If
                dblTanka = prm_dtRow("個付単価")

            Else
                ' Usage-unit quantity is the weight divided by 実績使用量換算, e.g. 50 g / 1000 = 0.05; a
                ' missing unit or factor gives 0.
                If prm_dtRow("使用量単位") > 0 Then

                    If prm_dtRow("実績使用量換算") > 0 Then
                        dblBunryou = dblUseG / prm_dtRow("実績使用量換算")
                    Else
                        dblBunryou = 0.0
                    End If

                Else
                    dblBunryou = 0.0
                End If

                ' With equal delivery and usage units the delivered unit price applies directly.
                If prm_dtRow("納品量単位") = prm_dtRow("使用量単位") Then
                    dblTanka = prm_dtRow("納品単価")
                ElseIf prm_dtRow("納品量単位") > 0 Then
                    If prm_dtRow("納品量換算") > 0 Then
                        ' Otherwise the price is rescaled by 実績使用量換算 / 納品量換算; a non-positive
                        ' factor or unit leaves the price at 0.
                        dblTanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dtRow("納品単価") * prm_dtRow("実績使用量換算") / prm_dtRow("納品量換算"), 2)
                    Else
                        dblTanka = 0.0
                    End If
                Else
                    dblTanka = 0.0
                End If
            End If

            '-- 食材料費の算出
            dblUsekin_k = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblBunryou * dblTanka, 2)
            ' Tax is added only for the soto_tax category, computed on the rounded line amount
            ' with the row's 消費税率区分.
            If prm_dtRow("課税区分") = clsEnum.e_tax_kbn.soto_tax Then
                dblZei_k = pro_clsPrintFunc.fncGetTax(dblUsekin_k, clsEnum.e_hasu_mode.sisyagonyu, 2, CType(Integer.Parse(prm_dtRow("消費税率区分")), clsEnum.e_tax_rate_kbn))
            End If
            ' Example: 0.05 units at 200 gives 10.00 before tax.
            prm_TotalKingaku += (dblUsekin_k + dblZei_k)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' Every division by prm_konCnt is guarded, so a period with no eating days prints zeros
    ''' instead of failing.
    ''' </summary>
    Private Sub subSetItemData(ByVal prm_keitaiCnt() As Integer, ByVal prm_konCnt As Integer, ByVal prm_TotalEiyoka() As Double, ByVal prm_TotalKingaku As Double)
        Try

            Dim dblTotalEiyoka_Ave As Double            '--   栄養価平均値
            Dim dblJusoku As Double                     '--   充足率
            Dim dblEiyo_Kijun() As Double
            Dim dblKingaku_Ave As Double

            Dim intDspLine As Integer = 0
            Dim lngSyokutaishaSUm As Long = 0
            Dim dblSyokutaishaRitu As Double = 0

            '-- 総摂食人数
            subDataItemSet(c_list_col.kon_cnt, 8, prm_konCnt)

            '-- 摂食者の人数
            intDspLine = 10
            ' Slots 0 to 15 go to rows 10 to 27 in columns 4 and 5, with rows 22 and 24 left
            ' blank.
            For i As Integer = 0 To 15
                subDataItemSet(c_list_col.jissi_kaisu_1, intDspLine, prm_keitaiCnt(i))
                If prm_konCnt > 0 Then
                    ' Share as a percentage of eating days, e.g. 3 of 5 days gives 60.0. It can
                    ' pass 100 when one category appears in several dishes per day.
                    dblSyokutaishaRitu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_keitaiCnt(i) / prm_konCnt * 100, 1)
                Else
                    dblSyokutaishaRitu = 0
                End If

                subDataItemSet(c_list_col.jissi_ritsu_1, intDspLine, dblSyokutaishaRitu) '-- 摂食者データ占有割合
                lngSyokutaishaSUm += prm_keitaiCnt(i)
                intDspLine += 1

                ' After slot 11 (row 21) and slot 12 (row 23) one row is skipped.
                If i = 11 Or i = 12 Then intDspLine += 1
            Next

            intDspLine = 10
            ' Slots 16 to 32 fill rows 10 to 26 in columns 9 and 10 with no gaps.
            For i As Integer = 16 To 32
                subDataItemSet(c_list_col.jissi_kaisu_2, intDspLine, prm_keitaiCnt(i))
                If prm_konCnt > 0 Then
                    dblSyokutaishaRitu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_keitaiCnt(i) / prm_konCnt * 100, 1)
                Else
                    dblSyokutaishaRitu = 0
                End If

                subDataItemSet(c_list_col.jissi_ritsu_2, intDspLine, dblSyokutaishaRitu) '-- 摂食者データ占有割合
                lngSyokutaishaSUm += prm_keitaiCnt(i)
                intDspLine += 1
            Next

            ' Row 27 gets the sum of all 33 slot counts.
            subDataItemSet(c_list_col.jissi_kaisu_2, intDspLine, lngSyokutaishaSUm)

            '-- 栄養価基準の取得
            Call subGetKijunEiyoInfo()
            ' Standards follow the order of pri_intKijunEiyoNoList and are chosen by the school
            ' number.
            dblEiyo_Kijun = pro_clsCom.fncGetKijun(pri_srtKijunEiyoInfo, pro_srtCdtn.srtSchool.intNo)

            intDspLine = 10
            For intEiyoCnt As Integer = 0 To pro_intEiyoCnt - 1

                '-- 基準量
                subDataItemSet(c_list_col.eiyo_kijun, intDspLine, dblEiyo_Kijun(intEiyoCnt))  '-- 栄養価基準

                '-- 1日平均摂取量
                If prm_konCnt > 0 Then
                    If intEiyoCnt = 3 Then
                        ' Nutrient index 3 is scaled by clsShard.pub_strNa / 1000 before averaging
                        ' per day; its fulfilment ratio below uses this scaled average.
                        dblTotalEiyoka_Ave = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, ((((prm_TotalEiyoka(intEiyoCnt) * clsShard.pub_strNa / 1000) / prm_konCnt))), 2)  '-- 栄養価平均値
                    Else
                        dblTotalEiyoka_Ave = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_TotalEiyoka(intEiyoCnt) / prm_konCnt, 2)  '-- 栄養価平均値
                    End If
                Else
                    dblTotalEiyoka_Ave = 0
                End If
                subDataItemSet(c_list_col.eiyo_heikin, intDspLine, dblTotalEiyoka_Ave)

                '--充足率
                If dblEiyo_Kijun(intEiyoCnt) > 0 Then
                    ' Fulfilment is the average as a percentage of the standard, e.g. 520 against
                    ' 650 gives 80.0; a standard of 0 or less prints 0.
                    dblJusoku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (dblTotalEiyoka_Ave / dblEiyo_Kijun(intEiyoCnt) * 100), 1)
                Else
                    dblJusoku = 0
                End If
                subDataItemSet(c_list_col.eiyo_jusoku, intDspLine, dblJusoku)  '-- 充足率
                intDspLine += 1

                '-- 熱量補助栄養比
                If intEiyoCnt = 2 Then
                    ' One extra row after nutrient 2 holds only a ratio built from totals 2 and 0;
                    ' its standard and fulfilment cells stay empty. Nutrients 0 to 2 therefore use
                    ' rows 10 to 12, the ratio row 13, and nutrient 3 row 14.
                    dblTotalEiyoka_Ave = pro_clsPrintFunc.fncGetCalRatio(prm_TotalEiyoka(2), prm_TotalEiyoka(0), clsEnum.e_cal_ratio_kbn.sisitu)
                    subDataItemSet(c_list_col.eiyo_heikin, intDspLine, dblTotalEiyoka_Ave)
                    intDspLine += 1
                End If

            Next

            '-- 食材料費
            dblKingaku_Ave = 0
            If prm_konCnt > 0 Then
                ' The cost average per eating day goes in the row after the last nutrient.
                dblKingaku_Ave = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_TotalKingaku / prm_konCnt, 2)
            End If
            subDataItemSet(c_list_col.eiyo_heikin, intDspLine, dblKingaku_Ave)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '-- 栄養基準情報の保持
    Private Sub subGetKijunEiyoInfo()

        Dim intCnt As Integer
        Dim srtEiyoka As clsShard.srtEiyoka
        Dim strList As String
        Dim strSql As String
        Dim intEiyoka As Integer
        Dim dtTable As DataTable

        Try

            '-- 栄養価情報の領域の初期化
            pri_srtKijunEiyoInfo = Nothing
            ' Resized to the standard-list length on each call, so a number absent from M_栄養価
            ' leaves its slot at the default value.
            ReDim pri_srtKijunEiyoInfo(pri_intKijunEiyoCnt - 1)
            pri_KijunEiyoNoList.Clear()

            strList = ""
            intCnt = 0
            ' Builds a comma list such as "1,3,7,..." for the IN clause and refills the lookup
            ' list in the same order.
            For Each intEiyoka In pri_intKijunEiyoNoList
                If Not (intCnt = 0) Then
                    strList &= ","
                End If
                strList &= intEiyoka
                pri_KijunEiyoNoList.Add(intEiyoka)
                intCnt += 1
            Next

            strSql = ""
            strSql = "M_栄養価.栄養価番号 IN ({0}) " & Environment.NewLine
            strSql = String.Format(strSql, strList)

            dtTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, "", strSql, "", "")

            Using dtTable
                ' No matching nutrient rows shows a warning and aborts printing through
                ' PrintException.
                If dtTable.Rows.Count = 0 Then
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pro_form.Text, , , , , "栄養価")
                    Throw New PrintException
                End If

                For intCnt = 0 To dtTable.Rows.Count - 1
                    '-- 栄養価
                    With srtEiyoka
                        .no = dtTable.Rows(intCnt)("栄養価番号")
                        .name = dtTable.Rows(intCnt)("名称").ToString.Replace(" ", "")
                        .tani = dtTable.Rows(intCnt)("表示単位").ToString
                        .deci_keta = dtTable.Rows(intCnt)("小数桁")
                        .netu_no = dtTable.Rows(intCnt)("熱損耗番号")
                        .netu_ritu = dtTable.Rows(intCnt)("熱損耗率")

                        ' Places each result by its nutrient number, not by query order, so index
                        ' i always matches entry i of pri_intKijunEiyoNoList.
                        intEiyoka = pri_KijunEiyoNoList.IndexOf(.no)
                        pri_srtKijunEiyoInfo(intEiyoka) = srtEiyoka
                    End With
                Next
            End Using

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Class
