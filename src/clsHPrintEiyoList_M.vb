' Builds a monthly printed nutrition list for one facility, meal type, selection and menu kind,
' with one detail row per menu day and a summary footer. subSetCondition must run first, because
' every later step reads its stored conditions. The base print class then drives the overrides.
' fncOvrInitBefore resets the ratio helper, fncOvrGetDataTable loads the month's menu rows, and
' subOvrHeadItemSet writes the header. subOvrDataSet walks the rows day by day, totalling
' nutrients into per-day and monthly arrays while feeding the ratio helper. It finally writes the
' footer of totals, averages, standards, sufficiency rates and energy ratios.
Option Strict On
Option Explicit On

Imports AdvanceSoftware.VBReport7

''' <summary>
''' Layout: header in rows 1 to 7, details from row 8, footer from row 39. The 31 detail rows (8 to
''' 38) end just above the footer.
''' </summary>
Public Class clsHPrintEiyoList_M
    Inherits clsPrintEiyoList_M

    ''' <summary>
    ''' Created in the constructor with this instance, and used to build the data query's WHERE
    ''' clause.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' Built on pro_clsHPrintFunc. It is reset in fncOvrInitBefore, fed once per menu day in
    ''' subOvrDataSet, and read by subSetFooter for the ratio row.
    ''' </summary>
    Private pri_clsPrintFuncEiyoHiritu As clsPrintFuncEiyoHiritu

#Region "定数宣言"

    ''' <summary>
    ''' Footer columns for the ratio row, which is footer row 39 plus 6. The columns step by two,
    ''' from 8 to 20.
    ''' </summary>
    Private Enum c_footer_col
        kokumotsu = 8
        tansuikabutsu = 10
        shishitsu = 12
        tanpaku_e = 14
        tanpaku_d = 16
        shishitsu_d = 18
        smp = 20
    End Enum

#End Region

#Region "列挙体"

    ''' <summary>
    ''' row_start_item plus row_max equals row_start_footer (8 + 31 = 39). Changing one of these
    ''' values shifts the details into the footer or leaves a gap.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_start_item = 8
        row_start_footer = 39
        row_max = 31
        col_max = 21
    End Enum

    ''' <summary>
    ''' shisetsu and date_YM share column 1 but go on different rows (2 and 3). ouin_offx is passed
    ''' as a horizontal offset for the seal, not as a column.
    ''' </summary>
    Private Enum c_header_col
        title = 8
        shisetsu = 1
        date_YM = 1
        shurui = 4
        shokushu = 6
        sel = 10
        print_date = 21
        ouin = 17
        ouin_offx = -1
    End Enum

    ''' <summary>
    ''' Detail columns: day number in 1, weekday in 2, per-person grams in 3, and nutrient i in
    ''' column 4 + i, since the interval is 1.
    ''' </summary>
    Protected Enum c_list_col
        konday_start = 1
        hitorig = 3
        eiyo_start = 4
        eiyo_interval = 1
    End Enum

#End Region

#Region "構造体"

    ''' <summary>
    ''' Holds the print conditions from subSetCondition. srtDate is the first-to-last-day range of
    ''' the month, and strDate keeps the month as passed in.
    ''' </summary>
    Private Structure srtCdtn
        Dim srtShisetsu As clsBasePrint.CdtnSub_No
        Dim strDate As String
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt
        Dim srtShokushu As clsBasePrint.CdtnSub_No
        Dim srtEda As clsBasePrint.CdtnSub_No
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
    End Structure

#End Region

#Region "メンバー"

    Private pri_srtCdtn As srtCdtn '条件

#End Region

#Region "コンストラクタ"

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' This must be created before the ratio helper on the next line, because that constructor
        ' takes it as its argument.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
        pri_clsPrintFuncEiyoHiritu = New clsPrintFuncEiyoHiritu(pro_clsHPrintFunc)

        '行情報設定
        pro_intRowStartItem = c_list.row_start_item
        pro_intRowMax = c_list.row_max
        ' Fixed row number for the end of the nutrient format. It is not derived from c_list.
        pro_intRowEndEiyoFmt = 41

        '列情報設定
        pro_intCol_eiyo_start = c_list_col.eiyo_start
        pro_intCol_eiyo_interval = c_list_col.eiyo_interval

    End Sub

#End Region

#Region "条件設定"

    ''' <summary>
    ''' Stores all conditions into pri_srtCdtn. It must be called before printing, since data fetch,
    ''' header and footer all read these values.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String _
                               , ByVal prm_strDate As String _
                               , ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String _
                               , ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String _
                               , ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String _
                               )

        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        ' prm_strDate is a year-month in yyyyMM form. Appending "01" gives the first day in
        ' yyyyMMdd, and the next line gets the month's last day in the same format, so the pair
        ' bounds the SQL date range.
        pri_srtCdtn.srtDate.strS = prm_strDate & "01"
        pri_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))
        pri_srtCdtn.strDate = prm_strDate

        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm

        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm

        ' Fixes the leftover-food setting to "no" for this list.
        subSetCdtnZanshoku(clsEnum.e_zanshoku.no)

    End Sub

#End Region

#Region "初期処理"

    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            ' The base initialisation runs first, and its result is the return value.
            fncOvrInitBefore = MyBase.fncOvrInitBefore

            ' Resets the ratio helper before a print so that its sums start fresh.
            pri_clsPrintFuncEiyoHiritu.subSetInit(True)

        Catch ex As clsShard.ThrowException
            ' Same pattern in every method: a ThrowException gets this class and method appended
            ' to its route and is rethrown, and any other exception is wrapped in a new
            ' ThrowException.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

#End Region

#Region "データ取得"

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try

            ' Actual-result menus read the p_Print3_jsk data kind, and every other menu kind reads
            ' p_Print3_yti.
            Dim intDataKind As clsEnum.e_data_kind = CType(IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print3_jsk, clsEnum.e_data_kind.p_Print3_yti), clsEnum.e_data_kind)

            ' The table name is made from the menu kind's entry in pro_strKonKind, which is
            ' indexed by the enum's integer value.
            Dim strKonKind As String = "T_献立" & Me.pro_strKonKind(CInt(pri_srtCdtn.intKonKind)) & "料理"

            Dim strWhere As String
            ' -1 is passed for the last filter, and the WHERE clause covers the facility, the
            ' month's date range, the meal type and the selection.
            strWhere = pro_clsHPrintFunc.fncGetSqlWhere(strKonKind, pri_srtCdtn.srtShisetsu.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, _
                                        pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, -1)

            ' The data kind and WHERE clause are the only criteria given, and the DB kind is cast
            ' from 0.
            Return pro_clsDb.fncGetTblData(intDataKind, "", strWhere, "", "", "", CType(0, clsEnum.e_db_kind))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

#End Region

#Region "ヘッダ部"

    ''' <summary>
    ''' Header layout: row 1 title and seal, row 2 facility, row 3 print date plus month, menu kind,
    ''' meal type and selection, row 5 nutrient names, row 7 units. Row 7 sits directly above the
    ''' first detail row, 8.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            Dim intRow As Integer
            Dim intCol As Integer

            intCol = 0


            intRow = 1

            '■タイトル↓
            subHeadItemSetTitle(c_header_col.title, intRow, "")
            ' The seal goes at column 17 with a horizontal offset of -1 and a vertical offset of
            ' 0.
            subHeadItemSetOuin(c_header_col.ouin, intRow, CType(c_header_col.ouin_offx, Single), 0)

            '■項目↓-------------------------------------------------------------------------------
            intRow = intRow + 1

            subHeadItemSetItem(c_header_col.shisetsu, intRow, pri_srtCdtn.srtShisetsu.strNm, False)

            intRow = intRow + 1

            '発行年月(施設の下段に帯情報側で出力させる）
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)

            '献立年月(日無し)
            subHeadItemSetItem(c_header_col.date_YM, intRow, pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True), False)

            '種類
            subHeadItemSetItem(c_header_col.shurui, intRow, pri_srtCdtn.strKonKindNm, False)

            '食種
            subHeadItemSetItem(c_header_col.shokushu, intRow, pri_srtCdtn.srtShokushu.strNm, False)

            '給食回数
            subHeadItemSetItem(c_header_col.sel, intRow, pri_srtCdtn.srtEda.strNm, False)

            '■栄養値名↓-----------------------------------------------------------------
            intRow = intRow + 2
            ' Nutrient names start at column 4 and step one column each, matching the detail and
            ' footer columns.
            subHeadItemSetEiyoNm(intRow, c_list_col.eiyo_start, c_list_col.eiyo_interval)

            '■栄養単位名↓-----------------------------------------------------------------
            intRow = intRow + 2
            subHeadItemSetEiyoTani(intRow, c_list_col.eiyo_start, c_list_col.eiyo_interval)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region

#Region "明細"

    ''' <summary>
    ''' Rows are grouped by 献立日 and assumed to come sorted by that date. A day's summary row is
    ''' written only when the next different date appears, or after the loop for the last day, and
    ''' nutrients are fetched once per distinct day, not per row.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try

            Dim strOldYMD As String
            strOldYMD = ""

            Dim dblDayHitoriG As Double
            dblDayHitoriG = 0
            Dim dblDayEiyo() As Double
            ' Sized to pro_intEiyoMax so that index i matches nutrient column 4 + i.
            ReDim dblDayEiyo(pro_intEiyoMax - 1)

            Dim TotalHitoriG As Double
            TotalHitoriG = 0
            Dim TotalEiyo() As Double
            ReDim TotalEiyo(pro_intEiyoMax - 1)

            Dim intDayCnt As Integer
            intDayCnt = 0

            ' Formats the page for 31 detail rows.
            subPageFormat(c_list.row_max)

            Dim dr As System.Data.DataRow

            Dim strday As String
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                '行の取得

                dr = prm_dt.Rows(i)

                strday = dr("献立日").ToString

                ' Only the first row of each new date does work here. Further rows with the same
                ' date only advance the progress bar.
                If strday <> strOldYMD Then

                    ' Skipped for the very first row, since no previous day has been collected
                    ' yet.
                    If strOldYMD <> "" Then
                        '集計行設定
                        subSetMeisaiData(dblDayHitoriG, dblDayEiyo)

                        ' Moves to the next detail row. The new day's number and weekday are
                        ' written to this row, and the day's totals are written to it later.
                        pro_intRowCnt = pro_intRowCnt + 1
                        '==========================================

                        '初期化
                        dblDayHitoriG = 0
                        ' Starts the next day's array at all zeros. The monthly totals are not
                        ' reset.
                        ReDim dblDayEiyo(pro_intEiyoMax - 1)
                    End If
                    ' Characters 7 and 8 of the yyyyMMdd string are the day. For example, "…07" is
                    ' parsed to 7.
                    subDataItemSet(CInt(c_list_col.konday_start), pro_intRowCnt _
                                   , Integer.Parse(strday.Substring(6, 2)), CType(clsEnum.e_color.shiroBase, xlColor))

                    ' Parsed with the exact yyyyMMdd pattern. A date in any other form throws, and
                    ' the error is wrapped by the catch below.
                    Dim yyyyMMdd As Date = DateTime.ParseExact(strday, "yyyyMMdd", Nothing)
                    ' 曜日の設定
                    subDataItemSet(CInt(c_list_col.konday_start + 1), pro_intRowCnt _
                                   , pro_clsDate.fncGetYoubiName(yyyyMMdd, clsEnum.e_week_fmt.str1), False, CType(clsEnum.e_color.shiroBase, xlColor), CType(clsEnum.e_color.shiroBase, xlColor))

                    '栄養素情報の合計値算出＆ペーパーへの設定
                    fncGetEiyo(strday, dblDayEiyo, dblDayHitoriG, TotalEiyo, TotalHitoriG)

                    '比率用値の集計
                    pri_clsPrintFuncEiyoHiritu.subSumEiyo(pri_srtCdtn.srtShisetsu.intNo _
                                        , strday _
                                        , pri_srtCdtn.srtShokushu.intNo _
                                        , pri_srtCdtn.srtEda.intNo _
                                        , 0 _
                                        , pri_srtCdtn.intKonKind)


                    ' Counts distinct menu days only. The footer divides the monthly totals by
                    ' this count to get averages.
                    intDayCnt = intDayCnt + 1
                End If

                strOldYMD = strday
                ' If the progress bar stops, the sub returns at once, without the last day's row
                ' or the footer.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next i

            '集計行設定
            subSetMeisaiData(dblDayHitoriG, dblDayEiyo)

            'フッター設定
            subSetFooter(intDayCnt, TotalHitoriG, TotalEiyo)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Fetches one day's nutrients and per-person grams for the stored conditions. Both are added
    ''' to the day accumulators and to the monthly totals, which are passed by reference. Raw values
    ''' are summed, and the decimal-formatted copy is what the function returns.
    ''' </summary>
    Private Function fncGetEiyo(ByVal prm_strDate As String, ByRef prm_DayEiyo() As Double, ByRef prm_DayHitoriBunG As Double, ByRef prm_TotalEiyo() As Double, ByRef prm_TotalHitoriBunG As Double) As Double()

        Try

            Dim wk_d_Eiyo() As Double
            Dim wk_d_dispEiyo() As Double
            Dim wk_dHitori As Double
            Dim wk_cnt As Integer

            ' wk_dHitori is passed into this call, and its value after the call is what gets added
            ' to the day and month gram totals.
            wk_d_Eiyo = pro_clsCom.fncGetKonEiyokaSisetu(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, 0 _
                                                            , pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo _
                                                            , prm_strDate, -1, pro_sys_inf.netu, wk_dHitori, pri_srtCdtn.intKonKind _
                                                            , clsEnum.e_zanshoku.no, "", "", 0, Nothing, Nothing)

            '小数点桁合わせ
            wk_d_dispEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(wk_d_Eiyo, pro_srtEiyoInfo, Nothing)


            ' The same amount goes into both the day and the month accumulators, so the monthly
            ' totals equal the sum of all printed day rows.
            prm_DayHitoriBunG = prm_DayHitoriBunG + wk_dHitori
            prm_TotalHitoriBunG = prm_TotalHitoriBunG + wk_dHitori

            '合計を算出
            For wk_cnt = 0 To wk_d_Eiyo.Length - 1

                ' The loop runs over the length of the fetched array, and each index lines up with
                ' the arrays sized in subOvrDataSet.
                prm_DayEiyo(wk_cnt) = prm_DayEiyo(wk_cnt) + wk_d_Eiyo(wk_cnt)
                prm_TotalEiyo(wk_cnt) = prm_TotalEiyo(wk_cnt) + wk_d_Eiyo(wk_cnt)

            Next

            Return wk_d_dispEiyo

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    '明細の集計行部
    Private Sub subSetMeisaiData(ByVal prm_DayHitoriG As Double, ByVal prm_DayEiyo() As Double)

        Try

            ' Writes one day's totals on the current row: grams in column 3, nutrients from column
            ' 4. A bottom border across columns 1 to 21 then separates the days.
            Dim intCnt As Integer

            '1人g
            subDataItemSet(c_list_col.hitorig, pro_intRowCnt, prm_DayHitoriG)

            '[栄養素桁数ループ(20)]
            For intCnt = 0 To pro_intEiyoMax - 1
                ' Nutrient i goes to column 4 + i.
                subDataItemSet(c_list_col.eiyo_start + intCnt, pro_intRowCnt, prm_DayEiyo(intCnt))
            Next

            '日付の下に線を入れる
            subSetLineBottom(c_list_col.konday_start, c_list.col_max, pro_intRowCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Footer: row 39 holds the totals, 40 the daily averages, 41 the standard values, 42 the
    ''' sufficiency rates against those standards, and 45 the energy ratios plus the SMP ratio.
    ''' </summary>
    Private Sub subSetFooter(ByVal prm_intDayCnt As Integer _
                                  , ByVal prm_TotalHitoriG As Double _
                                  , ByVal prm_TotalEiyo() As Double)


        Try

            ' The same value as c_list.row_start_footer, written as a literal.
            Dim intFooterRow As Integer = 39
            Dim dH As Double

            Dim dblHeikin As Double
            Dim dblHiritu As Double
            Dim dblKijunchi() As Double
            Dim dblKicitsu As Double
            Dim dblHiruYoru(3) As Double

            Dim strDate As String
            strDate = pri_srtCdtn.strDate

            ' Returns the standard value for each nutrient for the facility and meal type. dH, as
            ' left by this call, is used as the per-person gram standard.
            dblKijunchi = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, Nothing, dH _
                                                 , pri_srtCdtn.srtShokushu.intNo)


            subDataItemSet(c_list_col.hitorig, intFooterRow, prm_TotalHitoriG)
            ' Average grams per menu day, rounded to 2 decimals. For example, a total of 1000 g
            ' over 20 days gives 50.
            dblHeikin = pro_clsPrintFunc.fncGetHeikin(prm_TotalHitoriG, prm_intDayCnt, CDec(2))
            subDataItemSet(c_list_col.hitorig, intFooterRow + 1, dblHeikin)
            subDataItemSet(c_list_col.hitorig, intFooterRow + 2, dH)
            ' The average is compared with the gram standard to give the sufficiency rate.
            dblHiritu = pro_clsPrintFunc.fncGetJusokuRitu(dblHeikin, CDec(dH))
            subDataItemSet(c_list_col.hitorig, intFooterRow + 3, dblHiritu)


            '[栄養素桁数ループ(20)]
            For intCnt As Integer = 0 To pro_intEiyoMax - 1
                '合計値
                subDataItemSet(c_list_col.eiyo_start + intCnt, intFooterRow, prm_TotalEiyo(intCnt))
                '平均値
                dblHeikin = pro_clsPrintFunc.fncGetHeikin(prm_TotalEiyo(intCnt), prm_intDayCnt, pro_srtEiyoInfo(intCnt).deci_keta)
                ' Each nutrient's average is rounded to that nutrient's own deci_keta.
                subDataItemSet(c_list_col.eiyo_start + intCnt, intFooterRow + 1, dblHeikin)
                '[基準比率]
                subDataItemSet(c_list_col.eiyo_start + intCnt, intFooterRow + 2, dblKijunchi(intCnt))
                '充足率
                dblHiritu = pro_clsPrintFunc.fncGetJusokuRitu(dblHeikin, CDec(dblKijunchi(intCnt)))
                subDataItemSet(c_list_col.eiyo_start + intCnt, intFooterRow + 3, dblHiritu)

            Next

            Dim intRowBase As Integer
            ' The ratio row is three rows below the sufficiency-rate row (42 + 3 = 45).
            intRowBase = intFooterRow + 6

            '比率の取得
            dblKicitsu = Me.pri_clsPrintFuncEiyoHiritu.fncGetRatio(1)
            ' Ratio indexes 1, 2 and 3 go to columns 8, 10 and 12. Index 6 goes to column 14 and
            ' index 4 to column 16.
            subDataItemSet(c_footer_col.kokumotsu, intRowBase, dblKicitsu)
            dblKicitsu = Me.pri_clsPrintFuncEiyoHiritu.fncGetRatio(2)
            subDataItemSet(c_footer_col.tansuikabutsu, intRowBase, dblKicitsu)
            dblKicitsu = Me.pri_clsPrintFuncEiyoHiritu.fncGetRatio(3)
            subDataItemSet(c_footer_col.shishitsu, intRowBase, dblKicitsu)
            dblKicitsu = Me.pri_clsPrintFuncEiyoHiritu.fncGetRatio(6)
            subDataItemSet(c_footer_col.tanpaku_e, intRowBase, dblKicitsu)
            dblKicitsu = Me.pri_clsPrintFuncEiyoHiritu.fncGetRatio(4)
            subDataItemSet(c_footer_col.tanpaku_d, intRowBase, dblKicitsu)
            dblKicitsu = Me.pri_clsPrintFuncEiyoHiritu.fncGetRatio(5)
            ' Ratio index 5 goes to column 18.
            subDataItemSet(c_footer_col.shishitsu_d, intRowBase, dblKicitsu)


            Dim intSmp As Integer
            ' Collects the three SMP ratio parts in indexes 1 to 3 of dblHiruYoru. Index 0 is not
            ' used.
            For intSmp = 1 To 3
                'SMP
                dblKicitsu = Me.pri_clsPrintFuncEiyoHiritu.fncGetRatioSMP(intSmp)
                ' Both branches leave the same value, so each part is stored as returned.
                If dblKicitsu = 0 Then
                    dblHiruYoru(intSmp) = 0
                Else
                    dblHiruYoru(intSmp) = dblKicitsu
                End If
            Next
            ' Each part is formatted with "#0.0" and the parts are joined with " : ". For example,
            ' 2.5, 3 and 0 print as "2.5 : 3.0 : 0.0" in column 20.
            subDataItemSet(c_footer_col.smp, intRowBase, dblHiruYoru(1).ToString("#0.0") & " : " & dblHiruYoru(2).ToString("#0.0") & " : " & dblHiruYoru(3).ToString("#0.0"), False, CType(clsEnum.e_color.shiroBase, xlColor), CType(clsEnum.e_color.shiroBase, xlColor))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region

End Class
