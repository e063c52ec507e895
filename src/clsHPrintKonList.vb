''' <summary>
''' Prints a menu report (planned or actual, by kind) for one facility, date range, job type and
''' selection, laid out in fixed sheet rows and columns. subSetCondition must run first, because
''' every later step reads the stored conditions. The base class then drives the work:
''' fncOvrInitBefore, fncOvrGetDataTable, subOvrHeadItemSet, subOvrDataSet, and
''' subOvrOutputFirstLine when it needs the time-division label again. subOvrDataSet walks the rows
''' and groups them by date, time division and dish. It writes a detail line per dish and a subtotal
''' line per date, and feeds the nutrient-ratio helper whose results subSetFooter prints below the
''' list with totals, averages, reference values and sufficiency rates.
''' </summary>
Public Class clsHPrintKonList
    Inherits clsPrintKonList
    '=========================================================
    'クラス：献立作成・実施　印刷
    '=========================================================

#Region "列挙体・構造体"

    '条件
    Private Structure srtCdtn
        ''' <summary>
        ''' Print conditions stored by subSetCondition and read by every later step.
        ''' </summary>
        Dim srtShisetsu As clsBasePrint.CdtnSub_No
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt
        Dim srtShokushu As clsBasePrint.CdtnSub_No
        Dim srtEda As clsBasePrint.CdtnSub_No
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
    End Structure
    Private pri_srtCdtn As srtCdtn

    '固有ヘッダー列挙体
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Sheet columns for header items. shisetsu and date_YMD both use column 1 because they go
        ''' on different rows (2 and 3). ouin_offx is an offset passed with the seal column, not a
        ''' column itself.
        ''' </summary>
        title = 9
        shisetsu = 1
        date_YMD = 1
        shurui = 8
        shokushu = 10
        sel = 14
        print_date = 22
        ouin = 18
        ouin_offx = 5
    End Enum

#Region "リスト列挙体"

    '固有リスト位置
    Private Enum c_list As Integer
        ''' <summary>
        ''' Sheet rows: item rows start at 8 and up to 47 of them fit (rows 8 to 54), and the footer
        ''' starts at row 55, right after the last item row.
        ''' </summary>
        row_start_header = 1
        row_start_item = 8
        row_start_footer = 55
        row_max = 47
        col_max = 22
    End Enum

    '固有リスト列数
    Protected Enum c_list_col As Integer
        ''' <summary>
        ''' Item columns: konday_start is the month, and the day and weekday follow in the next two
        ''' columns (1, 2, 3).
        ''' </summary>
        konday_start = 1
        timekbn = 4
        ryo_nm = 5
        hitorig = 7
        eiyo_start = 8
        eiyo_interval = 1
    End Enum

#End Region

#Region "フッター列挙体"

    '固有フッター列数
    Private Enum c_footer_col As Integer
        ''' <summary>
        ''' These columns (9, 12, 15, 18, 21) equal eiyo_start plus 1, 4, 7, 10 and 13, the cells
        ''' where subSetFooter writes the five ratios.
        ''' </summary>
        kokumotsu = 9
        tansuikabutsu = 12
        shishitsu = 15
        tanpaku_d = 18
        shishitsu_d = 21
    End Enum

#End Region


#End Region

#Region "変数"

    ''' <summary>
    ''' Query and day-count helper built on this report; the ratio helper is built on top of it.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
    Private pri_clsPrintFuncEiyoHiritu As ComCalLib.clsPrintFuncEiyoHiritu

    ''' <summary>
    ''' Time-division abbreviation of the last row read, kept so subOvrOutputFirstLine can rewrite
    ''' it on a fresh line.
    ''' </summary>
    Private pri_strOldTimeKbnNm As String = ""


#End Region

