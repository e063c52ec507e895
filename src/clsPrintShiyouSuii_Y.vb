' Produces a food-usage trend sheet with one entry per food, holding up to twelve monthly quantity
' and cost pairs plus totals, waste, net usage and per-person figures. subSetCondition stores the
' criteria in pri_srtCdtn, and every query and header value reads that structure, so it must be
' called first. fncOvrInitBefore sets the body start row, counts distinct menus and their meal and
' dietitian totals for the header, and maps each yyyyMM in the period to a month slot.
' fncOvrGetDataTable reads the food rows. subOvrDataSet folds consecutive rows for one food into a
' srtPrintInfo, buffers the foods in pri_ListPrintInfo, and writes one page per food composition
' code through subOutputData.
Imports System.Data.SqlServerCe
Imports System.Reflection
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
''' <summary>
''' 使用食品推移（前年度比較）クラス
''' </summary>
''' <remarks></remarks>
Public Class clsPrintShiyouSuii_Y
    Inherits clsBasePrint

    ''' <summary>
    ''' This is the last 0-based month index, not a count, so there are twelve slots, 0 to 11. The
    ''' loop in subOutputData and the ReDim in fncCreateOutputData both rely on that size.
    ''' </summary>
    Private Const pri_conMonthMax As Integer = 11
    ''' <summary>
    ''' Passed only to the header query in subSetHeaderInfo. The detail query in fncOvrGetDataTable
    ''' is called without an order argument.
    ''' </summary>
    Private Const pri_conOrder As String = "order:献立日"

#Region "列定義"
    ''' <summary>行定義</summary>
    Private Enum c_list
        ''' <summary>ヘッダー開始行</summary>
        row_start_header = 1
        ''' <summary>ヘッダー月開始行</summary>
        row_start_header_m = 5
        ''' <summary>項目開始行</summary>
        row_start_item = 7
        ''' <summary>行スパン</summary>
        row_span = 2
        ''' <summary>明細最大行数</summary>
        meisai_max = 23
    End Enum

    ''' <summary>項目列定義（Body部）</summary>
    Protected Enum c_list_col
        ''' <summary>食品名</summary>
        shn_nm = 1
        ''' <summary>開始月（４月）</summary>
        month_start = 3
        ''' <summary>月毎のスパン</summary>
        month_span = 2
        ''' <summary>総量</summary>
        total = 27
        ''' <summary>廃棄</summary>
        haiki = 30
        ''' <summary>実使用量</summary>
        jshiyou = 33
        ''' <summary>実使用量/人</summary>
        jhitori = 36
    End Enum
#End Region

    ''' <summary>
    ''' Filled by subSetCondition and read by every query and header method in the class.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn          '条件格納

    ''' <summary>
    ''' Keyed by the yyyyMM prefix of 献立日. subOvrDataSet parses the value as the 0-based slot index
    ''' into srtSRyou_M.
    ''' </summary>
    Private pri_Month As New Hashtable      '月情報　月（キー）、列（値）
    ''' <summary>
    ''' Holds the month numbers printed as column labels in subOvrHeadItemSet. Their order must
    ''' follow the slot indices held in pri_Month, or the labels will sit over the wrong data
    ''' columns.
    ''' </summary>
    Private pri_MonthVal As New ArrayList   '月情報　月（のみ）
    ''' <summary>
    ''' These three totals are built once in subSetHeaderInfo from a query that has no composition
    ''' or usage filter, so they cover every menu in the period. pri_lngJNin is also the divisor for
    ''' the per-person figures in subOutputData.
    ''' </summary>
    Private pri_lngKonCnt As Long           '献立回数合計
    Private pri_lngJNin As Long             '食数計
    Private pri_decKNin As Decimal        '管理栄養士

    ''' <summary>印刷データ保持用</summary>
    Private pri_ListPrintInfo As New ArrayList

    ''' <summary>条件構造体</summary>
    Private Structure srtCdtn
        '共通条件はメンバーをラップしておく
#Region "共通　部分"
        ''' <summary>校種</summary>
        Public srtSchool As CdtnSub_No
        ''' <summary>枝番</summary>
        Public intEdaNo() As Integer
        ''' <summary>
        ''' When this array has more than one entry, the header shows 複数枝番 instead of a single
        ''' branch name.
        ''' </summary>
        Public strEdaNm() As String
        ''' <summary>献立期間（月）</summary>
        Public srtDate_YM As CdtnSub_RangeDt
        ''' <summary>献立期間（日時）</summary>
        Public srtDate As CdtnSub_RangeDt
