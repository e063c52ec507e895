''' <summary>
''' Builds a report of daily amounts per meal slot for one facility, diet type, menu branch and date
''' range, reading either the planned or the actual menu tables. subSetCondition stores the
''' selection in pro_srtCdtn. fncOvrInitBefore then picks the table names from the menu kind and
''' stops the print when no dish rows match, and fncOvrGetDataTable copies the matching rows into
''' work tables and returns calendar rows for the range. subOvrHeadItemSet writes the header, and
''' subOvrDataSet writes one row per date with seven slot columns and a day total, followed by
''' summary rows: total, one or two external-tax rows depending on fncTaxRateMatchChk, grand total
''' and per-slot average. The table-name fields are set by fncOvrInitBefore and read by
''' fncOvrGetDataTable, so the second depends on the first having run.
''' </summary>
Public Class clsHPrintKonGenka
    Inherits clsBasePrint

    '***--- 列挙体 ---***********************************************
    'ヘッダー部分の列指定
    Private Enum c_header_col
        ''' <summary>
        ''' Header cell columns. shisetsu and taisyo_date can share column 1 because
        ''' subOvrHeadItemSet writes them on different rows (2 and 3). ouin_offx is not a column but
        ''' the horizontal offset passed together with the ouin column.
        ''' </summary>
        title = 4
        shisetsu = 1
        taisyo_date = 1
        syubetsu = 4
        shokushu = 5
        sentaku = 6
        print_date = 9
        ouin = 7
        ouin_offx = -2
    End Enum

    'データ部分の行、列指定
    Private Enum c_list
        row_start_header = 1
        ''' <summary>
        ''' row_start_item (6) is the first detail row handed to subSetRowStart. Rows 6 through
        ''' row_max (46) give the template 41 rows, which is row_item_max, the count subPageFormat
        ''' compares against before inserting rows.
        ''' </summary>
        row_start_item = 6
        row_max = 46
        col_max = 9
        row_item_max = 41
    End Enum

    'データ部分の行、列指定
    Private Enum c_list_col
        ''' <summary>
        ''' Columns of a detail row: the date goes in 1, the seven meal slots in 2 to 8, and the day
        ''' total in 9, which equals col_max.
        ''' </summary>
        kondate_date = 1
        brkfast = 2
        oyatu10 = 3
        lunch = 4
        oyatu3 = 5
        diner = 6
        keisyoku = 7
        other = 8
        day_total = 9
    End Enum
    '***--- 列挙体ここまで ---***************************************

    '***--- 構造体 ---*******************************************************
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' Selection filled by subSetCondition. Each CdtnSub_No pairs a number that goes into SQL with
    ''' a name that only goes into header cells. srtDate holds start and end dates as 8-digit
    ''' year-month-day strings, the layout fncConvDateFormat slices by position.
    ''' </summary>
    Protected Structure srtCdtn
        Public srtShisetu As CdtnSub_No
        Public srtShokushu As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        Public srtKonKind As CdtnSub_No
        Public printKind As clsEnum.e_print_kind
    End Structure
    ''' <summary>
    ''' Shared by every override in this class. Nothing here checks that subSetCondition has filled
    ''' it before a print starts.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' Accumulator holding one amount and one count per meal slot. subOvrDataSet keeps five copies:
    ''' slot amounts, the three parts returned in strWork, and the average row. In the average row
    ''' only the counts are accumulated during the loop, and the amounts are later overwritten with
    ''' the grand totals.
    ''' </summary>
    Protected Structure srtSumTotal
        Public dblBrkFast As Double
        Public dblOyatsu10 As Double
        Public dblLunch As Double
        Public dblOyatsu3 As Double
        Public dblDinner As Double
        Public dblKeishoku As Double
        Public dblOther As Double

        Public intBrkFastCnt As Integer
        Public intOyatsu10Cnt As Integer
        Public intLunchCnt As Integer
        Public intOyatsu3Cnt As Integer
        Public intDinnerCnt As Integer
        Public intKeishokuCnt As Integer
        Public intOtherCnt As Integer
    End Structure
    '***--- 構造体ここまで ---***************************************************

    Protected pri_strTblNmKonT As String = Nothing
    ''' <summary>
    ''' Base table names: the header table chosen by menu kind, plus its dish (料理) and food (食品)
    ''' tables formed by appending a suffix. All three are set together in fncOvrInitBefore, so they
    ''' always follow the same plan/actual kind.
    ''' </summary>
    Protected pri_strTblNmKonR As String = Nothing
    Protected pri_strTblNmKonS As String = Nothing

    ''' <summary>
    ''' Work-table counterparts of the names above, obtained through fncChgWkTblNm.
    ''' fncOvrGetDataTable copies the selected rows into these.
    ''' </summary>
    Protected pri_strTblNmKonT_WK As String = Nothing
    Protected pri_strTblNmKonR_WK As String = Nothing
    Protected pri_strTblNmKonS_WK As String = Nothing


    ''' <summary>
    ''' The base class is initialised with the form first, and only then is pro_clsHPrintFunc
    ''' created with Me.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        '親New
        MyBase.New(prm_form)

        'むりっくす基本印刷機能部品にBasePrint部品を設定する
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    ''' <summary>
    ''' 条件をセット
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, _
                               ByVal prm_strShisetsuNm As String, _
                               ByVal prm_intShokushuNo As Integer, _
                               ByVal prm_strShokushuNm As String, _
                               ByVal prm_intEdaNo As Integer, _
                               ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String, _
                               ByVal prm_intKonKindNo As clsEnum.e_kon_kind, _
                               ByVal prm_strKonKindNm As String, _
                               ByVal prm_printkind As clsEnum.e_print_kind)


        ' Each argument is copied in without checks. The two date strings feed both the SQL ranges
        ' and fncConvDateFormat, so they must be at least 8 characters long or the header
        ' formatting throws.
        pro_srtCdtn.srtShisetu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetu.strNm = prm_strShisetsuNm

        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pro_srtCdtn.srtEda.intNo = prm_intEdaNo
        pro_srtCdtn.srtEda.strNm = prm_strEdaNm

        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE

        ' The enum is stored as a number. Every later comparison with clsEnum.e_kon_kind.Keikaku
        ' decides between the plan tables and the actual tables from this field.
        pro_srtCdtn.srtKonKind.intNo = prm_intKonKindNo
        pro_srtCdtn.srtKonKind.strNm = prm_strKonKindNm

        pro_srtCdtn.printKind = prm_printkind

    End Sub ' 条件をセット

    ''' <summary>
    ''' 印刷処理前処理
    ''' </summary>
    ''' <returns>True:印刷処理続行 False:印刷処理中止</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Starts as False, so the early Return on empty data reports that printing should stop.
        Dim blnRet As Boolean

        Try

            Dim strSql As String
            Dim dt As DataTable

            ' Keikaku selects T_献立予定 and any other kind selects T_献立実績. The dish and food names
            ' below are built from this one, so a new kind only needs handling here.
            If pro_srtCdtn.srtKonKind.intNo = clsEnum.e_kon_kind.Keikaku Then
                pri_strTblNmKonT = "T_献立予定"
            Else
                pri_strTblNmKonT = "T_献立実績"
            End If

            pri_strTblNmKonR = pri_strTblNmKonT & "料理"
            pri_strTblNmKonS = pri_strTblNmKonT & "食品"

            'テーブル名称をワークテーブル名称に変換
            pri_strTblNmKonT_WK = pro_clsDb.fncChgWkTblNm(pri_strTblNmKonT)
            ' Derived now so that fncOvrGetDataTable, which runs with these fields already filled,
            ' can copy into the work tables.
            pri_strTblNmKonR_WK = pro_clsDb.fncChgWkTblNm(pri_strTblNmKonR)
            pri_strTblNmKonS_WK = pro_clsDb.fncChgWkTblNm(pri_strTblNmKonS)

            'データ取得処理
            strSql = "SELECT 料理名 FROM {0} " & _
                        "WHERE 施設番号 = {1} " & _
                        "AND 食種区分 = {2} " & _
                        "AND 献立枝番 = {3} " & _
                        "AND 献立日 BETWEEN '{4}' AND '{5}'"
            ' Checks the base dish table, not a work table, for any row in the range; BETWEEN
            ' includes both end dates. Numbers are inserted directly as integers, and only the two
            ' date strings, which sit inside quotes, go through fncEscapeSql.
            strSql = String.Format(strSql, pri_strTblNmKonR, pro_srtCdtn.srtShisetu.intNo, pro_srtCdtn.srtShokushu.intNo _
                                   , pro_srtCdtn.srtEda.intNo, fncEscapeSql(pro_srtCdtn.srtDate.strS), fncEscapeSql(pro_srtCdtn.srtDate.strE))

            dt = pro_clsDb.fncGetQueryData(strSql)
            Try
                ' With no rows, the i_no_data message is shown and False is returned. The Finally
                ' block still disposes dt before the method actually returns.
                If dt.Rows.Count = 0 Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_form.Text, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)
                    Return blnRet
                End If
            Finally
                If Not dt Is Nothing Then
                    dt.Dispose()
                End If
            End Try

            ' ヘッダー開始行を設定
            subSetRowStart(CInt(c_list.row_start_item))

            '戻り値 True:印刷処理続行 False:印刷処理中止
            blnRet = True

        Catch sex As clsShard.ThrowException
            ' Same pattern in every method here: a ThrowException from a callee gets this class
            ' and method appended through subAddKeiro and is rethrown unchanged. Any other
            ' exception is wrapped in a new ThrowException that keeps the message and the original
            ' as inner exception.
            sex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return blnRet

    End Function

    ''' <summary>
    ''' データテーブルビューの取得
    ''' </summary>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            Dim strSql As String = Nothing
            Dim strCond As String = Nothing
            Dim strTbl As String = ""
            Dim strTblWK As String = ""

            '対象テーブルの設定
            strCond = "施設番号={0} AND 食種区分={1} AND 献立枝番={2} AND 献立日 BETWEEN '{3}' AND '{4}'"
            ' One condition string serves all three copies. For example, facility 3, diet 1 and
            ' branch 0 give 施設番号=3 AND 食種区分=1 AND 献立枝番=0 AND 献立日 BETWEEN 'start' AND 'end'.
            strCond = String.Format(strCond, pro_srtCdtn.srtShisetu.intNo, pro_srtCdtn.srtShokushu.intNo _
                                    , pro_srtCdtn.srtEda.intNo, fncEscapeSql(pro_srtCdtn.srtDate.strS), fncEscapeSql(pro_srtCdtn.srtDate.strE))

            '***--- 献立 ---***************************************
            strTbl = String.Format("{0}" & vbTab & "{1}", pri_strTblNmKonT, pri_strTblNmKonR)
            ' Header and dish tables are passed as tab-separated lists, with the source name and
            ' its work name in the same position in each list. Both are copied in a single
            ' fncMakeWkTbl call under the same condition.
            strTblWK = String.Format("{0}" & vbTab & "{1}", pri_strTblNmKonT_WK, pri_strTblNmKonR_WK)

            pro_clsDb.fncMakeWkTbl(strTbl, strTblWK, strCond, "")
            '***--- 献立 ---***************************************
            '***--- 献立食品 ---***********************************
            strTbl = pri_strTblNmKonS
            strTblWK = pri_strTblNmKonS_WK

            '検索条件に指定ステータス追加
            If pro_srtCdtn.srtKonKind.intNo = clsEnum.e_kon_kind.Keikaku Then
                ' Appended only after the header/dish copy, so the status and lot filter applies
                ' to the food table alone and only for planned menus. That work table then keeps
                ' only rows with ステータス 0 or 1 and ロット番号 0.
                strCond &= String.Format(" AND ステータス IN ({0},{1}) AND ロット番号=0 ", 0, 1)
            End If

            pro_clsDb.fncMakeWkTbl(strTbl, strTblWK, strCond, "")
            '***--- 献立食品 ---***********************************

            Return pro_clsDate.fncGetCalenDtEx(pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, True)

        Catch sex As clsShard.ThrowException
            sex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Function

    ''' <summary>
    ''' ヘッダー設定
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            ' Header layout: row 1 holds the title and ouin, row 2 the facility name, and row 3
            ' the period, kind, diet, branch and print timestamp.
            Dim row As Integer = 1

            Call subHeadItemSetTitle(CInt(c_header_col.title), row, "")
            ' ouin is placed at column 7 and shifted by ouin_offx (-2) horizontally and 0
            ' vertically.
            Call subHeadItemSetOuin(CInt(c_header_col.ouin), row, CInt(c_header_col.ouin_offx), 0)

            row += 1

            '施設名
            Call subHeadItemSetItem(CInt(c_header_col.shisetsu), row, pro_srtCdtn.srtShisetu.strNm, False)
            row += 1

            '対象期間
            Call subHeadItemSetItem(CInt(c_header_col.taisyo_date), row, fncConvDateFormat(1, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE), False)
            '種別区分
            Call subHeadItemSetItem(CInt(c_header_col.syubetsu), row, pro_srtCdtn.srtKonKind.strNm, False)
            '食種区分
            Call subHeadItemSetItem(CInt(c_header_col.shokushu), row, pro_srtCdtn.srtShokushu.strNm, False)
            '献立枝番
            Call subHeadItemSetItem(CInt(c_header_col.sentaku), row, pro_srtCdtn.srtEda.strNm, False)
            '出力年月日時分
            Call subHeadItemSetPrintDate(CInt(c_header_col.print_date), row)

        Catch sex As clsShard.ThrowException
            sex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 該当レコードより明細行数が多かったらレイアウトを行コピー
    ''' </summary>
    ''' <param name="prm_RowCnt"></param>
    ''' <remarks></remarks>
    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Try
            ' The template holds row_item_max (41) rows, so one copied row is inserted for each
            ' needed row beyond that, prm_RowCnt - 41 in total. Example: 40 dates with differing
            ' tax rates need 40 + 5 = 45 rows, so i runs from 42 to 45 and 4 rows are inserted.
            ' Each insertion is made just below the start row.
            If prm_RowCnt > CInt(c_list.row_item_max) Then

                For i As Long = 42 To prm_RowCnt
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If

        Catch sex As clsShard.ThrowException
            sex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データのセット
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        '--- VBReport定型項目(選択項目ではない)の初期化
        Dim intColCnt As Integer = 0
        ' Used as the sheet column, while intColCnt is the sheet row. subDataItemSet takes the
        ' column first and the row second, as the c_list_col arguments show.
        Dim intRowCnt As Integer = 0
        Dim strKondate As String = ""  '献立日
        Dim dblLine_Total As Double = 0
        Dim dblDay_Total As Double = 0

        ' Nothing on a structure gives all fields zero, so every amount and count starts at 0.
        Dim srtTotal As srtSumTotal = Nothing
        Dim srtBunnsan As srtSumTotal = Nothing
        Dim srtNaibu As srtSumTotal = Nothing
        Dim srtSousyoku As srtSumTotal = Nothing
        Dim srtHeikin As srtSumTotal = Nothing

        ' Set when data rows have pushed past the reserved summary area. The summary rows then
        ' follow the data directly, and subNewPageLine runs at the end.
        Dim taxFlag As Boolean = False
        Dim strWork() As Double
        Dim strWork1() As Double
        Dim dblWork As Double = Nothing

        ' Int truncates the rate and PadLeft(2) pads it to two characters; for example, a rate of
        ' 8 gives 外税, a line break, then ( 8%). strt_gaizei8 labels the first tax row from
        ' tax_rate(1), and strt_gaizei10 labels the second from tax_rate(2).
        Dim strt_gaizei8 As String = String.Format("外税" & vbLf & "({0}%)", Int(pro_sys_inf.tax_rate(1)).ToString.PadLeft(2))
        Dim strt_gaizei10 As String = String.Format("外税" & vbLf & "({0}%)", Int(pro_sys_inf.tax_rate(2)).ToString.PadLeft(2))
        Dim dblKinGaku As Double


        Try

            ' Summary rows needed: 4 when fncTaxRateMatchChk is True (合計, one tax row, 総計, 平均), or
            ' 5 when it is False (two tax rows). subPageFormat gets the data row count plus that
            ' number.
            Call subPageFormat(prm_dt.Rows.Count + IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 4, 5))

            ' The first detail row is the one set through subSetRowStart in fncOvrInitBefore, row
            ' 6.
            intColCnt = fncGetRowStart()

            'データ件数分横にセット
            For i As Integer = 0 To prm_dt.Rows.Count - 1

                'データセット
                With prm_dt.Rows(i)

                    ' Reset for each date, so the day-total column only sums this date's served
                    ' slots.
                    dblDay_Total = 0

                    '--- カラム位置設定
                    intRowCnt = CInt(c_list_col.kondate_date)

                    '献立日
                    strKondate = fncConvDateFormat(2, .Item("年月日").ToString)
                    '献立日(列設定)
                    subDataItemSet(intRowCnt, intColCnt, strKondate, False)

                    '食事区分
                    For j As Integer = 1 To 7

                        '合計行
                        dblLine_Total = 0

                        ' Recreated for every slot so the three parts start at zero and a slot
                        ' never inherits the previous slot's parts. Index 0 feeds srtSousyoku, 1
                        ' feeds srtBunnsan and 2 feeds srtNaibu.
                        ReDim strWork(2)

                        ' Only slots whose header row exists for the date, on a calendar day
                        ' marked 実施フラグ=1, are priced. A skipped slot leaves its cell unwritten,
                        ' adds nothing to the day total and does not raise the slot's count used
                        ' by the average. After the call, the code reads dblLine_Total as the
                        ' slot's amount and strWork(0..2) as its three parts.
                        If fncGetKondateJisshi(pro_srtCdtn.srtShisetu.intNo, j, pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.srtEda.intNo, .Item("年月日").ToString, (pro_srtCdtn.srtKonKind.intNo = clsEnum.e_kon_kind.Keikaku)) Then
                            '--- 栄養価データ取得処理
                            strWork1 = pro_clsCom.fncGetKonEiyokaSisetu(Nothing, pro_srtCdtn.srtShisetu.intNo, j _
                                                                        , pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.srtEda.intNo _
                                                                        , .Item("年月日").ToString, -1, False, 0 _
                                                                        , pro_srtCdtn.srtKonKind.intNo, clsEnum.e_zanshoku.no, clsShard.pub_strWkPlace _
                                                                        , "", dblLine_Total, strWork, pro_sys_inf.tax_rate)

                            ' Each case writes the slot amount to its column, adds the amount and
                            ' the three parts to the matching accumulators, and counts one served
                            ' day. If a j value matched no case, its amount would still reach
                            ' dblDay_Total below but appear in no slot column.
                            Select Case j
                                Case clsEnum.e_kon_time_code.Brkfast
                                    intRowCnt = CInt(c_list_col.brkfast)
                                    subDataItemSet(intRowCnt, intColCnt, dblLine_Total)
                                    srtTotal.dblBrkFast += dblLine_Total
                                    srtBunnsan.dblBrkFast += strWork(1)
                                    srtNaibu.dblBrkFast += strWork(2)
                                    srtSousyoku.dblBrkFast += strWork(0)
                                    srtHeikin.intBrkFastCnt += 1

                                Case clsEnum.e_kon_time_code.Oyatsu10
                                    intRowCnt = CInt(c_list_col.oyatu10)
                                    subDataItemSet(intRowCnt, intColCnt, dblLine_Total)
                                    srtTotal.dblOyatsu10 += dblLine_Total
                                    srtBunnsan.dblOyatsu10 += strWork(1)
                                    srtNaibu.dblOyatsu10 += strWork(2)
                                    srtSousyoku.dblOyatsu10 += strWork(0)
                                    srtHeikin.intOyatsu10Cnt += 1

                                Case clsEnum.e_kon_time_code.Lunch
                                    intRowCnt = CInt(c_list_col.lunch)
                                    subDataItemSet(intRowCnt, intColCnt, dblLine_Total)
                                    srtTotal.dblLunch += dblLine_Total
                                    srtBunnsan.dblLunch += strWork(1)
                                    srtNaibu.dblLunch += strWork(2)
                                    srtSousyoku.dblLunch += strWork(0)
                                    srtHeikin.intLunchCnt += 1


                                Case clsEnum.e_kon_time_code.Oyatsu3
                                    intRowCnt = CInt(c_list_col.oyatu3)
                                    subDataItemSet(intRowCnt, intColCnt, dblLine_Total)
                                    srtTotal.dblOyatsu3 += dblLine_Total
                                    srtBunnsan.dblOyatsu3 += strWork(1)
                                    srtNaibu.dblOyatsu3 += strWork(2)
                                    srtSousyoku.dblOyatsu3 += strWork(0)
                                    srtHeikin.intOyatsu3Cnt += 1

                                Case clsEnum.e_kon_time_code.Dinner
                                    intRowCnt = CInt(c_list_col.diner)
                                    subDataItemSet(intRowCnt, intColCnt, dblLine_Total)
                                    srtTotal.dblDinner += dblLine_Total
                                    srtBunnsan.dblDinner += strWork(1)
                                    srtNaibu.dblDinner += strWork(2)
                                    srtSousyoku.dblDinner += strWork(0)
                                    srtHeikin.intDinnerCnt += 1


                                Case clsEnum.e_kon_time_code.Keishoku
                                    intRowCnt = CInt(c_list_col.keisyoku)
                                    subDataItemSet(intRowCnt, intColCnt, dblLine_Total)
                                    srtTotal.dblKeishoku += dblLine_Total
                                    srtBunnsan.dblKeishoku += strWork(1)
                                    srtNaibu.dblKeishoku += strWork(2)
                                    srtSousyoku.dblKeishoku += strWork(0)
                                    srtHeikin.intKeishokuCnt += 1


                                Case clsEnum.e_kon_time_code.Other
                                    intRowCnt = CInt(c_list_col.other)
                                    subDataItemSet(intRowCnt, intColCnt, dblLine_Total)
                                    srtTotal.dblOther += dblLine_Total
                                    srtBunnsan.dblOther += strWork(1)
                                    srtNaibu.dblOther += strWork(2)
                                    srtSousyoku.dblOther += strWork(0)
                                    srtHeikin.intOtherCnt += 1

                            End Select
                            dblDay_Total += dblLine_Total

                        End If
                    Next

                    intRowCnt = CInt(c_list_col.day_total)
                    subDataItemSet(intRowCnt, intColCnt, dblDay_Total)

                End With

                ' One sheet row per date. When fncPrgrsBarCountUp returns False, the sub exits
                ' immediately and no summary rows are written.
                intColCnt += 1

                'プログレスバーカウントアップ
                If fncPrgrsBarCountUp() = False Then Exit Sub

            Next


            ' Pins the summary block to the bottom of the template when it fits. With matching
            ' rates the block takes 4 rows, so a next row of at most 46 - 3 = 43 jumps to 43 and
            ' the block fills 43 to 46; 10 dates end at row 16, which moves to 43. With differing
            ' rates the block starts at 42. Otherwise rows were inserted, and the block follows
            ' the data.
            If intColCnt <= CInt(c_list.row_max) - IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 3, 4) Then
                intColCnt = CInt(c_list.row_max) - IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 3, 4)
            Else
                taxFlag = True
            End If

            dblDay_Total = 0

            '合計行を印字
            subDataItemSet(CInt(c_list_col.kondate_date), intColCnt, "合計", False)
            ' The 合計 row holds the srtTotal amount per slot, and its day-total column is the sum
            ' of those seven values.
            subDataItemSet(CInt(c_list_col.brkfast), intColCnt, srtTotal.dblBrkFast)
            dblDay_Total += srtTotal.dblBrkFast
            subDataItemSet(CInt(c_list_col.oyatu10), intColCnt, srtTotal.dblOyatsu10)
            dblDay_Total += srtTotal.dblOyatsu10
            subDataItemSet(CInt(c_list_col.lunch), intColCnt, srtTotal.dblLunch)
            dblDay_Total += srtTotal.dblLunch
            subDataItemSet(CInt(c_list_col.oyatu3), intColCnt, srtTotal.dblOyatsu3)
            dblDay_Total += srtTotal.dblOyatsu3
            subDataItemSet(CInt(c_list_col.diner), intColCnt, srtTotal.dblDinner)
            dblDay_Total += srtTotal.dblDinner
            subDataItemSet(CInt(c_list_col.keisyoku), intColCnt, srtTotal.dblKeishoku)
            dblDay_Total += srtTotal.dblKeishoku
            subDataItemSet(CInt(c_list_col.other), intColCnt, srtTotal.dblOther)
            dblDay_Total += srtTotal.dblOther
            subDataItemSet(CInt(c_list_col.day_total), intColCnt, dblDay_Total)

            intColCnt += 1
            dblDay_Total = 0

            subDataItemSet(CInt(c_list_col.kondate_date), intColCnt, strt_gaizei8, False)
            ' The two-line tax label cell is given font size argument 11.
            subSetFont(CInt(c_list_col.kondate_date), intColCnt, CInt(c_list_col.kondate_date), intColCnt, "", 11)

            ' With matching rates, the single tax row shows srtSousyoku (part 0). Otherwise this
            ' row shows srtBunnsan (part 1) and the next row shows srtNaibu (part 2). IIf
            ' evaluates both branches, which only reads fields here.
            dblKinGaku = CType(IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), srtSousyoku.dblBrkFast, srtBunnsan.dblBrkFast), Double)
            subDataItemSet(CInt(c_list_col.brkfast), intColCnt, dblKinGaku)
            dblDay_Total += dblKinGaku
            dblKinGaku = CType(IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), srtSousyoku.dblOyatsu10, srtBunnsan.dblOyatsu10), Double)
            subDataItemSet(CInt(c_list_col.oyatu10), intColCnt, dblKinGaku)
            dblDay_Total += dblKinGaku
            dblKinGaku = CType(IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), srtSousyoku.dblLunch, srtBunnsan.dblLunch), Double)
            subDataItemSet(CInt(c_list_col.lunch), intColCnt, dblKinGaku)
            dblDay_Total += dblKinGaku
            dblKinGaku = CType(IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), srtSousyoku.dblOyatsu3, srtBunnsan.dblOyatsu3), Double)
            subDataItemSet(CInt(c_list_col.oyatu3), intColCnt, dblKinGaku)
            dblDay_Total += dblKinGaku
            dblKinGaku = CType(IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), srtSousyoku.dblDinner, srtBunnsan.dblDinner), Double)
            subDataItemSet(CInt(c_list_col.diner), intColCnt, dblKinGaku)
            dblDay_Total += dblKinGaku
            dblKinGaku = CType(IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), srtSousyoku.dblKeishoku, srtBunnsan.dblKeishoku), Double)
            subDataItemSet(CInt(c_list_col.keisyoku), intColCnt, dblKinGaku)
            dblDay_Total += dblKinGaku
            dblKinGaku = CType(IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), srtSousyoku.dblOther, srtBunnsan.dblOther), Double)
            subDataItemSet(CInt(c_list_col.other), intColCnt, dblKinGaku)
            dblDay_Total += dblKinGaku
            subDataItemSet(CInt(c_list_col.day_total), intColCnt, dblDay_Total)

            ' The second tax row exists only when the rates differ, matching the 5-row count given
            ' to subPageFormat.
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) = False Then
                intColCnt += 1
                dblDay_Total = 0

                subDataItemSet(CInt(c_list_col.kondate_date), intColCnt, strt_gaizei10, False)
                subSetFont(CInt(c_list_col.kondate_date), intColCnt, CInt(c_list_col.kondate_date), intColCnt, "", 11)

                subDataItemSet(CInt(c_list_col.brkfast), intColCnt, srtNaibu.dblBrkFast)
                dblDay_Total += srtNaibu.dblBrkFast
                subDataItemSet(CInt(c_list_col.oyatu10), intColCnt, srtNaibu.dblOyatsu10)
                dblDay_Total += srtNaibu.dblOyatsu10
                subDataItemSet(CInt(c_list_col.lunch), intColCnt, srtNaibu.dblLunch)
                dblDay_Total += srtNaibu.dblLunch
                subDataItemSet(CInt(c_list_col.oyatu3), intColCnt, srtNaibu.dblOyatsu3)
                dblDay_Total += srtNaibu.dblOyatsu3
                subDataItemSet(CInt(c_list_col.diner), intColCnt, srtNaibu.dblDinner)
                dblDay_Total += srtNaibu.dblDinner
                subDataItemSet(CInt(c_list_col.keisyoku), intColCnt, srtNaibu.dblKeishoku)
                dblDay_Total += srtNaibu.dblKeishoku
                subDataItemSet(CInt(c_list_col.other), intColCnt, srtNaibu.dblOther)
                dblDay_Total += srtNaibu.dblOther
                subDataItemSet(CInt(c_list_col.day_total), intColCnt, dblDay_Total)

            End If
            intColCnt += 1
            dblDay_Total = 0

            subDataItemSet(CInt(c_list_col.kondate_date), intColCnt, "総計", False)
            ' Grand total per slot is the 合計 amount plus the tax row or rows shown above it. Under
            ' differing rates, breakfast 1000 with parts 80 and 0 gives 1000 + 80 + 0 = 1080, and
            ' part 0 is ignored; under matching rates only part 0 is added. The value is also
            ' stored in srtHeikin for the average row.
            dblWork = srtTotal.dblBrkFast
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                dblWork += srtSousyoku.dblBrkFast
            Else
                dblWork += srtBunnsan.dblBrkFast + srtNaibu.dblBrkFast
            End If
            subDataItemSet(CInt(c_list_col.brkfast), intColCnt, dblWork)
            dblDay_Total += dblWork
            srtHeikin.dblBrkFast = dblWork

            dblWork = srtTotal.dblOyatsu10
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                dblWork += srtSousyoku.dblOyatsu10
            Else
                dblWork += srtBunnsan.dblOyatsu10 + srtNaibu.dblOyatsu10
            End If
            subDataItemSet(CInt(c_list_col.oyatu10), intColCnt, dblWork)
            dblDay_Total += dblWork
            srtHeikin.dblOyatsu10 = dblWork

            dblWork = srtTotal.dblLunch
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                dblWork += srtSousyoku.dblLunch
            Else
                dblWork += srtBunnsan.dblLunch + srtNaibu.dblLunch
            End If
            subDataItemSet(CInt(c_list_col.lunch), intColCnt, dblWork)
            dblDay_Total += dblWork
            srtHeikin.dblLunch = dblWork

            dblWork = srtTotal.dblOyatsu3
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                dblWork += srtSousyoku.dblOyatsu3
            Else
                dblWork += srtBunnsan.dblOyatsu3 + srtNaibu.dblOyatsu3
            End If
            subDataItemSet(CInt(c_list_col.oyatu3), intColCnt, dblWork)
            dblDay_Total += dblWork
            srtHeikin.dblOyatsu3 = dblWork

            dblWork = srtTotal.dblDinner
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                dblWork += srtSousyoku.dblDinner
            Else
                dblWork += srtBunnsan.dblDinner + srtNaibu.dblDinner
            End If
            subDataItemSet(CInt(c_list_col.diner), intColCnt, dblWork)
            dblDay_Total += dblWork
            srtHeikin.dblDinner = dblWork

            dblWork = srtTotal.dblKeishoku
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                dblWork += srtSousyoku.dblKeishoku
            Else
                dblWork += srtBunnsan.dblKeishoku + srtNaibu.dblKeishoku
            End If
            subDataItemSet(CInt(c_list_col.keisyoku), intColCnt, dblWork)
            dblDay_Total += dblWork
            srtHeikin.dblKeishoku = dblWork

            dblWork = srtTotal.dblOther
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                dblWork += srtSousyoku.dblOther
            Else
                dblWork += srtBunnsan.dblOther + srtNaibu.dblOther
            End If
            subDataItemSet(CInt(c_list_col.other), intColCnt, dblWork)
            dblDay_Total += dblWork
            srtHeikin.dblOther = dblWork

            subDataItemSet(CInt(c_list_col.day_total), intColCnt, dblDay_Total)

            intColCnt += 1
            dblDay_Total = 0

            subDataItemSet(CInt(c_list_col.kondate_date), intColCnt, "平均", False)
            ' Each average is the slot's grand total divided by its served-day count, passed
            ' through fncHasuShori in mode sisyagonyu with 3; for example, 3240 over 12 days gives
            ' 270. It prints 0 when the total is not positive or no day was served, which also
            ' prevents dividing by zero. The day-total column of this row sums the seven averages.
            With srtHeikin
                If .dblBrkFast > 0 AndAlso .intBrkFastCnt > 0 Then
                    dblWork = Convert.ToDouble(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, .dblBrkFast / .intBrkFastCnt, 3))
                Else
                    dblWork = 0
                End If
                subDataItemSet(CInt(c_list_col.brkfast), intColCnt, dblWork)
                dblDay_Total += dblWork

                If .dblOyatsu10 > 0 AndAlso .intOyatsu10Cnt > 0 Then
                    dblWork = Convert.ToDouble(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, .dblOyatsu10 / .intOyatsu10Cnt, 3))
                Else
                    dblWork = 0
                End If
                subDataItemSet(CInt(c_list_col.oyatu10), intColCnt, dblWork)
                dblDay_Total += dblWork

                If .dblLunch > 0 AndAlso .intLunchCnt > 0 Then
                    dblWork = Convert.ToDouble(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, .dblLunch / .intLunchCnt, 3))
                Else
                    dblWork = 0
                End If
                subDataItemSet(CInt(c_list_col.lunch), intColCnt, dblWork)
                dblDay_Total += dblWork

                If .dblOyatsu3 > 0 AndAlso .intOyatsu3Cnt > 0 Then
                    dblWork = Convert.ToDouble(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, .dblOyatsu3 / .intOyatsu3Cnt, 3))
                Else
                    dblWork = 0
                End If
                subDataItemSet(CInt(c_list_col.oyatu3), intColCnt, dblWork)
                dblDay_Total += dblWork

                If .dblDinner > 0 AndAlso .intDinnerCnt > 0 Then
                    dblWork = Convert.ToDouble(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, .dblDinner / .intDinnerCnt, 3))
                Else
                    dblWork = 0
                End If
                subDataItemSet(CInt(c_list_col.diner), intColCnt, dblWork)
                dblDay_Total += dblWork

                If .dblKeishoku > 0 AndAlso .intKeishokuCnt > 0 Then
                    dblWork = Convert.ToDouble(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, .dblKeishoku / .intKeishokuCnt, 3))
                Else
                    dblWork = 0
                End If
                subDataItemSet(CInt(c_list_col.keisyoku), intColCnt, dblWork)
                dblDay_Total += dblWork

                If .dblOther > 0 AndAlso .intOtherCnt > 0 Then
                    dblWork = Convert.ToDouble(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, .dblOther / .intOtherCnt, 3))
                Else
                    dblWork = 0
                End If
                subDataItemSet(CInt(c_list_col.other), intColCnt, dblWork)
                dblDay_Total += dblWork
            End With

            subDataItemSet(CInt(c_list_col.day_total), intColCnt, dblDay_Total)

            If taxFlag Then
                Dim intRamda As Integer
                Dim intAmari As Integer

                ' intColCnt is now the 平均 row. Example: 40 dates with matching rates put data on
                ' rows 6 to 45 and the summary on 46 to 49, so intRamda is 44 and 44 mod 41 is 3,
                ' and subNewPageLine gets 44. When intRamda is an exact multiple of 41, one less
                ' is passed.
                intRamda = intColCnt - 5
                intAmari = intRamda Mod CInt(c_list.row_item_max)

                If intAmari > 0 Then
                    subNewPageLine(5, CInt(c_list_col.day_total), CInt(c_list.row_item_max), intRamda, 0, False)
                Else
                    subNewPageLine(5, CInt(c_list_col.day_total), CInt(c_list.row_item_max), intRamda - 1, 0, False)
                End If
            End If
        Catch sex As clsShard.ThrowException
            sex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 日付フォーマット編集
    ''' </summary>
    ''' <param name="prm_Date"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncConvDateFormat(ByVal prm_intFlg As Integer, ByVal prm_Date As String, Optional ByVal prm_Date2 As String = "") As String

        Dim strRet As String = ""

        Try

            ' Flag 1 gives the header period text. The year is kept as 4 characters, while month
            ' and day are parsed so leading zeros drop and a month of 05 prints as 5. Flag 2 gives
            ' month/day for a single date, and any other flag returns an empty string. Flag 1
            ' needs prm_Date2, because its default empty string throws in Substring, as does any
            ' input shorter than 8 characters.
            Select Case prm_intFlg
                Case 1
                    strRet = String.Format("{0}年{1}月{2}日～{3}年{4}月{5}日", prm_Date.Substring(0, 4), Int32.Parse(prm_Date.Substring(4, 2)) _
                                            , Int32.Parse(prm_Date.Substring(6, 2)), prm_Date2.Substring(0, 4), Int32.Parse(prm_Date2.Substring(4, 2)) _
                                            , Int32.Parse(prm_Date2.Substring(6, 2)))
                Case 2
                    strRet = String.Format("{0}/{1}", Int32.Parse(prm_Date.Substring(4, 2)), Int32.Parse(prm_Date.Substring(6, 2)))
            End Select

            Return strRet

        Catch sex As clsShard.ThrowException
            sex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 献立日単位を取得(実績登録済データ)
    ''' </summary>
    Protected Function fncGetKondateJisshi(ByVal prm_sisetu As Integer, _
                                   ByVal prm_time As Integer, _
                                   ByVal prm_shokusyu As Integer, _
                                   ByVal prm_eda As Integer, _
                                   ByVal prm_date As String, Optional ByVal prm_yotei As Boolean = True) As Boolean

        Dim strSql As String = ""
        Dim strWhere As String = ""
        Dim dt As DataTable
        Dim blnRet As Boolean = False

        Try
            ' The first Format fills only the table name, before the WHERE text is appended, so
            ' the WHERE placeholders {0} to {4} are filled by the second Format. Base tables are
            ' read, not work tables. The calendar row is matched with 時間区分 = 0 for the day, while
            ' the requested slot is tested on the header table.
            strSql = String.Format("SELECT KY.献立日 FROM {0} KY ", If(prm_yotei, "T_献立予定", "T_献立実績")) & Environment.NewLine
            strSql += "INNER JOIN T_献立カレンダー KC " & Environment.NewLine
            strSql += "  ON KC.施設番号 = KY.施設番号 " & Environment.NewLine
            strSql += "    AND KC.時間区分 = 0 " & Environment.NewLine
            strSql += "    AND KC.食種区分 = KY.食種区分 " & Environment.NewLine
            strSql += "    AND KC.献立枝番 = KY.献立枝番 " & Environment.NewLine
            strSql += "    AND KC.献立日   = KY.献立日 " & Environment.NewLine
            strSql += vbTab & "AND KC.実施フラグ=1 " & Environment.NewLine
            strSql += "WHERE KY.施設番号={0} AND KY.時間区分={1} AND KY.食種区分={2} AND KY.献立枝番={3} AND KY.献立日 ='{4}'"
            strWhere = String.Format(strSql, prm_sisetu, prm_time, prm_shokusyu, prm_eda, fncEscapeSql(prm_date))

            ' True when at least one joined row exists, False otherwise. dt is disposed in the
            ' Finally block either way.
            dt = pro_clsDb.fncGetQueryData(strWhere)

            Try
                If dt.Rows.Count > 0 Then
                    blnRet = True
                End If
            Finally
                If Not dt Is Nothing Then
                    dt.Dispose()
                End If
            End Try

            Return blnRet

        Catch sex As clsShard.ThrowException
            sex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function ' 献立日単位を取得

    ''' <summary>
    ''' SQL文字列リテラル用のエスケープ
    ''' </summary>
    Private Shared Function fncEscapeSql(ByVal prm_value As String) As String
        ' Doubles each single quote, so a'b becomes a''b inside the quoted literal. Nothing is
        ' returned unchanged, and String.Format renders it as empty text between the quotes.
        If prm_value Is Nothing Then
            Return prm_value
        End If
        Return prm_value.Replace("'", "''")
    End Function

End Class
