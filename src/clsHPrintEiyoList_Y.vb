' Builds a month-by-month nutrition report for one facility, meal type and menu branch over a
' range of months, from either actual or planned menu data. subSetCondition must run first: it
' stores the search keys and widens the month range into the day range that fncOvrGetDataTable
' uses to fetch menu rows. subOvrDataSet then walks those rows, adding each date's per-person
' weight and nutrient values into month subtotals, which subSetMeisai writes, and into
' whole-period totals, which subSetFooter and subSetFooterData write. A single
' clsPrintFuncEiyoHiritu instance is initialised in fncOvrInitBefore, fed once per date while rows
' are read, and asked for five ratios in the footer, so those steps must run in that order. The
' private enums hold the sheet positions, and the constructor copies them into base class fields.
Imports ComCalLib.clsHPrintFunc
Imports AdvanceSoftware.VBReport7

''' <summary>
''' clsHPrintEiyoList_Y
''' 給食栄養価_帳票クラス（前期高齢）
''' ・データを取得する
''' </summary>
''' <remarks></remarks>
Public Class clsHPrintEiyoList_Y
    Inherits clsPrintEiyoList_Y

    ''' <summary>分割用クラス</summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>栄養比率集計/計算クラス</summary>
    Private pri_clsPrintFuncEiyoHiritu As clsPrintFuncEiyoHiritu

    ''' <summary>検索条件構造体</summary>
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' パラメータコンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first, so the base fields assigned below already exist and
        ' these values replace whatever the base set.
        MyBase.New(prm_form)
        ' The ratio helper is built from pro_clsHPrintFunc, so that object must be created first;
        ' pro_clsHPrintFunc itself receives this instance.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
        pri_clsPrintFuncEiyoHiritu = New clsPrintFuncEiyoHiritu(pro_clsHPrintFunc)

        ' Copies this report's layout into the base class fields it reads. The end row of the
        ' nutrient format is the standard row (23), the same value as pro_intRow_kijun below.
        pro_intRowStartItem = c_list.row_start_item
        pro_intRowEndEiyoFmt = c_list_row.kijun
        pro_intColMax = c_list.col_max

        pro_intCol_month = c_list_col.month
        pro_intCol_daycnt = c_list_col.daycnt
        pro_intCol_hitorig = c_list_col.hitorig
        pro_intCol_eiyo_start = c_list_col.eiyo_start
        pro_intCol_eiyo_interval = c_list_col.eiyo_interval
        ' Day count and weight total both map to row 21. They do not collide because the count
        ' goes in the month column (1) and the weight total goes in column 3.
        pro_intRow_goukei_day = c_list_row.goukei_day
        pro_intRow_goukei = c_list_row.goukei
        pro_intRow_average = c_list_row.average
        pro_intRow_kijun = c_list_row.kijun
        pro_intRow_juusoku = c_list_row.juusoku
        pro_blnNetuEiyo = False
    End Sub

    ''' <summary>
    ''' 検索条件の設定
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_strShisetsuNm">施設名</param>
    ''' <param name="prm_strDateS">開始日</param>
    ''' <param name="prm_strDateE">終了日</param>
    ''' <param name="prm_intShokushuNo">食種番号</param>
    ''' <param name="prm_strShokushuNm">食種名</param>
    ''' <param name="prm_intSelNo">献立番号</param>
    ''' <param name="prm_strSelNm">献立名</param>
    ''' <param name="prm_intKonKind">実績/予定区分</param>
    ''' <param name="prm_strKonKindNm">実績/予定区分名称</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String, ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                               ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String)

        '施設設定
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        '年月範囲設定
        pri_srtCdtn.srtDate_YM.strS = prm_strDateS
        ' srtDate_YM keeps the months exactly as given (yyyyMM) for the header text, while srtDate
        ' below becomes a full day range for the query.
        pri_srtCdtn.srtDate_YM.strE = prm_strDateE

        '日付範囲設定
        pri_srtCdtn.srtDate.strS = prm_strDateS & "01"
        ' The start month gets "01" appended, and the end month becomes its last day in yyyyMMdd
        ' form. A range that starts and ends in the same month therefore fetches day 01 through
        ' that month's last day.
        pri_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDateE, clsEnum.e_date_type.text, "yyyyMMdd"))

        '食種設定
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        '枝番設定
        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm

        '実績/予定区分設定
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm

        '残食条件
        subSetCdtnZanshoku(clsEnum.e_zanshoku.no)
    End Sub

    ''' <summary>
    ''' 初期処理_前
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' Returns the base initialisation result, then initialises the ratio helper with False
            ' before any date is summed into it.
            fncOvrInitBefore = MyBase.fncOvrInitBefore()

            'ｵｰﾊﾞｰﾗｯﾌﾟ
            pri_clsPrintFuncEiyoHiritu.subSetInit(False)

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this class and method appended to its route and is rethrown.
            ' Any other exception is wrapped in a new ThrowException with the same route, so
            ' callers see only ThrowException. Every method here closes with this pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' DataTableの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            ' The actual (jisseki) kind reads p_Print4_jsk, and every other kind reads
            ' p_Print4_yti. IIf evaluates both arguments, which costs nothing here because both
            ' are enum constants.
            Dim dataKind As clsEnum.e_data_kind = CType(IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print4_jsk, clsEnum.e_data_kind.p_Print4_yti), clsEnum.e_data_kind)
            ' The table name is 献立 data with the suffix chosen by kind. This keeps the filter
            ' built against the same kind as dataKind.
            Dim strTbl As String = "T_献立" & pro_strKonKind(pri_srtCdtn.intKonKind)
            ' Filters by facility, by the full day range from subSetCondition, by meal type and by
            ' branch, with -1 passed for the last key.
            Dim strWhere As String = pro_clsHPrintFunc.fncGetSqlWhere(strTbl, pri_srtCdtn.srtShisetsu.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, _
                                                                      pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, -1)

            ' Only the where clause is supplied; the other arguments are empty strings.
            fncOvrGetDataTable = pro_clsDb.fncGetTblData(dataKind, "", strWhere, "", "", "")

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' ヘッダー項目設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Dim intRow As Integer = 0
        Dim intCol As Integer = 0

        Try
            ' intCol is used as a running position rather than a column: 1 for the title and seal,
            ' 2 for the facility, 3 for the print date and all search conditions, 5 for nutrient
            ' names and 7 for units. Several items share a position and differ only by their enum
            ' value.
            intCol = 1
            'ﾀｲﾄﾙ
            subHeadItemSetTitle(c_header_col.title, intCol, "")
            'ｵｰﾊﾞｰﾗｯﾌﾟ
            subHeadItemSetOuin(c_header_col.ouin, intCol, 1, 0)
            intCol += 1

            '施設名
            subHeadItemSetItem(c_header_col.shisetsu, intCol, pri_srtCdtn.srtShisetsu.strNm, False)
            intCol += 1
            '印刷年月日
            subHeadItemSetPrintDate(c_header_col.print_date, intCol)
            '検索条件：年月日
            subHeadItemSetItem(c_header_col.date_YM, intCol, fncGetYmdJp(pri_srtCdtn.srtDate_YM, False, False), False)
            '検索条件：献立種類
            subHeadItemSetItem(c_header_col.shurui, intCol, pri_srtCdtn.strKonKindNm, False)
            '検索条件：食種
            subHeadItemSetItem(c_header_col.shokushu, intCol, pri_srtCdtn.srtShokushu.strNm, False)
            '検索条件：枝番
            subHeadItemSetItem(c_header_col.sel, intCol, pri_srtCdtn.srtEda.strNm, False)
            intCol += 2

            '栄養価
            subHeadItemSetEiyoNm(intCol, c_list_col.eiyo_start, 1)
            intCol += 2
            '単位
            subHeadItemSetEiyoTani(intCol, c_list_col.eiyo_start, 1)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <param name="prm_dt">データ</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' strBfMonth and strBfDate hold the previous row's month and date keys. An empty value
        ' means no row has been read yet.
        Dim strBfMonth As String = "", strBfDate As String = ""
        Dim lngCntDay As Long = 0, lngCntDayAll As Long = 0 'ページ内日数, 全体日数
        Dim dblHitoriG As Double = 0 'ページ内人数
        Dim dblHitoriGAll As Double = 0
        ' Plain arrays hold the current month's subtotals and are reset at each month change. The
        ' All arrays and counters run across the whole period and feed the footer.
        Dim dblEiyo(pro_intEiyoMax) As Double, dblEiyoAll(pro_intEiyoMax) As Double
        Dim dblEiyoNetu(pro_intEiyoMax) As Double, dblEiyoAllNetu(pro_intEiyoMax) As Double

        Dim dr As DataRow
        Dim i As Integer
        Dim strDate As String, strDateKon As String
        Dim dblEiyoTbl() As Double, dblEiyoTblNetu() As Double
        Dim dblHitoriGTbl As Double
        Dim j As Integer

        Try
            '帳票の書式を設定
            subPageFormat()

            ' Steps the row counter back one because subSetMeisai writes at pro_intRowCnt + 1. The
            ' first month then lands on the row the counter held after subPageFormat, and each
            ' later month lands one row lower after the increment below.
            pro_intRowCnt -= 1

            ' Needs at least one row. With an empty table, strBfMonth stays empty and the final
            ' subSetMeisai call cannot take a month number from it.
            For i = 0 To prm_dt.Rows.Count - 1
                dr = prm_dt.Rows(i)
                ' The first six characters of 献立日 give the month key (yyyyMM), and the full value
                ' is the date key.
                strDate = Left(CStr(dr.Item("献立日")), 6).ToString
                strDateKon = dr.Item("献立日").ToString

                '出力する日付が変わる時がある
                If strDate <> strBfMonth And strBfMonth <> "" Then
                    ' A month change first writes the finished month's subtotals to its row, then
                    ' clears them so the new month starts at zero. The first row skips this block
                    ' because strBfMonth is still empty.
                    subSetMeisai(strBfMonth, dblHitoriG, dblEiyo, dblEiyoNetu, lngCntDay)
                    '改ページ
                    lngCntDay = 0
                    dblHitoriG = 0
                    ReDim dblEiyo(pro_intEiyoMax)
                    ReDim dblEiyoNetu(pro_intEiyoMax)
                    ' Moves to the next detail row only after the previous month has been written.
                    pro_intRowCnt += 1

                End If

                '献立の日付が変わる時がある
                If strDateKon <> strBfDate Then

                    '栄養価取得
                    dblEiyoTbl = fncGetEiyo(strDateKon, pro_sys_inf.netu, dblHitoriGTbl)
                    '単位変換した後じゃないと値が変わってしまう為追加
                    dblEiyoTblNetu = dblEiyoTbl
                    ' Values are fetched and added only when the date differs from the previous
                    ' row's date, so several rows for one date count once. Rows of one date must
                    ' therefore be adjacent, meaning the table is ordered by 献立日. dblHitoriGTbl
                    ' was filled through fncGetEiyo's ByRef argument.
                    dblHitoriG += dblHitoriGTbl
                    dblHitoriGAll += dblHitoriGTbl

                    For j = 0 To pro_intEiyoMax - 1
                        '温冷の場合加算
                        If pro_srtEiyoInfo(j).netu_no > 0 Then
                            ' dblEiyoTblNetu was assigned the same array reference as dblEiyoTbl,
                            ' so it holds the same values. The netu totals take only items whose
                            ' netu_no is above zero, while every item goes into dblEiyo and
                            ' dblEiyoAll.
                            dblEiyoNetu(j) += dblEiyoTblNetu(j)
                            dblEiyoAllNetu(j) += dblEiyoTblNetu(j)
                        End If
                        dblEiyo(j) += dblEiyoTbl(j)
                        dblEiyoAll(j) += dblEiyoTbl(j)

                    Next
                    '栄養比率集計
                    pri_clsPrintFuncEiyoHiritu.subSumEiyo(pri_srtCdtn.srtShisetsu.intNo, strDateKon, _
                                                          pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, 0, pri_srtCdtn.intKonKind)
                    ' The ratio helper has just been fed this date with the stored keys, 0 and the
                    ' kind. lngCntDay counts distinct dates in the current month, and lngCntDayAll
                    ' counts them across the period; these become the day column and the footer
                    ' divisor.
                    lngCntDay += 1
                    lngCntDayAll += 1
                End If
                ' Both keys are updated on every row, not only on changes, so each comparison is
                ' made against the immediately preceding row.
                strBfMonth = strDate
                strBfDate = strDateKon

                ' If the progress step returns False, the method leaves at once, and neither the
                ' current month's row nor the footer is written.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next

            '明細出力
            subSetMeisai(strBfMonth, dblHitoriG, dblEiyo, dblEiyoNetu, lngCntDay)

            'フッダー出力
            subSetFooter(lngCntDayAll, dblHitoriGAll, dblEiyoAll, dblEiyoAllNetu)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 栄養価を取得する
    ''' </summary>
    ''' <param name="prm_strDate"></param>
    ''' <param name="prm_blnNetu"></param>
    ''' <param name="prm_hitoriBunG">1人分重量</param>
    ''' <returns>栄養価</returns>
    ''' <remarks></remarks>
    Private Function fncGetEiyo(ByVal prm_strDate As String, ByVal prm_blnNetu As Boolean, ByRef prm_hitoriBunG As Double) As Double()
        Dim dbleiyo() As Double
        Try
            ' Asks pro_clsCom for the facility's nutrient values of one date, using the stored
            ' meal type, branch and kind, with e_zanshoku.no and with 0, -1, empty strings and
            ' Nothing for the other keys. prm_hitoriBunG is passed on ByRef so that call can fill
            ' the caller's per-person weight.
            dbleiyo = pro_clsCom.fncGetKonEiyokaSisetu(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, 0, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, _
                                                       prm_strDate, -1, prm_blnNetu, prm_hitoriBunG, pri_srtCdtn.intKonKind, clsEnum.e_zanshoku.no, _
                                                       "", "", 0, Nothing, Nothing)
            ' The raw array goes through fncEiyoDecKetaFormat with the same item info before it is
            ' returned, so subOvrDataSet adds the processed values, not the raw ones.
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dbleiyo, pro_srtEiyoInfo, Nothing)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' フッターデータの設定
    ''' </summary>
    ''' <param name="prm_lngDayCnt">全体対象期間日数</param>
    ''' <param name="prm_dblHitoriG">全体人重量計</param>
    ''' <param name="prm_dblEiyo">全体栄養素計</param>
    ''' <param name="prm_dblEiyoNetu"></param>
    ''' <remarks></remarks>
    Private Sub subSetFooter(ByVal prm_lngDayCnt As Long, ByVal prm_dblHitoriG As Double, _
                              ByVal prm_dblEiyo() As Double, ByVal prm_dblEiyoNetu() As Double)
        Dim dblKijun() As Double
        Dim dblHitoriGKijun As Double
        Dim dblHiritu As Double = 0
        Dim i As Integer

        Try
            ' Fetches the standard values, plus the standard per-person weight through a ByRef
            ' argument, for the facility and meal type. These are written with the totals by
            ' subSetFooterData, and the five ratios follow.
            dblHiritu = 0

            '基準値の取得
            dblKijun = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, Nothing, dblHitoriGKijun, pri_srtCdtn.srtShokushu.intNo)

            'フッタデータ設定
            subSetFooterData(prm_lngDayCnt, dblHitoriGKijun, dblKijun, prm_dblHitoriG, prm_dblEiyo, prm_dblEiyoNetu)

            'エネルギー比率
            i = c_list_row.hiritu
            '全体比
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(1)
            subDataItemSet(c_footer_col.kokumotsu, i, dblHiritu)
            ' Ratio indexes 1 to 5 map in order to columns 8, 11, 14, 17 and 20 of row 27
            ' (c_list_row.hiritu). All five come from the helper that subOvrDataSet fed once per
            ' date.
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(2)
            subDataItemSet(c_footer_col.tansuikabutsu, i, dblHiritu)
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(3)
            subDataItemSet(c_footer_col.shishitsu, i, dblHiritu)
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(4)
            subDataItemSet(c_footer_col.tanpaku_d, i, dblHiritu)
            dblHiritu = pri_clsPrintFuncEiyoHiritu.fncGetRatio(5)
            subDataItemSet(c_footer_col.shishitsu_d, i, dblHiritu)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 明細データを設定する
    ''' </summary>
    ''' <param name="prm_strYm">印刷年月</param>
    ''' <param name="prm_dblHitoriG">１人重量</param>
    ''' <param name="prm_dblEiyo">栄養素</param>
    ''' <param name="prm_dblEiyoNetu">栄養素（温冷用）</param>
    ''' <param name="prm_lngDayCnt">日付</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subSetMeisai(ByVal prm_strYm As String, ByVal prm_dblHitoriG As Double, _
                                    ByVal prm_dblEiyo() As Double, ByVal prm_dblEiyoNetu() As Double, _
                                    Optional ByVal prm_lngDayCnt As Long = -1)
        Dim lngDayCnt As Long
        Dim i As Integer

        ' Writes one month at row pro_intRowCnt + 1. The month number is parsed from the fifth and
        ' sixth characters of the yyyyMM key, so a key ending in "04" shows 4, and prm_strYm must
        ' be at least six characters long.
        Try
            '月
            subDataItemSet(pro_intCol_month, pro_intRowCnt + 1, Integer.Parse(prm_strYm.Substring(4, 2)))
            ' The default of -1 means no count was given and writes 0; any other value is written
            ' as given.
            lngDayCnt = 0

            '日
            If prm_lngDayCnt = -1 Then
            Else
                lngDayCnt = prm_lngDayCnt
            End If

            subDataItemSet(pro_intCol_daycnt, pro_intRowCnt + 1, lngDayCnt)
            '1人重量
            subDataItemSet(pro_intCol_hitorig, pro_intRowCnt + 1, prm_dblHitoriG)

            '栄養素
            For i = 0 To pro_intEiyoMax - 1
                ' Item i goes to column 4 + i; for example, the third item (i = 2) lands in column
                ' 6.
                subDataItemSet(pro_intCol_eiyo_start + i, pro_intRowCnt + 1, prm_dblEiyo(i))
            Next

            ' Closes the row with a bottom border across columns 1 to pro_intColMax (21), using
            ' the fixed style and color values.
            subSetLineBottom(1, pro_intColMax, pro_intRowCnt + 1, CType(16777216, BorderStyle), CType(1879048200, xlColor), False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' フッターの内容を設定
    ''' </summary>
    ''' <param name="prm_lngDayCnt">対象の日数</param>
    ''' <param name="prm_dblKijunHitorig">基準値1人重量</param>
    ''' <param name="prm_dblKijun">基準値</param>
    ''' <param name="prm_dblHitoriG">1人重量</param>
    ''' <param name="prm_dblEiyo"></param>
    ''' <param name="prm_dblEiyoNetu"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subSetFooterData(ByVal prm_lngDayCnt As Long, ByVal prm_dblKijunHitorig As Double, _
                                ByVal prm_dblKijun() As Double, ByVal prm_dblHitoriG As Double, _
                                ByVal prm_dblEiyo As Double(), ByVal prm_dblEiyoNetu As Double())
        Dim dblHeikin As Double, dblJusoku As Double
        Dim i As Integer

        Try
            ' Footer rows are fixed: totals on row 21, averages on 22, standards on 23 and fill
            ' rates on 24. The day count shares row 21 but sits in the month column.
            dblHeikin = 0 : dblJusoku = 0

            '出力する日数
            subDataItemSet(pro_intCol_month, pro_intRow_goukei_day, prm_lngDayCnt)

            '1人重量合計
            subDataItemSet(pro_intCol_hitorig, pro_intRow_goukei, prm_dblHitoriG)
            '1人重量平均
            dblHeikin = pro_clsPrintFunc.fncGetHeikin(prm_dblHitoriG, prm_lngDayCnt, 2D)
            ' The weight average passes 2 as the digit argument of fncGetHeikin, while the
            ' nutrient averages below pass each item's deci_keta.
            subDataItemSet(pro_intCol_hitorig, pro_intRow_average, dblHeikin)
            '1人重量基準値
            subDataItemSet(pro_intCol_hitorig, pro_intRow_kijun, prm_dblKijunHitorig)
            '1人重量充足率
            dblJusoku = pro_clsPrintFunc.fncGetJusokuRitu(dblHeikin, CDec(prm_dblKijunHitorig))
            ' The fill rate compares the average from the previous step, not the raw total, with
            ' the standard weight.
            subDataItemSet(pro_intCol_hitorig, pro_intRow_juusoku, dblJusoku)

            ' Each nutrient i repeats the same four rows in column 4 + i and reads prm_dblKijun at
            ' the same index. The standard array must therefore follow pro_srtEiyoInfo's item
            ' order, which holds because fncGetKijun received that same info.
            For i = 0 To pro_intEiyoMax - 1
                '栄養素合計
                subDataItemSet(pro_intCol_eiyo_start + i, pro_intRow_goukei, prm_dblEiyo(i))
                '栄養素平均
                dblHeikin = pro_clsPrintFunc.fncGetHeikin(prm_dblEiyo(i), prm_lngDayCnt, CDec(pro_srtEiyoInfo(i).deci_keta))
                subDataItemSet(pro_intCol_eiyo_start + i, pro_intRow_average, dblHeikin)
                '栄養素基準値
                subDataItemSet(pro_intCol_eiyo_start + i, pro_intRow_kijun, prm_dblKijun(i))
                '栄養素充足率
                dblJusoku = pro_clsPrintFunc.fncGetJusokuRitu(dblHeikin, CDec(prm_dblKijun(i)))
                subDataItemSet(pro_intCol_eiyo_start + i, pro_intRow_juusoku, dblJusoku)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 検索条件保持構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtCdtn
        ''' <summary>施設</summary>
        Dim srtShisetsu As clsBasePrint.CdtnSub_No
        ''' <summary>年月（範囲）</summary>
        Dim srtDate_YM As clsBasePrint.CdtnSub_RangeDt
        ''' <summary>期間（範囲）</summary>
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt
        ''' <summary>食種</summary>
        Dim srtShokushu As clsBasePrint.CdtnSub_No
        ''' <summary>献立</summary>
        Dim srtEda As clsBasePrint.CdtnSub_No
        ''' <summary>献立種類</summary>
        Dim intKonKind As clsEnum.e_kon_kind
        ''' <summary>献立種類名称</summary>
        Dim strKonKindNm As String
    End Structure

    ''' <summary>
    ''' ヘッダー行
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_header_col
        ''' <summary>タイトル</summary>
        title = 8
        ''' <summary>施設名</summary>
        shisetsu = 1
        ''' <summary>年月日</summary>
        date_YM = 1
        ''' <summary>献立種類</summary>
        shurui = 6
        ''' <summary>食種</summary>
        shokushu = 8
        ''' <summary>選択</summary>
        sel = 12
        ''' <summary>印刷年月日</summary>
        print_date = 21
        ''' <summary>押印(注意：0始まり)</summary>
        ouin = 17
        ''' <summary>押印X方向(注意：0始まり)</summary>
        ouin_offx = 1
    End Enum

    ''' <summary>
    ''' リスト行
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list
        ''' <summary>ヘッダー開始位置：印刷年月日</summary>
        row_start_header = 1
        ''' <summary>明細開始位置</summary>
        row_start_item = 8
        ''' <summary>フッター開始位置</summary>
        row_start_footer = 20
        ''' <summary>列数</summary>
        col_max = 21
    End Enum

    ''' <summary>
    ''' リスト行
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_list_col
        ''' <summary>月</summary>
        month = 1
        ''' <summary>日数</summary>
        daycnt = 2
        ''' <summary>1人重量</summary>
        hitorig = 3
        ''' <summary>栄養素開始列</summary>
        eiyo_start = 4
        ''' <summary>栄養素間隔</summary>
        eiyo_interval = 1
    End Enum

    ''' <summary>
    ''' フッター行
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list_row
        ''' <summary>食事回数 </summary>
        goukei_day = 21
        ''' <summary>１人重量 </summary>
        goukei = 21
        ''' <summary>平均 </summary>
        average = 22
        ''' <summary>基準値 </summary>
        kijun = 23
        ''' <summary>充足率 </summary>
        juusoku = 24

        ''' <summary>栄養素比率</summary>
        hiritu = 27
    End Enum

    ''' <summary>
    ''' フッター列
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_footer_col
        ''' <summary>穀物量</summary>
        kokumotsu = 8
        ''' <summary>炭水化物量</summary>
        tansuikabutsu = 11
        ''' <summary>脂質量</summary>
        shishitsu = 14
        ''' <summary>動物性タンパク量(60歳以上の基準値)</summary>
        tanpaku_d = 17
        ''' <summary>動物性脂質量(60歳以上の基準値)</summary>
        shishitsu_d = 20
    End Enum
End Class