#End Region

#Region "固有　部分"
        ''' <summary>献立推移種類</summary>
        Public intKonKind As e_kon_kind
        ''' <summary>
        ''' Printed as text in header row 3. The numeric intKonKind is what chooses the tables and
        ''' the unit-price rule.
        ''' </summary>
        Public strKonKindNm As String
        ''' <summary>食品構成Ｓ</summary>
        Public srtShnKsiS As CdtnSub_No
        ''' <summary>食品構成Ｅ</summary>
        Public srtShnKsiE As CdtnSub_No
#End Region
    End Structure

    ''' <summary>印刷データ格納用構造体</summary>
    Private Structure srtPrintInfo
        ''' <summary>
        ''' Taken from the 呼び名 column of the food's first row.
        ''' </summary>
        Public strShnNm As String               '食品名
        ''' <summary>
        ''' Twelve slots, indexed through pri_Month. A slot whose blnKonFlg is still False is left
        ''' blank on the sheet rather than printed as zero.
        ''' </summary>
        Public srtSRyou_M() As srtData          '食品量_月
        ''' <summary>
        ''' A single running total of waste quantity and waste cost for the food across all months.
        ''' </summary>
        Public srtHRyou As srtData              '廃棄量
    End Structure
    ''' <summary>データ部構造体</summary>
    Private Structure srtData
        ''' <summary>
        ''' Set True as soon as any row falls in that month. This happens even when the summed
        ''' quantity turns out to be 0, so a zero is then printed.
        ''' </summary>
        Public blnKonFlg As Boolean
        Public decSRyou As Decimal  '食品量
        Public lngKingaku As Long      '金額
    End Structure

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">フォームクラス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' 条件設定
    ''' </summary>
    ''' <param name="prm_intSchoolNo">校種コード（１～）</param>
    ''' <param name="prm_strSchoolNm">校種名</param>
    ''' <param name="prm_intEdaNo">枝番コード（１～）</param>
    ''' <param name="prm_strEdaNm">枝番名称</param>
    ''' <param name="prm_strDateS">開始日（６桁固定）</param>
    ''' <param name="prm_strDateE">終了日（６桁固定）</param>
    ''' <param name="prm_intKonKind">献立種類</param>
    ''' <param name="prm_strKonKindNm">献立種類名</param>
    ''' <param name="prm_intShnKsiCdS">食品構成開始コード</param>
    ''' <param name="prm_strShnKsiNmS">食品構成開始名</param>
    ''' <param name="prm_intShnKsiCdE">食品構成終了コード</param>
    ''' <param name="prm_strShnKsiNmE">食品構成終了名</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                                ByVal prm_intEdaNo() As Integer, ByVal prm_strEdaNm() As String, _
                                ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                                ByVal prm_intKonKind As e_kon_kind, ByVal prm_strKonKindNm As String, _
                                ByVal prm_intShnKsiCdS As Integer, ByVal prm_strShnKsiNmS As String, _
                                ByVal prm_intShnKsiCdE As Integer, ByVal prm_strShnKsiNmE As String)
        '校種
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        '献立枝番
        pri_srtCdtn.intEdaNo = prm_intEdaNo
        pri_srtCdtn.strEdaNm = prm_strEdaNm
        '期間
        pri_srtCdtn.srtDate_YM.strS = prm_strDateS
        pri_srtCdtn.srtDate_YM.strE = prm_strDateE
        ' Turns the 6-digit yyyyMM start into the first day of that month, yyyyMM01, for the
        ' date-range filter. The end value comes from fncGetMonthLastDay as the last day of the
        ' end month, in yyyyMMdd.
        pri_srtCdtn.srtDate.strS = prm_strDateS & "01"
        pri_srtCdtn.srtDate.strE = pro_clsDate.fncGetMonthLastDay(prm_strDateE, e_date_type.text, "yyyyMMdd")
        '献立種類
        pri_srtCdtn.intKonKind = prm_intKonKind
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        '食品構成Ｓ、Ｅ
        pri_srtCdtn.srtShnKsiS.intNo = prm_intShnKsiCdS
        pri_srtCdtn.srtShnKsiS.strNm = prm_strShnKsiNmS
        pri_srtCdtn.srtShnKsiE.intNo = prm_intShnKsiCdE
        pri_srtCdtn.srtShnKsiE.strNm = prm_strShnKsiNmE
    End Sub

    ''' <summary>
    ''' 初期処理（前）
    ''' </summary>
    ''' <returns>True:正常、False:異常</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Order matters here. subSetHeaderInfo fills the menu, meal and dietitian totals that
        ' subOvrHeadItemSet prints, and subSetMonthInfo fills pri_Month and pri_MonthVal, which
        ' the data pass and the month labels both need.
        Try
            'Row数セット
            subSetRowStart(c_list.row_start_item)
            'ヘッダーをセット
            subSetHeaderInfo()

            '初期処理実行
            pro_clsPrintFunc.subSetMonthInfo(pri_srtCdtn.srtDate_YM.strS, pri_srtCdtn.srtDate_YM.strE, pri_conMonthMax, pri_Month, pri_MonthVal)

            Return True
        Catch ex As clsShard.ThrowException
            ' Every method in this class handles errors the same way. A ThrowException gets this
            ' method added to its route and is rethrown; any other exception is wrapped in a new
            ' ThrowException carrying the message and the method name.
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' ヘッダー情報セット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetHeaderInfo()
        Try
            '初期化
            Dim intKonNo_Bak As Integer = -1
            Dim strKonDt_Bak As String = ""
            Dim htKonKey As New Hashtable
            pri_lngKonCnt = 0   '献立数はグローバル領域（帳票クラス(親)にも持っているが、別に持つ）
            pri_lngJNin = 0     '食数
            pri_decKNin = 0     '管理栄養士数

            'Where項目作成
            Const strShiyouRyou As Boolean = False
            Const strShnKsi As Boolean = False
            ' Both flags are False, so this WHERE keeps only the base, period and individual-pack
            ' conditions. Menus are therefore counted even when none of their foods fall in the
            ' chosen composition range or have positive usage.
            Dim strWhere As String = fncGetSqlWhere(strShiyouRyou, strShnKsi)

            '実施テーブル取得
            Dim eDataKind As e_data_kind = IIf(pri_srtCdtn.intKonKind = e_kon_kind.jisseki, e_data_kind.p_Print17_jsk, e_data_kind.p_Print18_yti)
            ' Only the 実績 kind reads the p_Print17_jsk data; any other kind reads the 予定 data.
            ' fncGetSqlWhere chooses its table name by the same test.
            Using dt As DataTable = pro_clsDb.fncGetTblData(eDataKind, , strWhere, , pri_conOrder)
                For ii As Integer = 0 To dt.Rows.Count - 1
                    Dim dtRow As DataRow = dt.Rows(ii)
                    Dim intKonNo As Integer = Integer.Parse(dtRow("献立枝番"))
                    Dim strKonDt As String = dtRow("献立日").ToString

                    ' A menu is counted once for each distinct pair of branch and date, whatever
                    ' the row order.
                    If Not htKonKey.ContainsKey(intKonNo & "," & strKonDt) Then
                        pri_lngKonCnt += 1

                        ' Only the first element of the returned array is read. Meal and dietitian
                        ' counts are added once per distinct branch-and-date pair, so duplicate
                        ' food rows for one menu do not inflate them.
                        Dim ConReturn() As srtShs = pro_clsCom.fncGetShs(pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, intKonNo, strKonDt, pri_srtCdtn.intKonKind)
                        With ConReturn(0)
                            pri_lngJNin += .jitu_nin
                            pri_decKNin += .kan_nin
                        End With

                        intKonNo_Bak = intKonNo
                        strKonDt_Bak = strKonDt
                        htKonKey.Add(intKonNo & "," & strKonDt, Nothing)
                    End If
                Next
            End Using
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 条件作成
    ''' </summary>
    ''' <param name="prm_blnShiyouRyouFlg">使用量判定フラグ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncGetSqlWhere(Optional ByVal prm_blnShiyouRyouFlg As Boolean = True, Optional ByVal prm_blnShnKsi As Boolean = True) As String
        Try
            Dim strSqlWhere As String = ""
            Dim strValue As String = ""         '入力値

            ' Must match the table chosen by the data kind in the callers; otherwise the column
            ' prefixes in the WHERE would name a table that is not in the query.
            Dim strTable As String = IIf(pri_srtCdtn.intKonKind = e_kon_kind.jisseki, "T_献立実績食品", "T_献立予定食品")

            '基本条件
            strSqlWhere = pro_clsPrintFunc.fncGetSqlWhere(strTable, pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.intEdaNo, _
                                                            pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
            ' Keeps rows that are not individually packed, together with packed rows that carry a
            ' nonzero 個付番号. Packed rows whose 個付番号 is 0 are dropped.
            strSqlWhere &= "AND (" & strTable & ".個付フラグ = 0 OR (" & strTable & ".個付フラグ = 1 AND " & strTable & ".個付番号 <> 0))" & vbNewLine

            '食品構成
            If prm_blnShnKsi = True Then
                strValue &= " AND M_食品.食品構成コード BETWEEN {0} AND {1} " & vbNewLine
                ' BETWEEN is inclusive, so with S = 2 and E = 4 the codes 2, 3 and 4 are all kept.
                strValue = String.Format(strValue, pri_srtCdtn.srtShnKsiS.intNo, pri_srtCdtn.srtShnKsiE.intNo)
                strSqlWhere &= strValue
            End If

            'SQL文-使用量判定
            If prm_blnShiyouRyouFlg = True Then
                ' Drops food rows with no usage. fncOvrGetDataTable turns this on; the header
                ' count turns it off.
                strValue = " AND {0}.使用量1 > 0" & vbNewLine
                strValue = String.Format(strValue, strTable)
                strSqlWhere &= strValue
            End If
            Return strSqlWhere
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' データテーブルを返す
    ''' </summary>
    ''' <returns>取得したテーブル</returns>
    ''' <remarks>一覧系など</remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            Const prm_blnShiyouRyouFlg As Boolean = True
            Const prm_blnShnKsi As Boolean = True
            Dim strWhere As String = fncGetSqlWhere(prm_blnShiyouRyouFlg, prm_blnShnKsi)

            '実施テーブル取得
            Dim eDataKind As e_data_kind = IIf(pri_srtCdtn.intKonKind = e_kon_kind.jisseki, e_data_kind.p_Print17_jsk, e_data_kind.p_Print18_yti)

            ' No sort order is passed here. The grouping in subOvrDataSet still needs the rows to
            ' arrive ordered by composition code and then by food.
            Return pro_clsDb.fncGetTblData(eDataKind, , strWhere)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' ヘッダー項目セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            '行は１から始まる
            Dim intRow As Integer

            intRow = 1
            '「期間：」　情報ラベルセット
            subHeadItemSetTitle(9, intRow)

            '開始年月（和暦）の設定（1行目）
            intRow = 2
            ' fncGetYmdJp receives the whole yyyyMM range and gives the period text for header row
            ' 2.
            Dim strDate As String = fncGetYmdJp(pri_srtCdtn.srtDate_YM)
            subHeadItemSetItem(1, intRow, strDate)

            '献立推移
            intRow = 3
            subHeadItemSetItem(1, intRow, pri_srtCdtn.strKonKindNm)

            '校種名と枝番名の設定（2行目）
            Dim strEda As String = IIf(pri_srtCdtn.strEdaNm.Length > 1, "複数枝番", pri_srtCdtn.strEdaNm(0))
            ' With a single branch its name is shown; with more than one, the fixed text 複数枝番 is
            ' shown. The first element is read in the single-branch case, so the array must not be
            ' empty.
            subHeadItemSetItem(2, intRow, strEda)

            '献立回数
            subHeadItemSetItem(7, intRow, CDbl(pri_lngKonCnt))
            '食数
            subHeadItemSetItem(11, intRow, CDbl(pri_lngJNin))
            '管理栄養士
            subHeadItemSetItem(16, intRow, CDbl(pri_decKNin))
            '校種
            subHeadItemSetItem(33, intRow, pri_srtCdtn.srtSchool.strNm)
            '印刷日付
            subHeadItemSetPrintDate(38, intRow)
            '押印
            subHeadItemSetOuin(27, 1, 3, 0)


            '月の表示
            Dim intColMonth As Integer
            intRow = 5
            intColMonth = 3
            ' Labels start at row 5, column 3, and step two columns. These literals match
            ' row_start_header_m, month_start and month_span, so the labels stay above the
            ' quantity and cost pairs written in subOutputData.
            For Each intMonth As Integer In pri_MonthVal
                strDate = CStr(intMonth) & "月"
                subHeadItemSetItem(intColMonth, intRow, strDate)
                intColMonth += 2
            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' データ部セット
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim intKonNo_Bak As Integer = -1
            Dim intShkKsiCd_Bak As Integer = -1
            Dim intShkGrp_Bak As Integer = -1
            Dim intShkCd_Bak As Integer = -1
            Dim strShkEda_Bak As String = ""
            Dim srtPrintInfoBak As New srtPrintInfo
            Dim blnFirst As Boolean = True
            ' A new srtPrintInfo starts whenever the composition code, group, food code or food
            ' branch differs from the previous row. Rows for one food must therefore be adjacent,
            ' or the food would be split into several lines.
            For ii As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dtRow As DataRow = prm_dt.Rows(ii)
                Dim intShkKsiCd As Integer = Integer.Parse(dtRow("食品構成コード"))
                Dim intShkGrp As Integer = Integer.Parse(dtRow("食品群"))
                Dim intShkCd As Integer = Integer.Parse(dtRow("食品コード"))
                Dim strShkEda As String = dtRow("食品枝番").ToString
                If intShkKsiCd <> intShkKsiCd_Bak Or intShkGrp_Bak <> intShkGrp Or intShkCd_Bak <> intShkCd Or strShkEda_Bak <> strShkEda Then
                    ' blnFirst stops the empty initial structure from being added to the buffer on
                    ' the first row.
                    If Not blnFirst Then
                        ' The finished previous food is added before the composition check below.
                        ' That way subOutputData writes it on the old composition's page, while
                        ' the food just created goes to the new page.
                        pri_ListPrintInfo.Add(srtPrintInfoBak)
                    End If
                    blnFirst = False
                    srtPrintInfoBak = fncCreateOutputData(dtRow)
                End If

                ' A change of composition code always also counts as a change of food, because the
                ' code is part of the key above, so the buffer already holds every food of the old
                ' composition at this point.
                If intShkKsiCd <> intShkKsiCd_Bak Then
                    ' On the first row the previous code is -1, so there is nothing to write and
                    ' no new page is started; only the header name, the buffer and the row counter
                    ' are set.
                    If intShkKsiCd_Bak <> -1 Then
                        subOutputData()
                        subNewPage()
                    End If
                    '食品構成名セット
                    subHeadItemSet(dtRow("食品構成名称").ToString)
                    subClearBuf()
                    ' Resets writing to the first body row of the fresh page, which is
                    ' row_start_item as passed to subSetRowStart.
                    pro_intRowCnt = fncGetRowStart()    '行カウンターセット
                    intShkKsiCd_Bak = intShkKsiCd
                End If

                ' The first six characters of 献立日 are the yyyyMM key. Every row date must fall
                ' inside the period mapped by subSetMonthInfo, or the lookup finds no slot.
                Dim strMonth As String = dtRow("献立日").ToString.Substring(0, 6)
                Dim intMonth As Integer = Integer.Parse(pri_Month.Item(strMonth))
                srtPrintInfoBak.srtSRyou_M(intMonth).blnKonFlg = True   '献立日があることを示すフラグ
                ' The month slot and the waste total are passed ByRef, so subSummary adds into the
                ' array element and the structure field in place.
                subSummary(dtRow, srtPrintInfoBak.srtSRyou_M(intMonth), srtPrintInfoBak.srtHRyou)

                intShkGrp_Bak = intShkGrp
                intShkCd_Bak = intShkCd
                strShkEda_Bak = strShkEda
                ' When the progress check returns False, the method ends at once, and the buffered
                ' foods are neither added nor written.
                If fncPrgrsBarCountUp() = False Then Exit Sub
            Next
            ' Adds the last food and writes the last composition's page, since no composition
            ' change follows the final row.
            pri_ListPrintInfo.Add(srtPrintInfoBak)
            subOutputData()  '最後のデータ
            If fncPrgrsBarCountUp() = False Then Exit Sub

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' バッファクリア
    ''' </summary>
    ''' <param name="prm_blnAll"></param>
    ''' <remarks></remarks>
    Protected Sub subClearBuf(Optional ByVal prm_blnAll As Boolean = True)
        Try
            pri_ListPrintInfo.Clear()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 出力データ作成
    ''' </summary>
    ''' <param name="prm_dtRow">対象の行</param>
    ''' <returns>作成したデータ</returns>
    ''' <remarks></remarks>
    Private Function fncCreateOutputData(ByVal prm_dtRow As DataRow) As srtPrintInfo
        Try
            fncCreateOutputData = New srtPrintInfo

            '食品名取得
            fncCreateOutputData.strShnNm = prm_dtRow("呼び名").ToString
            ' Twelve slots, 0 to 11, to match pri_conMonthMax. Each slot starts with no menu flag
            ' and zero totals.
            ReDim fncCreateOutputData.srtSRyou_M(11)
            For ii As Integer = 0 To UBound(fncCreateOutputData.srtSRyou_M)
                fncCreateOutputData.srtSRyou_M(ii).blnKonFlg = False
            Next

            Return fncCreateOutputData

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 集計処理（食品量、（金額）
    ''' </summary>
    ''' <param name="prm_dtRow">対象の行</param>
    ''' <param name="prm_srtSRyou_M">食品量＼月別</param>
    ''' <param name="prm_srtHRyou">食品量＼廃棄</param>
    ''' <remarks></remarks>
    Private Sub subSummary(ByVal prm_dtRow As DataRow, ByRef prm_srtSRyou_M As srtData, ByRef prm_srtHRyou As srtData)
        Try
            '計算項目
            Dim decShiyouRyou As Decimal = Decimal.Parse(prm_dtRow("使用量"))
            Dim blnKobetu As Boolean = Boolean.Parse(prm_dtRow("個付フラグ"))
            '２，３項
            Dim decSRyou As Decimal
            If blnKobetu = False Then
                Dim decShiyouRyouKansan As Decimal = Decimal.Parse(prm_dtRow("使用量換算"))
                ' Quantity = usage × conversion ÷ 1000; individually packed rows use 個付内容量 in
                ' place of 使用量換算. For example, usage 50 with 使用量換算 1000 gives 50.00, and usage 3
                ' with 個付内容量 200 gives 0.60. The result is rounded with sisyagonyu to 2 places.
                decSRyou = decShiyouRyou * (decShiyouRyouKansan / 1000)
            Else
                Dim decKobetuNaiyouryo As Decimal = Decimal.Parse(prm_dtRow("個付内容量"))
                decSRyou = decShiyouRyou * (decKobetuNaiyouryo / 1000)
            End If
            decSRyou = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decSRyou, 2)

            '食品量_廃棄　　取得数量項目「使用量」(2桁）×「廃棄量」
            Dim decHRyou As Decimal = 0
            Dim intShiyoTani As Integer = Integer.Parse(prm_dtRow("使用量単位"))
            ' Waste is counted only for rows that are not individually packed and whose 使用量単位 is
            ' 1; all other rows add 0 waste.
            If blnKobetu = False And intShiyoTani = 1 Then
                decHRyou = Decimal.Parse(prm_dtRow("廃棄量"))
            End If

            '月別に食品量、金額を集計    
            '食品量
            '金額
            Dim decHKingaku As Decimal = fncCalcKingaku(prm_dtRow, decShiyouRyou)
            Dim decSKingaku As Decimal = fncCalcKingaku(prm_dtRow, decHRyou)

            '食品量_月
            prm_srtSRyou_M.decSRyou += decSRyou     '数量
            prm_srtSRyou_M.lngKingaku += decHKingaku   '金額
            '食品量_廃棄
            prm_srtHRyou.decSRyou += decHRyou * (Decimal.Parse(prm_dtRow("使用量換算")) / 1000)
            prm_srtHRyou.lngKingaku += decSKingaku
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 単価*数量計算　金額
    ''' </summary>
    ''' <param name="prm_dtRow">対象行</param>
    ''' <param name="prm_decShiyouRyou">使用量</param>
    ''' <returns>金額</returns>
    ''' <remarks></remarks>
    Private Function fncCalcKingaku(ByVal prm_dtRow As DataRow, ByVal prm_decShiyouRyou As Decimal) As Long
        Try
            Dim decTanka As Decimal = fncGetTanka(prm_dtRow)
            ' Example: usage 50 × unit price 2.4 gives 120. This is rounded to a whole amount
            ' before tax, and the tax from fncGetTax uses kirisute to 0 places, so the returned
            ' Long has no fraction left for CLng to round.
            Dim decKingaku As Decimal = prm_decShiyouRyou * decTanka    '金額

            '最終的な金額（Ｃ）は×１００（Ｂ）の小数点以下を四捨五入とする
            decKingaku = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decKingaku, 0)
            '課税区分が０（非課税）の場合
            '最終的な金額（Ｄ）は金額（Ｃ）　＋　消費税とする
            '消費税　＝　金額（Ｃ）　×　消費税率

            If Integer.Parse(prm_dtRow("課税区分")) = 0 Then
                Dim decZei As Decimal = pro_clsPrintFunc.fncGetTax(decKingaku, e_hasu_mode.kirisute, 0, Integer.Parse(prm_dtRow("消費税率区分")))
                decKingaku += decZei
            End If

            Return CLng(decKingaku)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 単価を返す
    ''' </summary>
    ''' <param name="prm_dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetTanka(ByVal prm_dtRow As DataRow) As Decimal
        Try
            Dim decReturn As Decimal = 0

            '「献立種類」が　2.予定　の場合：単価＝予定献立食品．使用量単価
            '「献立種類」が　1.実施　の場合：納品量換算＝納品量換算0である場合　納品単価/1000
            '
            '　　　　　　　　　　　　　　　　個付けの場合：　SQLで取得した納品単価をそのまま採用
            '　　　　　　　　　　　　　　　　単品の場合：　　SQLで取得した納品単価
            '　　　　　　　　　　　　　    　　　/
            '　　　　　　　　　　　　　    　　SQLで取得した納品量換算

            'クライテリアを使用した切り分け
            Select Case pri_srtCdtn.intKonKind
                Case e_kon_kind.yotei   '予定時（２）
                    ' 使用量単価 is taken as it stands for planned menus.
                    decReturn = Decimal.Parse(prm_dtRow("使用量単価"))

                Case e_kon_kind.jisseki '実施時（１）
                    ' For actual menus, individually packed rows keep 納品単価 unchanged; other rows
                    ' are converted with 使用量換算 and 納品量換算. Any other menu kind returns 0, so its
                    ' cost is 0.
                    decReturn = Decimal.Parse(prm_dtRow("納品単価"))
                    If Boolean.Parse(prm_dtRow("個付フラグ")) = False Then
                        decReturn = pro_clsPrintFunc.fncGetShiyouRyouTanka(Decimal.Parse(prm_dtRow("使用量換算")), Decimal.Parse(prm_dtRow("納品単価")), Decimal.Parse(prm_dtRow("納品量換算")))
                    End If

            End Select

            Return decReturn
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' データ出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subOutputData()
        Try
            Dim decTotalshiyouryo As Decimal
            Dim lngTotalKingaku As Long

            ' Extra row pairs must exist before any food is written, because each food takes two
            ' sheet rows: quantity above and cost below.
            subPageFormat()
            For Each srtPrintInfo As srtPrintInfo In pri_ListPrintInfo
                decTotalshiyouryo = 0
                lngTotalKingaku = 0
                subDataItemSet(c_list_col.shn_nm, pro_intRowCnt, srtPrintInfo.strShnNm)

                Dim intCol As Integer = c_list_col.month_start
                ' Month slot ii is written at column 3 + 2 × ii, so slot 11 lands in column 25,
                ' just left of the total at column 27.
                For ii As Integer = 0 To pri_conMonthMax
                    With srtPrintInfo.srtSRyou_M(ii)
                        If .blnKonFlg = True Then
                            '４，６項　数量
                            Dim decShiyouRyou As Decimal = .decSRyou    '食品量＼月別
                            ' Each month is rounded to 1 place before being added, so the total
                            ' equals the sum of the printed monthly values. Months without a flag
                            ' add nothing.
                            decShiyouRyou = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decShiyouRyou, 1)
                            Dim lngKingaku As Long = .lngKingaku

                            subDataItemSet(intCol, pro_intRowCnt, decShiyouRyou)
                            subDataItemSet(intCol, pro_intRowCnt + 1, lngKingaku)

                            'Total
                            decTotalshiyouryo += decShiyouRyou
                            lngTotalKingaku += lngKingaku
                        End If
                        intCol += c_list_col.month_span
                    End With
                Next

                '月計
                intCol = c_list_col.total
                subDataItemSet(intCol, pro_intRowCnt, decTotalshiyouryo)
                subDataItemSet(intCol, pro_intRowCnt + 1, lngTotalKingaku)

                '廃棄
                intCol = c_list_col.haiki
                ' The rounding is written to the loop's copy of the structure, and actual usage
                ' below is computed from that rounded waste.
                srtPrintInfo.srtHRyou.decSRyou = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, srtPrintInfo.srtHRyou.decSRyou, 1)
                subDataItemSet(intCol, pro_intRowCnt, srtPrintInfo.srtHRyou.decSRyou)
                subDataItemSet(intCol, pro_intRowCnt + 1, srtPrintInfo.srtHRyou.lngKingaku)

                '実使用量
                intCol = c_list_col.jshiyou
                '実使用量１
                Dim decJShiyou As Decimal = decTotalshiyouryo - srtPrintInfo.srtHRyou.decSRyou
                subDataItemSet(intCol, pro_intRowCnt, decJShiyou)

                '実使用量単価
                Dim decJTanka As Decimal = 0
                If decTotalshiyouryo <> 0 Then
                    ' Unit price = total cost ÷ total quantity, rounded to a whole number; it
                    ' stays 0 when the quantity total is 0. Example: cost 3600 over quantity 12.0
                    ' gives 300.
                    decJTanka = lngTotalKingaku / decTotalshiyouryo
                    decJTanka = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decJTanka, 0)
                End If
                subDataItemSet(intCol, pro_intRowCnt + 1, decJTanka)

                '実　使用　量　
                intCol = c_list_col.jhitori
                Dim decHitori As Decimal = 0
                If pri_lngJNin <> 0 Then
                    ' Per-person amount = actual usage × 1000 ÷ meal count, rounded to 1 place.
                    ' Example: total 12.0 minus waste 2.0 gives 10.0, and over 400 meals that is
                    ' 10000 ÷ 400 = 25.0. It stays 0 when there are no meals.
                    decHitori = (decJShiyou * 1000) / pri_lngJNin
                    decHitori = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decHitori, 1)
                End If
                subDataItemSet(intCol, pro_intRowCnt, decHitori)
                '実　使用　単価
                Dim decJTanka_h As Decimal = decHitori * (decJTanka / 1000)
                decJTanka_h = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decJTanka_h, 2)
                subDataItemSet(intCol, pro_intRowCnt + 1, decJTanka_h)

                ' Moves past the food's quantity row and cost row.
                pro_intRowCnt += 2  '改行
            Next
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダー項目セット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subHeadItemSet(ByVal prm_strShnKsiNm As String)
        Try
            '行は１から始まる
            Dim intRow As Integer

            '食品構成名
            intRow = 2
            ' Written with subDataItemSet rather than a header call, once per composition group,
            ' so each page shows its own composition name in row 2, column 4.
            subDataItemSet(4, intRow, prm_strShnKsiNm)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 必要行を挿入
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageFormat()
        Try
            '行数
            Dim intCnt As Integer = pri_ListPrintInfo.Count
            ' The template holds meisai_max (23) foods, so 30 foods would need 7 extra row pairs.
            If intCnt > c_list.meisai_max Then
                '行を追加
                subAddRow(intCnt - c_list.meisai_max)
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 行コピー　ただし、同意なしでの挿入の為、末尾部分の罫線は保証されない
    ''' </summary>
    ''' <param name="prm_intAddRowCnt"></param>
    ''' <remarks></remarks>
    Protected Sub subAddRow(ByVal prm_intAddRowCnt As Integer)
        Try
            For ii As Integer = 1 To prm_intAddRowCnt
                Dim DstRowIndex As Integer
                Dim SourceRowIndex As Integer

                ' Each added food inserts the two rows at start+2 and start+3 as copies at start+4
                ' and start+5. With start row 7, rows 9 and 10 are copied to 11 and 12.
                For jj As Integer = 0 To 1

                    SourceRowIndex = 2 + fncGetRowStart + jj
                    DstRowIndex = 4 + fncGetRowStart + jj

                    subRowInsertCopied(SourceRowIndex, DstRowIndex)
                Next
            Next

            Dim lngSourceRowIndex As Integer = 2 + fncGetRowStart
            Dim lngcolIndex As Integer = 38
            Dim lngSourceRowIndex2 As Integer = 4 + fncGetRowStart - 1
            For ii As Integer = 1 To prm_intAddRowCnt

                ' Target rows step by two from start+4: with start row 7, ii = 1 targets row 11
                ' and ii = 2 targets row 13. The two source rows, up to column 38, are pasted
                ' there to carry their layout to the new pair.
                Dim lngTargetRowIndex As Integer = fncGetRowStart + 2 * (1 + ii)

                subDataCopyPaste(1, lngSourceRowIndex, lngcolIndex, lngSourceRowIndex2, 1, lngTargetRowIndex, True)

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