#Region "イニシャライザ"

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' Must run before the next line, which hands this helper to the ratio helper.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
        pri_clsPrintFuncEiyoHiritu = New ComCalLib.clsPrintFuncEiyoHiritu(Me.pro_clsHPrintFunc)
        '共通の列設定をクラス設定
        pro_intRowStartItem = c_list.row_start_item
        pro_intRowMax = c_list.row_max
        ' Layout end row = 55 + 2 = 57, the footer's reference-value row.
        pro_intRowEndEiyoFmt = c_list.row_start_footer + 2
        pro_intCol_konday_m = c_list_col.konday_start
        pro_intCol_konday_d = c_list_col.konday_start + 1
        pro_intCol_konday_w = c_list_col.konday_start + 2
        pro_intCol_ryo_nm = c_list_col.ryo_nm
        pro_intCol_hitorig = c_list_col.hitorig
        pro_intCol_eiyo_start = c_list_col.eiyo_start
        pro_intCol_eiyo_interval = c_list_col.eiyo_interval
        ' The unit-price column is the last list column, 22.
        pro_intCol_tanka = c_list.col_max
    End Sub

#End Region

#Region "サブルーチン"

#Region "条件をセット"

    ''' <summary>
    ''' Stores every filter and caption the report uses; call it before printing. It also turns
    ''' leftovers off and unit price off through the base setters, so this report never prints
    ''' either.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                                ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                                ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                                ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                                ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String)
        '条件
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm

        ' fncGetEiyo also passes e_zanshoku.no on its own, so both paths agree.
        subSetCdtnZanshoku(clsEnum.e_zanshoku.no)
        subSetCdtnTanka(False)
    End Sub

#End Region

#End Region

#Region "ファンクション"

#Region "前処理"

    '**********************************************
    '処理概要：帳票生成前の初期化部変更処理（上書用）
    '引数　　：無し
    '戻り値　：基底クラスの処理結果
    '**********************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Standard pattern in this class: a ThrowException gets this method added to its path and
        ' is rethrown, and any other exception is wrapped with the same path.
        Try
            Dim blnRet As Boolean = MyBase.fncOvrInitBefore()

            ' Runs after the base initialisation and prepares the ratio helper that subOvrDataSet
            ' feeds through subSumEiyo and subSetFooter reads through fncGetRatio.
            Me.pri_clsPrintFuncEiyoHiritu.subSetInit(False)

            Return blnRet

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

#End Region

#Region "データテーブル取得"

    '**********************************************
    '処理概要：集計元テーブル作成処理（上書用）
    '引数　　：なし
    '戻り　　：集計元データテーブル
    '**********************************************
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            '****************************
            '検索
            Dim enmDataKind As clsEnum.e_data_kind = IIf(pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print2_jsk, clsEnum.e_data_kind.p_Print2_yti)
            ' The table name is built from the kind name, so the WHERE clause can qualify columns
            ' such as lot number with it.
            Dim strTblHead As String = "T_献立" & Me.pro_strKonKind(pri_srtCdtn.intKonKind) & "食品"
            Dim strSel As String = pro_clsHPrintFunc.fncGetSqlWhere(strTblHead, pri_srtCdtn.srtShisetsu.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo)
            ' Only planned menus get the extra filter on lot number 0, so planned rows with
            ' another lot number are left out of the report.
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.yotei Then
                'ロットNo=0
                strSel &= " AND (" & strTblHead & ".ロット番号 = 0)" & Environment.NewLine
            End If
            Return pro_clsDb.fncGetTblData(enmDataKind, , strSel)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

#End Region

