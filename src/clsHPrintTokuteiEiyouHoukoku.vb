' Builds a three-sheet nutrition report for one facility, meal type (食種) and branch over a range
' of months by filling cells through the base print class. subSetCondition must run first, because
' every override reads the conditions it stores. The base class then drives fncOvrInitBefore for
' ShnKsi and nutrient setup, fncOvrGetDataTable for the menu food rows, subOvrHeadItemSet and
' subOvrDataSet. subOvrDataSet walks the rows once and keeps daily nutrient totals, ShnKsi intake,
' meal counts and amount buckets in class fields. It then writes resident categories, meal-type
' names on Sheet2, and the ShnKsi, nutrient, ratio and amount blocks on Sheet3, with the enums
' below fixing each cell position.
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
Imports AdvanceSoftware.VBReport7
Public Class clsHPrintTokuteiEiyouHoukoku
    Inherits clsBasePrint

    ''' <summary>
    ''' Shared helper that builds the ShnKsi table, the SQL filter and the per-row intake. New also
    ''' passes it to the ratio helper, so the two work on the same object.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' Ratio helper with a fixed lifecycle: fncOvrInitBefore initialises it, subOvrDataSet feeds it
    ''' once per new menu date through subSumEiyo, and subOutputData_Ration reads the finished
    ''' ratios from it.
    ''' </summary>
    Private pri_clsPrintFuncEiyoHiritu As clsPrintFuncEiyoHiritu
    ''' <summary>
    ''' Print conditions stored by subSetCondition. Every later step reads them, so that setter has
    ''' to be called before printing starts.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Index into pri_strEiyouKyouikuH: sst selects slot 0 and hsp selects slot 1.
    ''' </summary>
    Private pri_PrintType As c_print_type

    ''' <summary>
    ''' Groups every filter value. Each CdtnSub_No pairs a number used in queries with a display
    ''' name.
    ''' </summary>
    Private Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No
        ''' <summary>
        ''' Keeps the start and end month strings exactly as the caller passed them.
        ''' </summary>
        Dim srtDate_YM As CdtnSub_RangeDt
        ''' <summary>
        ''' Holds the full day range built from those months: the first day of the start month to
        ''' the last day of the end month, as yyyyMMdd.
        ''' </summary>
        Dim srtDate As CdtnSub_RangeDt
        Dim srtShokushu As CdtnSub_No
        Dim srtEda As CdtnSub_No
        ''' <summary>
        ''' The menu kind selects the food table name, the data kind, the lot-number filter and
        ''' whether usage is recalculated before printing.
        ''' </summary>
        Dim intKonKind As e_kon_kind
        Dim strKonKindNm As String
        Dim srtShnKsiGrp As CdtnSub_No
        Dim srtEnergyHi As CdtnSub_No
        ''' <summary>
        ''' When False, rows whose time division is 2 or 4 are left out of the meal count, and rows
        ''' of kind oyatu10 or oyatu3 are left out of the amount totals.
        ''' </summary>
        Dim blnOyatsu As Boolean
    End Structure


    '列挙体　帳票
    Private Enum c_header_col
        ''' <summary>
        ''' Passed to subHeadItemSetTitle together with 1 and an empty string.
        ''' </summary>
        title = 2
    End Enum
    Private Enum c_list_col_shokushu
        shokushu_nm_l = 3
        shokushu_nm_r = 11
    End Enum
    ''' <summary>
    ''' Start rows 6 and 7 and limits 11 and 10 are the same values subOutputData_2 uses as literals
    ''' for the left and right name columns.
    ''' </summary>
    Private Enum c_list_shokushu
        row_start_item_l = 6
        row_start_item_r = 7
        row_max_l = 11
        row_max_r = 10
    End Enum
    ''' <summary>
    ''' The ShnKsi table is three column blocks, each 33 rows high, beginning at row 3. That gives
    ''' room for at most 99 entries.
    ''' </summary>
    Private Enum c_list_shnksi
        row_start_item = 3

        row_max = 33
    End Enum
    ''' <summary>
    ''' Columns for block 0 end in _1, block 1 in _2 and block 2 in _3. Within each block the order
    ''' is name, base value, average, sufficiency.
    ''' </summary>
    Private Enum c_list_col_shnksi
        shnksi_nm_1 = 1
        kijun_1 = 2
        average_1 = 6
        juusoku_1 = 11
        shnksi_nm_2 = 14
        kijun_2 = 15
        average_2 = 17
        juusoku_2 = 20
        shnksi_nm_3 = 22
        kijun_3 = 26
        average_3 = 29
        juusoku_3 = 31
    End Enum
    ''' <summary>
    ''' Nutrient rows start at row 38 in two column blocks of seven rows, giving room for 14
    ''' entries.
    ''' </summary>
    Private Enum c_list_eiyo
        row_start_item = 38
        row_max = 7
    End Enum
    Private Enum c_list_col_eiyo
        eiyo_nm_1 = 1
        kijun_1 = 3
        average_1 = 8
        juusoku_1 = 12
        eiyo_nm_2 = 14
        kijun_2 = 16
        average_2 = 19
        juusoku_2 = 21
    End Enum
    ''' <summary>
    ''' The amount average goes in row 48. subOutputData_3 writes the resident headings two rows
    ''' below, in row 50.
    ''' </summary>
    Private Enum c_list_kingaku
        row_start_item = 48

    End Enum
    Private Enum c_list_col_kingaku
        kingaku = 5
    End Enum
    ''' <summary>
    ''' The ratio line sits in row 47, between the nutrient block and the amount row.
    ''' </summary>
    Private Enum c_list_ration
        row_start_item = 47
    End Enum
    Private Enum c_list_col_ration
        tansuikabutsu = 5
        tanpaku_nm = 10
        tanpaku = 16
        shishitsu = 24
        smp = 28
    End Enum
    Private Enum c_print_type
        sst
        hsp
    End Enum
    ''' <summary>栄養価番号</summary>
    Private Enum e_incolKm
        ''' <summary>
        ''' Nutrient numbers that pri_intEiyoNoList hands to subGetEiyoInfo. That call decides which
        ''' nutrient entries, and how many, the report holds.
        ''' </summary>
        _1青野菜野菜類緑黄色 = 1
        _3野菜類その他 = 3
        _7果実類その他 = 7
        _8海草類 = 8
        _11魚介類生 = 11
        _13卵類鶏卵 = 13
        _15し好飲料類 = 15
        _18砂糖及び甘味類 = 18
        _31油脂類 = 31
        _38脱穀精麦類米 = 38
        _39脱穀精麦類小麦 = 39
        _46豆類 = 46
        _53乳類全脂粉乳 = 53
        _54乳類普通牛乳 = 54
    End Enum

    '-------------------------------------------------------------------------------
    ' 機能      : 初期処理
    '           : 
    ' 返り値    : なし
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
        ' Must be created after pro_clsHPrintFunc, because it receives that instance.
        pri_clsPrintFuncEiyoHiritu = New clsPrintFuncEiyoHiritu(pro_clsHPrintFunc)

        ' Index 0 of each label table matches c_print_type.sst and index 1 matches hsp. The third
        ' slot declared by (2) is never filled here.
        pri_strNyuushoKbn(0) = {"入   所   者", "デイサービス", "配食サービス"}
        pri_strNyuushoKbn(1) = {"入   院   者", "療   養   者", "通   院   者"}
        pri_strEiyouKyouikuH(0) = {"入所者", "通所者"}
        pri_strEiyouKyouikuH(1) = {"入院者", "通院者"}
    End Sub

    '-------------------------------------------------------------------------------
    ' 機能      : 条件指定を設定する
    '           : 
    ' 返り値    : なし
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer,
                               ByVal prm_strShisetsuNm As String,
                               ByVal prm_strDateS As String,
                               ByVal prm_strDateE As String, _
                               ByVal prm_intShokushuNo As Integer,
                               ByVal prm_strShokushuNm As String,
                               ByVal prm_intSelNo As Integer,
                               ByVal prm_strSelNm As String,
                               ByVal prm_intKonKind As e_kon_kind,
                               ByVal prm_strKonKindNm As String, _
                               ByVal prm_intShnKsiGrpCd As Integer,
                               ByVal prm_strShnKsiGrpNm As String, _
                               ByVal prm_intEnergyHi As Integer,
                               ByVal prm_strEnergyHi As String,
                               ByVal prm_blnOyatsu As Boolean)

        ' Copies each number and name pair into pri_srtCdtn. Nothing is checked here, so values
        ' reach the SQL and report calls unchanged.
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm


        pri_srtCdtn.srtDate_YM.strS = prm_strDateS
        pri_srtCdtn.srtDate_YM.strE = prm_strDateE

        ' Appending "01" to the start year-month gives the first day of that month. The end month
        ' is turned into its own last day in the same yyyyMMdd form, so the range covers whole
        ' months.
        pri_srtCdtn.srtDate.strS = prm_strDateS & "01"
        pri_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDateE, e_date_type.text, "yyyyMMdd")

        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm

        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm


        pri_srtCdtn.srtShnKsiGrp.intNo = prm_intShnKsiGrpCd
        pri_srtCdtn.srtShnKsiGrp.strNm = prm_strShnKsiGrpNm

        pri_srtCdtn.srtEnergyHi.intNo = prm_intEnergyHi
        pri_srtCdtn.srtEnergyHi.strNm = prm_strEnergyHi

        pri_srtCdtn.blnOyatsu = prm_blnOyatsu

        ' This setter always chooses sst, so the Sheet3 headings come from
        ' pri_strEiyouKyouikuH(0).
        pri_PrintType = c_print_type.sst

    End Sub
    '-------------------------------------------------------------------------------
    ' 機能      : 初期処理
    '           : 
    ' 返り値    : True  - 成功,   False  - 失敗
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' Resets the ratio helper before any date is summed. subOvrDataSet adds to it once per
            ' menu date.
            pri_clsPrintFuncEiyoHiritu.subSetInit(True)
            ' Fills pri_ListShnKsi, keyed by ShnKsi code, and pri_intShnKsiCdList, the codes in
            ' output order, for the chosen group, facility and meal type. The returned count
            ' limits how many entries subOutputData_ShnKsi prints.
            pri_intOutputCnt_Shnksi = pro_clsHPrintFunc.fncGetShnKsiInfo(pri_srtCdtn.srtShnKsiGrp.intNo,
                                                                          pri_srtCdtn.srtShisetsu.intNo,
                                                                          pri_srtCdtn.srtShokushu.intNo,
                                                                          pri_ListShnKsi, pri_intShnKsiCdList,
                                                                          -1, 9999, -1)


            ' Builds pro_srtEiyoInfo from the numbers in pri_intEiyoNoList. Its length becomes
            ' pro_intEiyoMax, which sizes every nutrient array and loop that follows.
            pro_clsPrintFunc.subGetEiyoInfo(pri_intEiyoNoList, pro_srtEiyoInfo)
            pro_intEiyoMax = pro_srtEiyoInfo.Length

            ' Only planned menus have their usage amounts recalculated for the whole day range.
            ' This runs before fncOvrGetDataTable reads the amounts.
            If pri_srtCdtn.intKonKind = e_kon_kind.yotei Then
                '使用量再計算
                Call pro_clsCom.subInsUseRyoCalc(pri_srtCdtn.srtShisetsu.intNo,
                                                   pri_srtCdtn.srtDate.strS,
                                                   pri_srtCdtn.srtDate.strE,
                                                   "", CType(-1, e_hacchu_kbn), False, True, False)

            End If

            Return True

        Catch ex As ThrowException
            ' An exception already raised in this class's chain gets this method added to its path
            ' and is rethrown. Any other exception is wrapped in a new ThrowException that records
            ' where it happened. Every method below follows the same pattern.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function


    '-------------------------------------------------------------------------------
    ' 機能      : データーテーブルを取得
    '           : 選択毎に
    ' 返り値    : データーテーブル
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim strSql As String
        Dim kon_tbl_mei As String
        Try

            Dim data_kind As e_data_kind
            ' Actual menus use the p_Print103_jsk data kind and every other kind uses
            ' p_Print103_yti. The choice has to match the food table named on the next line.
            data_kind = IIf(pri_srtCdtn.intKonKind = e_kon_kind.jisseki,
                           e_data_kind.p_Print103_jsk, e_data_kind.p_Print103_yti)

            ' The table name is built from the menu kind's text in pro_strKonKind, so the kind and
            ' the table always refer to the same menu data.
            kon_tbl_mei = "T_献立" & pro_strKonKind(pri_srtCdtn.intKonKind) & "食品"

            ' Restricts rows to the facility, the day range, the meal type and the branch. The -1
            ' is passed through unchanged.
            strSql = pro_clsHPrintFunc.fncGetSqlWhere(kon_tbl_mei,
                                                      pri_srtCdtn.srtShisetsu.intNo,
                                                      pri_srtCdtn.srtDate.strS,
                                                      pri_srtCdtn.srtDate.strE,
                                                      pri_srtCdtn.srtShokushu.intNo,
                                                      pri_srtCdtn.srtEda.intNo,
                                                      -1)
            ' For planned menus, only rows with lot number 0 take part.
            If pri_srtCdtn.intKonKind = e_kon_kind.yotei Then
                strSql &= " AND (" & kon_tbl_mei & ".ロット番号 = 0)" & Environment.NewLine
            End If

            ' The ShnKsi group code is passed along with the filter, so the returned rows carry
            ' the columns that subOvrDataSet parses.
            Return pro_clsDb.fncGetTblData(data_kind, "",
                                          strSql,
                                          "", pri_srtCdtn.srtShnKsiGrp.intNo, "")

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    '-------------------------------------------------------------------------------
    ' 機能      : 出力するヘッダーデータを設定
    '           : 
    ' 返り値    : なし
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            ' The report header only sets the title. All other header cells stay as the sheet
            ' defines them.
            subHeadItemSetTitle(c_header_col.title, 1, "")

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    ' 機能      : データーセット
    '           : 
    ' 返り値    : 
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Dim dblEiyo() As Double
        Dim intDayCnt As Integer
        Dim intTimeKbnOld As Integer
        Dim shn_key As srtShnKey
        Dim strKonNyS_DtOld As String


        Dim decShokuZyuuryouB As Decimal
        Dim decModoshiritu As Decimal
        Dim rowVolume As DataRow
        Dim intKonFgKei As Integer
        Dim intShokuhinKoseiCd As Integer
        Dim intTimeKbn As Integer
        Dim strKonNyS_Dt As String

        Dim kinou_kbn As e_time_kbn
        Dim dblEiyoDay() As Double
        Dim shsKbn() As srtShs
        Dim total_kingaku As Decimal
        Try
            ' The empty previous date and -1 time division make the first row count as a new day
            ' and a new meal.
            strKonNyS_DtOld = ""
            intTimeKbnOld = -1
            intDayCnt = 0

            ' One running total per nutrient entry. fncGetEiyo adds into it and subOutputData_Eiyo
            ' divides it by the day count.
            ReDim dblEiyo(pro_intEiyoMax - 1)


            ' Three external-tax buckets, indexed by 消費税率区分. That column must therefore hold 0, 1
            ' or 2.
            ReDim pri_decTotalKingaku(2)

            For row = 0 To prm_dt.Rows.Count - 1

                rowVolume = prm_dt.Rows(row)


                strKonNyS_Dt = rowVolume("献立日").ToString
                intTimeKbn = Integer.Parse(rowVolume("時間区分"))

                ' Day changes are found by comparing with the previous row only, so the rows must
                ' arrive grouped by 献立日. If a date reappeared after another date, it would be
                ' summed and counted again as a new day.
                If strKonNyS_Dt <> strKonNyS_DtOld Then

                    ' Adds the day's nutrients into dblEiyo once per date. Done per row, they
                    ' would be multiplied by the number of food rows.
                    dblEiyoDay = fncGetEiyo(strKonNyS_Dt, dblEiyo)
                    Call pri_clsPrintFuncEiyoHiritu.subSumEiyo(pri_srtCdtn.srtShisetsu.intNo,
                                                               strKonNyS_Dt,
                                                               pri_srtCdtn.srtShokushu.intNo,
                                                               pri_srtCdtn.srtEda.intNo,
                                                               0, pri_srtCdtn.intKonKind)
                    ' The day count divides the ShnKsi and nutrient totals on Sheet3. For example,
                    ' 30 distinct dates turn the totals into 30-day averages.
                    intDayCnt += 1
                End If

                ' A new meal is a new date or a new time division within the date, so the rows
                ' must also be grouped by time division inside each day.
                If strKonNyS_Dt <> strKonNyS_DtOld Or
                    intTimeKbn <> intTimeKbnOld Then
                    '食数算定、表示時は食種構成の順番
                    shsKbn = pro_clsCom.fncGetShsKbn(pri_srtCdtn.srtShisetsu.intNo, intTimeKbn, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo,
                                          strKonNyS_Dt, pri_srtCdtn.intKonKind, False)

                    ' Only jitu_nin of the first returned element is added to the meal count. This
                    ' count later divides the amount total in subOutputData_Kingaku.
                    If pri_srtCdtn.blnOyatsu = True Or (intTimeKbn <> 2 And intTimeKbn <> 4) Then
                        pri_lngTotalShokusuu += shsKbn(0).jitu_nin
                    End If
                End If

                ' Each food row adds its intake to the matching ShnKsi entry in pri_ListShnKsi. It
                ' uses the per-person grams, the 戻し率 value and the 複合食品存在フラグ flag, and
                ' subOutputData_ShnKsi later averages the result.
                shn_key = fncCreateShnKey(rowVolume)

                decShokuZyuuryouB = Decimal.Parse(rowVolume("一人分量g"))
                intShokuhinKoseiCd = Integer.Parse(rowVolume("食品構成コード"))
                decModoshiritu = Decimal.Parse(rowVolume("戻し率"))
                intKonFgKei = Integer.Parse(rowVolume("複合食品存在フラグ"))

                Call pro_clsHPrintFunc.subCalcSesshuRyou(pri_ListShnKsi, shn_key,
                                                         decShokuZyuuryouB,
                                                         intShokuhinKoseiCd,
                                                         decModoshiritu,
                                                         intKonFgKei, pri_srtCdtn.srtShnKsiGrp.intNo)

                kinou_kbn = CType(intTimeKbn, e_time_kbn)

                '------------------------------------------

                If pri_srtCdtn.blnOyatsu = True Or (kinou_kbn <> e_time_kbn.oyatu10 And kinou_kbn <> e_time_kbn.oyatu3) Then
                    ' The row amount is 合計使用量 × 使用量単価. For example, 12.5 × 80 gives 1000.
                    total_kingaku = Decimal.Parse(rowVolume("合計使用量")) * Decimal.Parse(rowVolume("使用量単価"))
                    ' Externally taxed rows go to their rate bucket so tax can be added later. All
                    ' other rows go to pri_decTotalKingaku_Zei, which gets no added tax.
                    If rowVolume("課税区分") = e_tax_kbn.soto_tax Then

                        pri_decTotalKingaku(rowVolume("消費税率区分")) += total_kingaku
                    Else
                        pri_decTotalKingaku_Zei += total_kingaku
                    End If
                End If

                '---------------------------------------------

                strKonNyS_DtOld = strKonNyS_Dt
                intTimeKbnOld = intTimeKbn

                ' If the progress bar reports a stop, the sub returns before any sheet is written.
                If Not fncPrgrsBarCountUp() Then Exit Sub

            Next
            ' Output order matters: resident names go on the current sheet, then Sheet2 takes
            ' meal-type names and Sheet3 takes the computed blocks, each after subNewPage switches
            ' the target sheet.
            subOutputData_1()

            subNewPage("Sheet2")

            subOutputData_2()

            subNewPage("Sheet3")

            subOutputData_3(intDayCnt, dblEiyo)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    ' 機能      : 1日分の栄養価を取得し合計に加算
    '           : 
    ' 返り値    : 1日分の栄養価
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Private Function fncGetEiyo(ByVal prm_strDate As String, ByRef prm_TotalEiyo() As Double) As Double()
        Dim dec_moto_su As Double
        Dim ret As Double()
        Try
            ' Reads one day's nutrient values for the facility, meal type and branch, using the
            ' system energy setting and the don_zan mode. dec_moto_su is filled by the call and is
            ' not used here.
            ret = pro_clsCom.fncGetKonEiyokaSisetu(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, 0, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo,
                                                                                     prm_strDate, -1, pro_sys_inf.netu, dec_moto_su, pri_srtCdtn.intKonKind, _
                                                                                     e_zanshoku.don_zan, "", "")

            ' Values are rounded to each entry's decimal places before being added, so the running
            ' total is the sum of the rounded daily figures.
            ret = pro_clsPrintFunc.fncEiyoDecKetaFormat(ret, pro_srtEiyoInfo)

            ' Adds each element into the caller's total, which is passed ByRef. The total must be
            ' at least as long as ret; both are sized from pro_srtEiyoInfo.
            For intLoop As Integer = 0 To ret.Length - 1
                prm_TotalEiyo(intLoop) += ret(intLoop)
            Next

            Return ret

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    '-------------------------------------------------------------------------------
    ' 機能      : 出力処理
    '           : 
    ' 返り値    : なし
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Private Sub subOutputData_1()
        Dim NYUUSHO_KBN() As String
        Try
            ' Resident category names are written down column 1 from row 39, one per row.
            pro_intRowCnt = 39

            '施設の入所者区分名を出力する
            NYUUSHO_KBN = New String() {}
            ' ReDim Preserve grows the array by one for each row. An empty result leaves it empty,
            ' and then nothing is written.
            Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_sisetu_nyuusyosya, "", "施設番号=" & pri_srtCdtn.srtShisetsu.intNo, "", "", "")
                For intLoop As Integer = 0 To dt.Rows.Count - 1
                    ReDim Preserve NYUUSHO_KBN(intLoop)
                    NYUUSHO_KBN(intLoop) = dt.Rows(intLoop)("入所者区分名")
                Next
            End Using


            For Idx As Integer = 0 To NYUUSHO_KBN.Length - 1
                Call subDataItemSet(1,
                                    pro_intRowCnt,
                                     NYUUSHO_KBN(Idx), False)

                pro_intRowCnt += 1
            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' 機能      : 食種名の出力処理
    '           : 
    ' 返り値    : なし
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Private Sub subOutputData_2()
        Dim int_Shokushu_masa As Integer
        Dim int_Shokushu_rinn As Integer
        Dim strSql As String
        Dim dt_shokushu As DataTable
        Dim int_Num As Integer
        Dim shokushu_nm As String
        Dim idx As Integer
        Try

            '食種の数だけループ
            '列　:　食種名

            int_Shokushu_masa = 0
            int_Shokushu_rinn = 0

            ' All meal types of the facility are read, not just the selected one, so Sheet2 lists
            ' every name.
            strSql = "施設番号 = " & pri_srtCdtn.srtShisetsu.intNo

            dt_shokushu = pro_clsDb.fncGetTblData(e_data_kind.m_sisetu_shokusyu, "", strSql, "", "", "")

            Using dt_shokushu
                For int_Num = 0 To dt_shokushu.Rows.Count - 1
                    ' Stops reading once both columns are full: 11 general and 10 special names.
                    If int_Shokushu_masa >= 11 And int_Shokushu_rinn >= 10 Then
                        Exit For
                    End If

                    shokushu_nm = dt_shokushu.Rows(int_Num)("食種名").ToString


                    ' 治療食 0 goes to the left column and 1 to the right column. Any other value is
                    ' skipped without using a slot.
                    Select Case Integer.Parse(dt_shokushu.Rows(int_Num)("治療食"))
                        Case 0
                            '一般食

                            If int_Shokushu_masa >= 11 Then Continue For

                            ' The left column starts at row 6. For example, the third general name
                            ' lands in row 6 + 2 = 8, and the eleventh fills row 16.
                            pro_intRowCnt = int_Shokushu_masa + 6

                            subDataItemSet(c_list_col_shokushu.shokushu_nm_l, pro_intRowCnt,
                            shokushu_nm, False)

                            int_Shokushu_masa = int_Shokushu_masa + 1
                        Case 1
                            '特別食

                            If int_Shokushu_rinn >= 10 Then Continue For

                            ' The right column starts one row lower, at row 7, so its tenth name
                            ' also ends at row 16.
                            pro_intRowCnt = int_Shokushu_rinn + 7

                            subDataItemSet(c_list_col_shokushu.shokushu_nm_r, pro_intRowCnt,
                            shokushu_nm, False)

                            int_Shokushu_rinn = int_Shokushu_rinn + 1
                    End Select
                Next
            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' 機能      : データーセット
    '           : 
    ' 返り値    : なし
    ' 機能説明  : 
    '           : 
    ' 備考      : 
    '-------------------------------------------------------------------------------
    Private Sub subOutputData_3(ByVal prm_intDayCnt As Integer, ByVal prm_dblEiyoTotal() As Double)
        Dim col As Integer
        Try
            Call subOutputData_ShnKsi(prm_intDayCnt)
            Call subOutputData_Eiyo(prm_intDayCnt, prm_dblEiyoTotal)
            Call subOutputData_Ration()
            Dim tanka_kijun_shokusuu As e_kijun_shokusuu

            ' The amount average is printed only when the facility's unit-price basis is per meal
            ' type. Otherwise row 48 keeps its sheet content.
            tanka_kijun_shokusuu = pro_clsCom.fncGetSisetuKijunSsu(pri_srtCdtn.srtShisetsu.intNo, 0, "")

            If tanka_kijun_shokusuu = e_kijun_shokusuu.shokusyu Then Call subOutputData_Kingaku(prm_intDayCnt)



            ' Writes the headings in row 50, starting at column 4 and stepping by 5. The two sst
            ' labels land in columns 4 and 9.
            pro_intRowCnt = c_list_kingaku.row_start_item + 2

            col = c_list_col_kingaku.kingaku - 1

            For Each strTitle As String In pri_strEiyouKyouikuH(pri_PrintType)
                subDataItemSet(col, pro_intRowCnt, strTitle, False)
                col += 5
            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes up to 99 ShnKsi entries into three column blocks. Each entry gets its name, base
    ''' value, daily average and sufficiency rate, with the average computed from the totals
    ''' gathered in subOvrDataSet.
    ''' </summary>
    Private Sub subOutputData_ShnKsi(ByVal prm_intDayCnt As Integer)
        Dim dec_sesshu_ctrl_ryou As Decimal
        Dim idx_average() As Integer
        Dim idx_juusoku() As Integer
        Dim idx_kijun() As Integer
        Dim idx_col() As Integer
        Dim intRowNum_World As Integer
        Dim intRowSt_World As Integer
        Dim intOutputMax As Integer
        Dim shn_ksi As srtShnKsi
        Dim dec_sesshu_ryou As Decimal
        Dim i As Integer
        Dim shn_cd As Integer
        Dim shn_kbn As Integer

        Try

            idx_col = {c_list_col_shnksi.shnksi_nm_1,
                       c_list_col_shnksi.shnksi_nm_2,
                       c_list_col_shnksi.shnksi_nm_3}
            idx_kijun = {c_list_col_shnksi.kijun_1,
                         c_list_col_shnksi.kijun_2,
                         c_list_col_shnksi.kijun_3}
            idx_average = {c_list_col_shnksi.average_1,
                           c_list_col_shnksi.average_2,
                           c_list_col_shnksi.average_3}
            idx_juusoku = {c_list_col_shnksi.juusoku_1,
                           c_list_col_shnksi.juusoku_2,
                           c_list_col_shnksi.juusoku_3}


            intRowSt_World = 0
            intRowNum_World = -1

            ' Capped at 33 × 3 = 99. With 120 entries, only the first 99 are printed; with 20
            ' entries, all 20 fit in block 0.
            intOutputMax = c_list_shnksi.row_max * 3
            If intOutputMax > pri_intOutputCnt_Shnksi Then intOutputMax = pri_intOutputCnt_Shnksi

            For i = 0 To intOutputMax - 1
                ' The block index is the entry index divided by 33, truncated. For example, i = 40
                ' gives block 1; its row offset was reset at i = 33, so it prints in row 3 + 7 =
                ' 10.
                shn_kbn = Fix(i / c_list_shnksi.row_max)
                If shn_kbn <> intRowNum_World Then intRowSt_World = 0

                pro_intRowCnt = intRowSt_World + c_list_shnksi.row_start_item

                ' The order comes from pri_intShnKsiCdList, and the values come from the hashtable
                ' entry for that code.
                shn_cd = pri_intShnKsiCdList(i)
                shn_ksi = pri_ListShnKsi.Item(shn_cd)


                subDataItemSet(idx_col(shn_kbn), pro_intRowCnt, shn_ksi.strNm, False)
                subDataItemSet(idx_kijun(shn_kbn), pro_intRowCnt,
                 shn_ksi.decBase)


                ' prm_intDayCnt is the divisor, so it must be at least one whenever an entry is
                ' printed.
                dec_sesshu_ryou = shn_ksi.decTotal / prm_intDayCnt


                ' The average is rounded to two places in sisyagonyu mode before it is printed.
                dec_sesshu_ctrl_ryou = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dec_sesshu_ryou, 2)
                subDataItemSet(idx_average(shn_kbn), pro_intRowCnt,
                 dec_sesshu_ctrl_ryou)

                ' The sufficiency rate is computed from the rounded average, so the printed rate
                ' agrees with the printed average rather than with the unrounded value.
                dec_sesshu_ryou = dec_sesshu_ctrl_ryou
                dec_sesshu_ctrl_ryou = pro_clsPrintFunc.fncGetJusokuRitu(dec_sesshu_ryou, shn_ksi.decBase)
                subDataItemSet(idx_juusoku(shn_kbn), pro_intRowCnt,
                 dec_sesshu_ctrl_ryou)

                intRowNum_World = shn_kbn
                intRowSt_World = intRowSt_World + 1
            Next

            Exit Sub
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Writes the nutrient block: base value, daily average and sufficiency rate per entry. Each
    ''' row's cells are formatted to that entry's decimal places.
    ''' </summary>
    Private Sub subOutputData_Eiyo(ByVal prm_intDayCnt As Integer, ByVal prm_dblEiyoTotal() As Double)
        Dim dblEiyoKijun() As Double
        Dim col_heikin() As Integer
        Dim col_juusoku() As Integer
        Dim col_end() As Integer

        Dim intRowNum_World As Integer
        Dim intRowSt_World As Integer

        Dim dblEiyoKonnRyou_Heikin As Double
        Dim dblJuusokuRitu As Double
        Dim j As Integer

        Try

            ' col_end holds the base-value column of each block. It is both where the base is
            ' written and where the formatted range starts.
            col_end = {c_list_col_eiyo.kijun_1, c_list_col_eiyo.kijun_2}
            col_heikin = {c_list_col_eiyo.average_1, c_list_col_eiyo.average_2}
            col_juusoku = {c_list_col_eiyo.juusoku_1, c_list_col_eiyo.juusoku_2}


            '栄養価の基準値を取得する
            dblEiyoKijun = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo,
                                                  Nothing,
                                                  0,
                                                   pri_srtCdtn.srtShokushu.intNo)

            '基準値
            intRowSt_World = 0
            ' -1 forces a row reset on the first entry.
            intRowNum_World = -1


            For j = 0 To pro_intEiyoMax - 1
                Dim col_group As Integer
                ' Seven rows per block: j = 9 gives block 1 and row 38 + 2 = 40. Only two column
                ' sets exist, so this layout covers 14 entries.
                col_group = Fix(j / c_list_eiyo.row_max)

                If col_group <> intRowNum_World Then
                    intRowSt_World = 0   'カラムが違う場合はリセット

                End If

                pro_intRowCnt = intRowSt_World + c_list_eiyo.row_start_item

                ' Formats the cells from the base column up to the column before the sufficiency
                ' rate with the entry's decimal places. The rate column keeps its own format.
                Call subCellFormat(col_end(col_group), pro_intRowCnt,
                                   col_juusoku(col_group) - 1,
                                   pro_intRowCnt, pro_srtEiyoInfo(j).deci_keta _
                                    )
                subDataItemSet(col_end(col_group), pro_intRowCnt,
                               dblEiyoKijun(j))

                '栄養価の平均
                dblEiyoKonnRyou_Heikin = pro_clsPrintFunc.fncGetHeikin(prm_dblEiyoTotal(j),
                                                                       prm_intDayCnt,
                                                                       pro_srtEiyoInfo(j).deci_keta)
                ' The average is the period total divided by the day count, rounded to the entry's
                ' decimal places by fncGetHeikin.
                subDataItemSet(col_heikin(col_group), pro_intRowCnt,
                               dblEiyoKonnRyou_Heikin)


                '充足率
                dblJuusokuRitu = pro_clsPrintFunc.fncGetJusokuRitu(dblEiyoKonnRyou_Heikin,
                                                                   dblEiyoKijun(j)
                                                                   )
                ' The rate compares the rounded average with the base value, the same way the
                ' ShnKsi block does.
                subDataItemSet(col_juusoku(col_group), pro_intRowCnt,
                               dblJuusokuRitu)


                intRowNum_World = col_group
                intRowSt_World = intRowSt_World + 1

            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    Private Sub subOutputData_Ration()
        Dim dec_ratio As Double
        Dim tanpaku_str As String
        Dim temp_tan() As String
        Dim i As Integer
        Try
            dec_ratio = 0

            pro_intRowCnt = c_list_ration.row_start_item


            ' The first value in row 47 comes from ratio slot 2.
            dec_ratio = pri_clsPrintFuncEiyoHiritu.fncGetRatio(2)
            subDataItemSet(c_list_col_ration.tansuikabutsu, pro_intRowCnt,
                           dec_ratio)

            'タンパク質エネルギー

            subDataItemSet(c_list_col_ration.tanpaku_nm, pro_intRowCnt,
                           pri_srtCdtn.srtEnergyHi.strNm & "(%)", False)


            dec_ratio = 0
            ' The protein value depends on the energy-ratio choice: 1 reads slot 6, 2 reads slot
            ' 4, and any other value prints 0. The label beside it shows the chosen name followed
            ' by "(%)".
            Select Case pri_srtCdtn.srtEnergyHi.intNo
                Case 1
                    dec_ratio = pri_clsPrintFuncEiyoHiritu.fncGetRatio(6)
                Case 2
                    dec_ratio = pri_clsPrintFuncEiyoHiritu.fncGetRatio(4)


            End Select
            subDataItemSet(c_list_col_ration.tanpaku, pro_intRowCnt,
                dec_ratio)

            dec_ratio = pri_clsPrintFuncEiyoHiritu.fncGetRatio(3)
            subDataItemSet(c_list_col_ration.shishitsu, pro_intRowCnt,
                           dec_ratio)

            ' The three SMP ratios are formatted with at least one integer digit and one decimal
            ' and then joined. For example, 12.5, 30 and 57.5 print as "12.5 : 30.0 : 57.5".
            ReDim temp_tan(2)
            For i = 0 To 2
                temp_tan(i) = pri_clsPrintFuncEiyoHiritu.fncGetRatioSMP(i + 1).ToString("#0.0")
            Next
            tanpaku_str = String.Join(" : ", temp_tan)


            subDataItemSet(c_list_col_ration.smp, pro_intRowCnt,
                           tanpaku_str, False)
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub


    Private Sub subOutputData_Kingaku(ByVal prm_intDayCnt As Integer)
        Dim decAveratge As Decimal
        Dim total_kingaku_bunki As Decimal
        Dim kingaku_Zei As Decimal
        Dim tax_rate_match As Boolean
        Try

            ' Decides whether buckets 1 and 2 are taxed together or separately.
            tax_rate_match = pro_clsCom.fncTaxRateMatchChk(pro_sys_inf)

            If tax_rate_match Then
                ' When the rates match, the tax is computed once on the combined sum at tax1.
                ' Bucket 0 never has tax added.
                kingaku_Zei = pro_clsPrintFunc.fncGetTax(pri_decTotalKingaku(1) + pri_decTotalKingaku(2), e_hasu_mode.kirisute, 2, e_tax_rate_kbn.tax1)
            ElseIf Not tax_rate_match Then

                ' When the rates differ, bucket 1 is taxed at tax1 and bucket 2 at tax2, each in
                ' kirisute mode with 2 passed, and the two results are added.
                kingaku_Zei = pro_clsPrintFunc.fncGetTax(pri_decTotalKingaku(1), e_hasu_mode.kirisute, 2, e_tax_rate_kbn.tax1)
                kingaku_Zei = kingaku_Zei + pro_clsPrintFunc.fncGetTax(pri_decTotalKingaku(2), e_hasu_mode.kirisute, 2, e_tax_rate_kbn.tax2)
            End If


            ' The total is the amounts without added tax, plus external-tax buckets 0 to 2,
            ' plus the tax on buckets 1 and 2.
            total_kingaku_bunki = pri_decTotalKingaku_Zei + pri_decTotalKingaku(0) + pri_decTotalKingaku(1) + pri_decTotalKingaku(2) +
                                                kingaku_Zei

            decAveratge = 0
            ' A zero meal count leaves the average at 0 instead of dividing. For example, a total
            ' of 3840 over 120 meals gives 32.
            If pri_lngTotalShokusuu <> 0 Then decAveratge = total_kingaku_bunki / pri_lngTotalShokusuu

            ' The average per meal is rounded to a whole number in sisyagonyu mode before it goes
            ' into row 48, column 5.
            decAveratge = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decAveratge, 0)

            pro_intRowCnt = c_list_kingaku.row_start_item

            subDataItemSet(c_list_col_kingaku.kingaku, pro_intRowCnt,
                                      decAveratge)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub


#Region "ローカル変数"
    ''' <summary>
    ''' A label table for each print type, indexed by c_print_type and filled in New.
    ''' </summary>
    Private pri_strNyuushoKbn(2)() As String


    ''' <summary>
    ''' Resident headings for Sheet3, indexed by pri_PrintType.
    ''' </summary>
    Private pri_strEiyouKyouikuH(2)() As String
    ''' <summary>
    ''' ShnKsi codes in output order. Entry i is looked up in pri_ListShnKsi to get what is printed
    ''' at position i.
    ''' </summary>
    Private pri_intShnKsiCdList() As Integer
    Private pri_ListShnKsi As New Hashtable
    Private pri_ListEiyo As New Hashtable
    ''' <summary>
    ''' The number of ShnKsi entries returned in fncOvrInitBefore. It caps the rows that
    ''' subOutputData_ShnKsi writes.
    ''' </summary>
    Private pri_intOutputCnt_Shnksi As Integer

    ''' <summary>
    ''' Running sum of amounts that get no added tax. subOutputData_Kingaku adds it to the taxed
    ''' buckets.
    ''' </summary>
    Private pri_decTotalKingaku_Zei As Decimal = 0
    Private pri_decTotalKingaku() As Decimal
    ''' <summary>
    ''' Meal count gathered per new meal in subOvrDataSet. It is the divisor for the average amount.
    ''' </summary>
    Private pri_lngTotalShokusuu As Long = 0

    ''' <summary>
    ''' The numbers passed to subGetEiyoInfo. What it returns sets pro_intEiyoMax and the length of
    ''' every nutrient array in this class.
    ''' </summary>
    Private pri_intEiyoNoList() As Integer = {
                                              e_incolKm._1青野菜野菜類緑黄色, e_incolKm._3野菜類その他, e_incolKm._7果実類その他, e_incolKm._8海草類,
                                              e_incolKm._11魚介類生, e_incolKm._15し好飲料類, e_incolKm._18砂糖及び甘味類,
                                              e_incolKm._13卵類鶏卵, e_incolKm._31油脂類, e_incolKm._38脱穀精麦類米, e_incolKm._39脱穀精麦類小麦,
                                              e_incolKm._46豆類, e_incolKm._53乳類全脂粉乳, e_incolKm._54乳類普通牛乳
                                             }
#End Region


End Class