#Region "ヘッダ項目設定"

    '**********************************************
    '処理概要：ヘッダ項目設定処理（上書用）
    '引数　　：無し
    '戻り　　：無し
    '備考　　：実装時に使用する関数
    '　　　　　下記処理は最低記載の事
    '　　　　　Call subHeadItemSetBlock()
    '　　　　　Call subHeadItemSetBlockEiyo()
    '　　　　　必要に応じ、下記を追加
    '　　　　　subHeadItemSetItem()
    '**********************************************
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            '**********************************************
            '表の最上部に項目を追加する場合の処理
            'ヘッダー行位置初期値.項目設定行位置
            '0かマイナスとすれば表の最上部に項目を設定可能
            Dim intRowHead As Integer = 0
            ' Row counter for header items: 1 (title, seal), 2 (facility), 3 (print date, range,
            ' kind, job type, selection), 5 (nutrient names), 7 (units). Row 7 sits right above
            ' the first item row, 8.
            Dim intRowItem As Integer = 0

            'ｸﾞﾙｰﾌﾟ項目
            intRowItem = 1
            Call subHeadItemSetTitle(c_header_col.title, intRowItem)
            '押印欄
            Call subHeadItemSetOuin(c_header_col.ouin, intRowItem, c_header_col.ouin_offx)

            intRowItem += 1
            '施設名
            Call subHeadItemSetItem(c_header_col.shisetsu, intRowItem, pri_srtCdtn.srtShisetsu.strNm)
            intRowItem += 1
            Call subHeadItemSetPrintDate(c_header_col.print_date, intRowItem)

            ' The start and end dates are both formatted by the same date helper and joined with a
            ' wave dash.
            Call subHeadItemSetItem(c_header_col.date_YMD, intRowItem, pro_clsDate.fncGetYmdJp(pri_srtCdtn.srtDate.strS, , True) & " ～ " & pro_clsDate.fncGetYmdJp(pri_srtCdtn.srtDate.strE, , True))
            '種類
            Call subHeadItemSetItem(c_header_col.shurui, intRowItem, pri_srtCdtn.strKonKindNm)
            '職種
            Call subHeadItemSetItem(c_header_col.shokushu, intRowItem, pri_srtCdtn.srtShokushu.strNm)
            Call subHeadItemSetItem(c_header_col.sel, intRowItem, pri_srtCdtn.srtEda.strNm)

            intRowItem += 2
            ' Nutrient names and units run from column 8, one column per nutrient, the same grid
            ' the item rows and footer use.
            Call subHeadItemSetEiyoNm(intRowItem, c_list_col.eiyo_start, c_list_col.eiyo_interval)
            intRowItem += 2
            Call subHeadItemSetEiyoTani(intRowItem, c_list_col.eiyo_start, c_list_col.eiyo_interval)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "印刷データセット"
    ''' <summary>
    ''' Detects group changes by comparing each row's date, time division and dish number with the
    ''' previous row's, so rows of the same date, time division and dish must be next to each other
    ''' in prm_dt. A dish line is written only when the next group starts, which is why the last one
    ''' is flushed after the loop. The per-date subtotal arrays are sized from pro_intEiyoMax and
    ''' reset after each date.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        Try
            '_献立項目名
            Dim strDate As String = "" '日付
            Dim strOldDate As String = ""
            ' -1 makes the first row always count as a new time division.
            Dim timeKbn As Integer = -1
            Dim oldTimeKbn As Integer = -1
            Dim intBunTimeKbn As Integer = 0
            ' Despite its name, intBunTimeKbn holds the previous row's dish number; intOldRyoNo
            ' holds the current one.
            Dim intOldRyoNo As Integer = 0
            Dim dblHitoriG As Double = 0
            Dim pvtTotalHitoriG As Double
            Dim pvtTotalEiyo(pro_intEiyoMax) As Double
            Dim pvtTotalEiyoNetu(pro_intEiyoMax) As Double
            Dim dblTanka As Double = 0
            Dim curOneTanka As Double = 0
            Dim lngHitoriG As Long = 0
            Dim ryo_nm As String = ""

            Dim pvtTotalHitoriG_syoKei As Double = 0
            Dim pvtTotalEiyo_syoKei(pro_intEiyoMax) As Double
            Dim pvtTotalEiyoNetu_syoKei(pro_intEiyoMax) As Double

            Call subPageFormat()

            Dim intRow As Integer
            For intRow = 0 To prm_dt.Rows.Count - 1

                strDate = prm_dt.Rows(intRow)("献立日").ToString
                intOldRyoNo = Integer.Parse(prm_dt.Rows(intRow)("料理番号"))
                timeKbn = Integer.Parse(prm_dt.Rows(intRow)("時間区分"))
                ' Dates are expected as yyyyMMdd; any other form makes ParseExact throw, and the
                ' error is wrapped by the Catch below.
                Dim dtmDate As Date = DateTime.ParseExact(strDate, "yyyyMMdd", Nothing)

                If strDate <> strOldDate Then
                    If strOldDate = "" Then
                        ' First row only: the month (characters 5 to 6) goes in column 1. The
                        ' first-line check below is skipped here, so row 8 is always written.
                        Call subDataItemSet(1, pro_intRowCnt, Integer.Parse(strDate.Substring(4, 2)))
                    Else
                        ' 暫定的にsubSetMeisai呼び出しをここに移動
                        Me.pro_timeKbn = oldTimeKbn
                        Call subSetMeisai(ryo_nm, intBunTimeKbn, strOldDate, dblHitoriG)
                        dblHitoriG = 0
                        pro_intRowCnt += 1

                        '小計
                        Call subSetShokei(strOldDate, pvtTotalHitoriG, pvtTotalEiyo, pvtTotalEiyoNetu, 0, pvtTotalHitoriG_syoKei, pvtTotalEiyo_syoKei, pvtTotalEiyoNetu_syoKei)
                        dblHitoriG = 0
                        pvtTotalHitoriG_syoKei = 0
                        pvtTotalEiyo_syoKei = New Double(pro_intEiyoMax) {}
                        pvtTotalEiyoNetu_syoKei = New Double(pro_intEiyoMax) {}
                        pro_intRowCnt += 1

                        ' Month change, e.g. 20240131 to 20240201: the month is written again and
                        ' a bottom border goes under the subtotal row.
                        If strDate.Substring(0, 6) <> strOldDate.Substring(0, 6) Then
                            ' Page guard: with start row 8 and 47 rows, row 54 gives 46 ≤ 46 and
                            ' is written, while row 55 gives 47 and is skipped, so nothing reaches
                            ' the footer rows.
                            If pro_intRowCnt - pro_intRowStartItem <= pro_intRowMax - 1 Then
                                Call subDataItemSet(1, pro_intRowCnt, Integer.Parse(strDate.Substring(4, 2)))
                                Call subSetLineBottom(c_list_col.konday_start, c_list.col_max, pro_intRowCnt - 1)
                            End If
                        End If
                    End If


                    If pro_intRowCnt - pro_intRowStartItem <= pro_intRowMax - 1 Then
                        Call subDataItemSet(2, pro_intRowCnt, Integer.Parse(strDate.Substring(6, 2)))
                        Call subDataItemSet(3, pro_intRowCnt, pro_clsDate.fncGetYoubiName(dtmDate, clsEnum.e_week_fmt.str1))
                    End If
                    ' The previous date's dish was already flushed above, so the dish-change check
                    ' below can only flush within the same date.
                    intBunTimeKbn = 0
                    dblHitoriG = 0

                End If

                If intBunTimeKbn <> intOldRyoNo Or _
                    timeKbn <> oldTimeKbn Then
                    ' Within one date, a change of dish or time division closes the previous dish
                    ' line, tagged with the previous time division.
                    If strOldDate = strDate Then
                        Me.pro_timeKbn = oldTimeKbn
                        Call subSetMeisai(ryo_nm, intBunTimeKbn, strOldDate, dblHitoriG)
                        dblHitoriG = 0
                        pro_intRowCnt += 1
                    End If
                End If

                ' On the first row of each time division within a date, the label is written and
                ' the nutrients for that whole date and time division are fetched once (dish -1
                ' means all dishes).
                If timeKbn <> oldTimeKbn Or strDate <> strOldDate Then
                    If pro_intRowCnt - pro_intRowStartItem <= pro_intRowMax - 1 Then
                        Call subDataItemSet(c_list_col.timekbn, pro_intRowCnt, prm_dt.Rows(intRow)("時間区分略称").ToString)
                    End If

                    ' Must be set before fncGetEiyo, which filters by pro_timeKbn.
                    Me.pro_timeKbn = timeKbn

                    ' dblTanka is passed ByRef as the per-person gram output. The second call asks
                    ' for the heat-unit figures used in the subtotals and footer.
                    Dim aryNetu() As Double = fncGetEiyo(strDate, False, , dblTanka)
                    Dim aryNetu_syoKei() As Double = fncGetEiyo(strDate, pro_sys_inf.netu)

                    pvtTotalHitoriG_syoKei += dblTanka
                    For intCntEiyo As Integer = 0 To pro_intEiyoMax - 1
                        pvtTotalEiyo_syoKei(intCntEiyo) += aryNetu(intCntEiyo)
                        pvtTotalEiyoNetu_syoKei(intCntEiyo) += aryNetu_syoKei(intCntEiyo)
                    Next
                    'ここで、栄養素の充足率を当日の合計での計算するための都合がある場合呼び出す
                    pri_clsPrintFuncEiyoHiritu.subSumEiyo(pri_srtCdtn.srtShisetsu.intNo, strDate, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, timeKbn, pri_srtCdtn.intKonKind)
                End If

                strOldDate = strDate
                oldTimeKbn = timeKbn
                intBunTimeKbn = intOldRyoNo

                ryo_nm = prm_dt.Rows(intRow)("料理名").ToString
                ' Updated for every row, so it always holds the label of the last row read.
                pri_strOldTimeKbnNm = prm_dt.Rows(intRow)("時間区分略称").ToString
                '進捗バーカウントアップ処理
                If fncPrgrsBarCountUp() = False Then
                    ' A False from the progress-bar step ends printing at once; no last line,
                    ' subtotal or footer is written.
                    Exit Sub
                End If
            Next

            ' Flushes the last dish and the last date's subtotal. On an empty table the loop never
            ' runs, and these calls get an empty name and date.
            Call subSetMeisai(ryo_nm, intBunTimeKbn, strOldDate, dblHitoriG)
            pro_intRowCnt += 1
            Me.pro_timeKbn = oldTimeKbn
            Call subSetShokei(strDate, pvtTotalHitoriG, pvtTotalEiyo, pvtTotalEiyoNetu, 0, pvtTotalHitoriG_syoKei, pvtTotalEiyo_syoKei, pvtTotalEiyoNetu_syoKei)

            ' Closes the list with a bottom border under the final subtotal row.
            Call subSetLineBottom(c_list_col.konday_start, c_list.col_max, pro_intRowCnt)

            'フッター部
            Call subSetFooter(pvtTotalHitoriG, pvtTotalEiyo, pvtTotalEiyoNetu, curOneTanka)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#Region "最初の行の出力処理"
    ''' <summary>
    ''' Writes the stored time-division label into the time column of the current row, so a new line
    ''' still shows the division it belongs to.
    ''' </summary>
    Protected Overrides Sub subOvrOutputFirstLine()
        '献立種別を直前の行の時間区分にする為の処置
        Call subDataItemSet(c_list_col.timekbn, pro_intRowCnt, Me.pri_strOldTimeKbnNm)
    End Sub
#End Region

#End Region

#Region "サブルーチン"

    ''' <summary>
    ''' 人分ｇ当りの栄養素量を求める(0.00グラムの場合栄養素量のみ取得)
    ''' </summary>
    ''' <param name="prm_strDate">予定者実績日付</param>
    ''' <param name="prm_blnNetu">熱量を取得するか？初期値=Falseの時、栄養素を取得　Trueの時、栄養素の単位[kcal]を取得する</param>
    ''' <param name="prm_intRyoNo">料理番号</param>
    ''' <param name="prm_hitoriBunG">一人分重量ｇ</param>
    ''' <returns>１人分の栄養量</returns>
    ''' <remarks>食品重量が0.00グラムの場合栄養素量のみを取得する</remarks>
    Protected Overrides Function fncGetEiyo(ByVal prm_strDate As String, ByVal prm_blnNetu As Boolean, Optional ByVal prm_intRyoNo As Integer = -1, Optional ByRef prm_hitoriBunG As Double = 0) As Double()
        Try
            ' Leftovers are always excluded here, matching subSetCondition.
            Dim aryRet() As Double = pro_clsCom.fncGetKonEiyokaSisetu(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, pro_timeKbn, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, prm_strDate, prm_intRyoNo, prm_blnNetu, prm_hitoriBunG, pri_srtCdtn.intKonKind, clsEnum.e_zanshoku.no)
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(aryRet, pro_srtEiyoInfo)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' フッターの出力
    ''' </summary>
    ''' <param name="prm_TotalHitoriG">人分合計グラム</param>
    ''' <param name="prm_TotalEiyo">栄養素の人分ｇ当り合計量</param>
    ''' <param name="prm_TotalEiyoNetu">熱量比の人分ｇ当り合計量</param>
    ''' <param name="prm_dblOneTanka">単価</param>
    Private Sub subSetFooter(ByVal prm_TotalHitoriG As Double, ByVal prm_TotalEiyo() As Double, ByVal prm_TotalEiyoNetu() As Double, ByVal prm_dblOneTanka As Double)
        ' Writes four footer rows (55 to 58) per column: period total, daily average, reference
        ' value and sufficiency rate. The ratio row comes after them.
        Try
            Dim dblKijyunti As Double    '基準値
            Dim dblHyouka As Double
            Dim dblJusokuRitu As Double
            Dim lngKonDayCnt As Long
            Dim aryKijun() As Double
            Dim intRow As Integer
            Dim intRowBase As Integer

            dblHyouka = 0
            dblJusokuRitu = 0
            lngKonDayCnt = 0

            ' The average divides by the number of menu days in the whole range under the same
            ' conditions, not by the number of date groups printed.
            lngKonDayCnt = pro_clsHPrintFunc.fncGetKonDayCnt(pri_srtCdtn.srtShisetsu.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE, pri_srtCdtn.srtShokushu.intNo, pri_srtCdtn.srtEda.intNo, , pri_srtCdtn.intKonKind)

            '基準値を取得する
            aryKijun = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtShisetsu.intNo, , dblKijyunti, pri_srtCdtn.srtShokushu.intNo)

            '人分合計グラム
            Call subDataItemSet(c_list_col.hitorig, c_list.row_start_footer, prm_TotalHitoriG)
            ' Gram averages use 2 decimal places, and each nutrient uses its own deci_keta.
            dblHyouka = pro_clsPrintFunc.fncGetHeikin(prm_TotalHitoriG, lngKonDayCnt, 2)
            Call subDataItemSet(c_list_col.hitorig, c_list.row_start_footer + 1, dblHyouka)
            Call subDataItemSet(c_list_col.hitorig, c_list.row_start_footer + 2, dblKijyunti)
            dblJusokuRitu = pro_clsPrintFunc.fncGetJusokuRitu(dblHyouka, dblKijyunti)
            Call subDataItemSet(c_list_col.hitorig, c_list.row_start_footer + 3, dblJusokuRitu)

            For intRow = 0 To pro_intEiyoMax - 1
                '栄養素の合計
                Call subDataItemSet(c_list_col.eiyo_start + intRow, c_list.row_start_footer, prm_TotalEiyoNetu(intRow))

                dblHyouka = pro_clsPrintFunc.fncGetHeikin(prm_TotalEiyoNetu(intRow), lngKonDayCnt, pro_srtEiyoInfo(intRow).deci_keta)
                Call subDataItemSet(c_list_col.eiyo_start + intRow, c_list.row_start_footer + 1, dblHyouka)
                Call subDataItemSet(c_list_col.eiyo_start + intRow, c_list.row_start_footer + 2, aryKijun(intRow))
                dblJusokuRitu = pro_clsPrintFunc.fncGetJusokuRitu(dblHyouka, aryKijun(intRow))
                Call subDataItemSet(c_list_col.eiyo_start + intRow, c_list.row_start_footer + 3, dblJusokuRitu)
            Next

            ' Ratio row written at a fixed row below the footer block.
            intRowBase = 61
            '穀物
            dblHyouka = pri_clsPrintFuncEiyoHiritu.fncGetRatio(1)
            ' Ratio 1 goes in column 8 + 1 = 9 and ratios 2 to 5 go every three columns (12, 15,
            ' 18, 21). All five come from the sums built through subSumEiyo.
            Call subDataItemSet(c_list_col.eiyo_start + 1, intRowBase, dblHyouka)
            '炭水化物
            dblHyouka = pri_clsPrintFuncEiyoHiritu.fncGetRatio(2)
            Call subDataItemSet(c_list_col.eiyo_start + 4, intRowBase, dblHyouka)
            '脂質
            dblHyouka = pri_clsPrintFuncEiyoHiritu.fncGetRatio(3)
            Call subDataItemSet(c_list_col.eiyo_start + 7, intRowBase, dblHyouka)
            'D蛋白質
            dblHyouka = pri_clsPrintFuncEiyoHiritu.fncGetRatio(4)
            Call subDataItemSet(c_list_col.eiyo_start + 10, intRowBase, dblHyouka)
            'D脂質
            dblHyouka = pri_clsPrintFuncEiyoHiritu.fncGetRatio(5)
            Call subDataItemSet(c_list_col.eiyo_start + 13, intRowBase, dblHyouka)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#End Region
End Class
