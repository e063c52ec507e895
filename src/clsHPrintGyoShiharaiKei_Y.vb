' Prints a payment summary with one block per delivery supplier and two columns per month in the
' chosen range. Each block gives the month's payment and its pre-tax amount and consumption tax
' per tax band. subSetCondition stores the facility group, month range, supplier selector and
' print kind in pro_srtCdtn, which the SQL builders and the header code read. fncOvrInitBefore
' must run before subOvrDataSet, because it sets the supplier count used to size the sheet and
' pri_TaxRateMatchFlg, which chooses three-row blocks (one combined band) or five-row blocks (two
' bands). subOvrDataSet walks the rows from fncOvrGetDataTable, sums amounts per supplier and
' month, taxes each delivery day through fncCalcSotoTax, hands each finished supplier to
' subOutputLine, then writes grand totals and page breaks. Each method adds its type and method
' name to a clsShard.ThrowException before rethrowing, and wraps any other exception in one.
Imports AdvanceSoftware.VBReport7

Public Class clsHPrintGyoShiharaiKei_Y
    Inherits clsBasePrint

    '改良履歴(2017.08.28)
    '軽減税率対応
    '不要な共通変数等を削除、項目は4項目としその他を表記しない対応
    'change start 2013.10.01

    Protected pro_clsHPrintFunc As clsHPrintFunc                     '専用の共通関数用変数

    '//////////////////////////////////////////////////////////////////////
    '動作条件
    Protected pro_srtCdtn As srtCdtn

    '帳票固有
    ''' <summary> 軽減税率対応 </summary>
    Private pri_TaxRateMatchFlg As Boolean
    ''' <summary>
    ''' Label template for a band's pre-tax line; {0} takes the rate as a whole number padded to two
    ''' characters, so a rate of 8 gives " 8% 対象(税抜)" and a rate of 10 gives "10% 対象(税抜)".
    ''' </summary>
    Private pri_strTaxItem = "{0}% 対象(税抜)"
    ''' <summary>
    ''' Instance field initializers run right after MyBase.New in the constructor, so pro_sys_inf
    ''' must already hold tax_rate(1) and tax_rate(2) by then; these labels are then fixed for the
    ''' object's life and do not follow later rate changes. Int drops any fraction before padding.
    ''' </summary>
    Private pri_strTaxWork = String.Format(pri_strTaxItem, Int(pro_sys_inf.tax_rate(1)).ToString.PadLeft(2))
    Private pri_strTaxWork2 = String.Format(pri_strTaxItem, Int(pro_sys_inf.tax_rate(2)).ToString.PadLeft(2))
    '//////////////////////////////////////////////////////////////////////

    '動作に関する共通宣言
    Protected pro_GyoshaKensu As Integer = 0

    '２行目開始とする
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Header columns; shisetsu and taisyo_date share column 1 because they go on rows 2 and 3,
        ''' title and ouin sit on row 1, and print_date on row 3. print_date (28) is also passed as
        ''' the last column to subSetLineTop and subNewPageLine.
        ''' </summary>
        title = 5
        shisetsu = 1
        taisyo_date = 1
        print_date = 28
        '
        ouin = 20
        ''' <summary>
        ''' Given to subHeadItemSetOuin as its x offset, not as a column.
        ''' </summary>
        ouin_offx = 10
    End Enum
    Private Enum c_list As Integer
        ''' <summary>
        ''' row_start_item (6) is the first data row handed to subSetRowStart, and month headings go
        ''' on the row above it; row_item_max (40) is the rows-per-page value given to
        ''' subNewPageLine.
        ''' </summary>
        row_start_header = 1
        row_start_item = 6
        row_max = 45
        col_max = 28
        row_item_max = 40
    End Enum
    Private Enum c_list_col As Integer
        ''' <summary>
        ''' Only gyo_name is referenced by name; the other cells are written with the literals 1, 3
        ''' and 5, which equal gyo_code, total and month_total, so changing these values alone moves
        ''' nothing.
        ''' </summary>
        gyo_code = 1
        gyo_name = 2
        total = 3
        month_total = 5
    End Enum

    '////////////////////////////////////////////////////////////////////////
    '共通宣言
    '・動作に関する宣言
    '・デフォルト印刷
    '////////////////////////////////////////////////////////////////////////

    '/// <summary>
    '/// 動作条件 (共通)
    '/// </summary>
    Protected Structure srtCdtn
        ''' <summary>
        ''' srtShisetu.intNo is compared with 発注グループ番号 in both queries, so it selects an ordering
        ''' group of facilities; srtShisetu.strNm is only printed in the header.
        ''' </summary>
        Public srtShisetu As clsBasePrint.CdtnSub_No
        Public srtDate As clsBasePrint.CdtnSub_RangeDt
        ''' <summary>
        ''' srtGyosha.intNo above 0 selects one supplier, 0 selects every supplier with a non-zero
        ''' code, and -1 selects only code 0; any other negative value adds no supplier filter.
        ''' </summary>
        Public srtGyosha As clsBasePrint.CdtnSub_No
        Public printKind As clsEnum.e_print_kind
    End Structure

    ''' <summary>
    ''' 支払条件 (拡張)
    ''' </summary>
    Protected Structure srtPayment
        ''' <summary>
        ''' Pre-tax amount and tax for one tax band; the code keeps these in arrays dimensioned (2)
        ''' and indexed by 消費税率区分, and reads back only indexes 1 and 2.
        ''' </summary>
        Public decZeinuki As Decimal
        Public decTax As Decimal
    End Structure

    '//////////////////////////////////////////////////////////////////////
    '/// <summary>コンストラクタ</summary>
    '/// <param name="prm_form">呼走Formオブジェクト</param>
    '/// <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        'change end 2013.10.01

        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    '/// <summary>
    '/// 動作条件 設定
    '/// </summary>
    '/// <param name="prm_intShisetsuNo">施設(選択)</param>
    '/// <param name="prm_strShisetsuNm">施設(選択)</param>
    '/// <param name="prm_intGyoshaNo">業者(選択)</param>
    '/// <remarks></remarks>
    Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
            ByVal prm_intGyoshaNo As Integer, ByVal prm_strGyoshaNm As String, _
            ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
            ByVal prm_printkind As clsEnum.e_print_kind)

        ' Values are stored without checks. Dates are expected as six-character yyyyMM strings,
        ' because the queries append day digits and subOvrDataSet appends "01" before parsing. The
        ' end month must not precede the start month, because the month loop stops only on an
        ' exact match.
        Me.pro_srtCdtn.srtShisetu.intNo = prm_intShisetsuNo
        Me.pro_srtCdtn.srtShisetu.strNm = prm_strShisetsuNm
        Me.pro_srtCdtn.srtGyosha.intNo = prm_intGyoshaNo
        Me.pro_srtCdtn.srtGyosha.strNm = prm_strGyoshaNm

        Me.pro_srtCdtn.srtDate.strS = prm_strDateS
        Me.pro_srtCdtn.srtDate.strE = prm_strDateE

        Me.pro_srtCdtn.printKind = prm_printkind

    End Sub

    '/// <summary>
    '/// 起動後初期処理 (オーバーライド用)
    '/// </summary>
    '/// <returns></returns>
    '/// <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            'change start 2013.10.01
            '印刷開始行の設定(ヘッダー部分)
            subSetRowStart(c_list.row_start_item)

            Dim strSql As String                  'ＳＱＬ
            strSql = ""
            strSql = "SELECT 納品業者コード " & Environment.NewLine
            strSql &= ", 発注登録区分 " & Environment.NewLine
            strSql &= ", ステータス " & Environment.NewLine
            strSql &= "FROM T_献立予定食品 WITH (INDEX(IDX_T_献立予定食品_6)) " & Environment.NewLine

            ' Delivery dates are yyyyMMdd strings, so the day suffixes 00 and 99 bracket every day
            ' of the months: 201904 to 201906 gives '20190400' to '20190699'. Quotes in the dates
            ' are doubled before formatting.
            strSql &= "WHERE 納品日 BETWEEN '{0}00' AND '{1}99'" & Environment.NewLine
            strSql &= "  AND 施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={2})" & Environment.NewLine
            ' A row counts only if at least one of the five delivery quantities is positive.
            strSql &= "  AND (納品量>0 OR 納品量2>0 OR 納品量3>0 OR 納品量4>0 OR 納品量5>0) " & Environment.NewLine

            ' Same supplier rule as fncGetSqlWhere; {3} appears only in the first branch, so
            ' String.Format ignores its fourth argument otherwise.
            If Me.pro_srtCdtn.srtGyosha.intNo > 0 Then
                strSql &= " AND 納品業者コード = {3} "
            ElseIf Me.pro_srtCdtn.srtGyosha.intNo = 0 Then
                strSql &= " AND 納品業者コード <> 0 "
            ElseIf Me.pro_srtCdtn.srtGyosha.intNo = -1 Then
                strSql &= " AND 納品業者コード = 0 "
            End If

            strSql = String.Format(strSql _
                                 , Replace(Me.pro_srtCdtn.srtDate.strS, "'", "''") _
                                 , Replace(Me.pro_srtCdtn.srtDate.strE, "'", "''") _
                                 , Me.pro_srtCdtn.srtShisetu.intNo _
                                 , Me.pro_srtCdtn.srtGyosha.intNo _
                                 )

            Using tbl As DataView = New DataView(pro_clsDb.fncGetQueryData(strSql, "", clsEnum.e_db_kind.p_main))
                ' The second Sort replaces this one before ToTable runs. The filter keeps rows
                ' with 発注登録区分 2 or ステータス 5, and ToTable(True, ...) returns distinct supplier
                ' codes, so the count is suppliers, not rows.
                tbl.Sort = "発注登録区分, ステータス"
                tbl.RowFilter = "(発注登録区分 = " & 2 & " OR ステータス = " & 5 & ")  "
                tbl.Sort = "納品業者コード"
                Using dt As DataTable = tbl.ToTable(True, "納品業者コード")
                    ' Used only to size the sheet in subPageFormat; with zero suppliers the size
                    ' is 3 or 5 rows, below 40, so nothing is inserted.
                    Me.pro_GyoshaKensu = dt.Rows.Count
                End Using
            End Using

            'end 2013.10.01


            '建物施設の軽減税率の設定があるか判定
            pri_TaxRateMatchFlg = pro_clsCom.fncTaxRateMatchChk(pro_sys_inf)

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function


    '/// <summary>
    '/// ＤｂＴａｂｌｅを取得する関数
    '/// </summary>
    '/// <returns></returns>
    '/// <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try
            Dim strWHERE As String = ""
            Dim strOrder As String = ""

            strWHERE = fncGetSqlWhere() 'WHERE

            Dim dt As DataTable
            ' strOrder stays empty, so row order comes from the p_Print133 definition.
            ' subOvrDataSet needs rows grouped by supplier and, within a supplier, ordered by
            ' delivery date: an interleaved supplier is printed twice, and a supplier whose months
            ' recur repeats a MonthSalePayment key, which makes Dictionary.Add throw.
            dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print133, "", strWHERE, "", strOrder, "", clsEnum.e_db_kind.p_main)

            Return dt

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function



    '/// <summary>
    '/// DB検索用WHERE句設定関数
    '/// </summary>
    '/// <returns></returns>
    '/// <remarks></remarks>
    Protected Function fncGetSqlWhere() As String

        Dim strWork As String = "" 'ワーク

        Try
            'change start 2013.10.01
            strWork = String.Format(" T_献立予定食品.納品日 BETWEEN '{0}00' AND '{1}99' ", _
                                     Replace(Me.pro_srtCdtn.srtDate.strS, "'", "''"), _
                                     Replace(Me.pro_srtCdtn.srtDate.strE, "'", "''"))
            ' The clause refers to the alias MS, so it works only inside a query that defines that
            ' alias; the group number goes in unquoted as an integer.
            strWork &= String.Format(" AND MS.発注グループ番号 = {0} ", Me.pro_srtCdtn.srtShisetu.intNo)

            If Me.pro_srtCdtn.srtGyosha.intNo > 0 Then
                strWork &= String.Format(" AND T_献立予定食品.納品業者コード = {0} ", Me.pro_srtCdtn.srtGyosha.intNo)
            ElseIf Me.pro_srtCdtn.srtGyosha.intNo = 0 Then
                strWork &= " AND T_献立予定食品.納品業者コード <> 0 "
            ElseIf Me.pro_srtCdtn.srtGyosha.intNo = -1 Then
                strWork &= " AND T_献立予定食品.納品業者コード = 0 "

            End If
            'change end 2013.10.01
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try


        Return strWork

    End Function


    '/// <summary>
    '/// 起動後初期処理 (オーバーライド用)
    '/// </summary>
    '/// <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            ' Row 1 holds the title and ouin, row 2 the facility group name, row 3 the month range
            ' and the print date.
            Dim intRow As Integer = 1

            'タイトル項目印刷
            subHeadItemSetTitle(c_header_col.title, intRow, "")
            '往印
            subHeadItemSetOuin(c_header_col.ouin, intRow, c_header_col.ouin_offx, 0)
            intRow += 1

            '施設
            subHeadItemSetItem(c_header_col.shisetsu, intRow, Me.pro_srtCdtn.srtShisetu.strNm, False)
            ' fncConvDateFormat(1, ...) prints four-digit years and pads a single-digit month with
            ' a space: 201904 and 201906 become "2019年 4月 ～ 2019年 6月".
            intRow += 1
            'change start 2013.10.01
            '対象年月を和暦に変換
            subHeadItemSetItem(c_header_col.taisyo_date, intRow, fncConvDateFormat(1, _
                                                                                   Me.pro_srtCdtn.srtDate.strS, Me.pro_srtCdtn.srtDate.strE), False)
            'change end 2013.10.01
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    'change start 2013.10.01

    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)
        ' prm_RowCnt is the number of rows the body needs. For each row beyond 40, the row after
        ' fncGetRowStart is copied in below it, so its formatting carries over: 55 rows inserts 15
        ' copies.
        Try
            '１ページ40行判定で2ページ用意
            If prm_RowCnt > 40 Then
                For i As Long = 41 To prm_RowCnt
                    '行からコピーしてくる
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>データセット関数</summary>
    ''' <remarks>
    ''' DataTableのデータをSpreadに設定する関数
    ''' 業者別に集計し、その後業者別支払合計を取得する
    ''' 
    ''' </remarks>
    ''' <history>
    ''' 2013.10.01 作成
    ''' </history>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        Dim RowCnt As Integer = 0           '処理行カウンタ
        Dim BuffRow As Integer
        Dim strTu As String = ""
        Dim strTu2 As String = ""
        Dim kubun As Integer = -1
        Dim strGyoshaName As String = ""
        Dim strMonthName As String = ""
        ' PaymentWork holds the current supplier's current month per band; it is replaced by a new
        ' array at every break because the old array stays referenced from MonthSalePayment and
        ' Total.
        Dim PaymentWork(2) As srtPayment
        Dim Payment(2) As srtPayment

        Dim Month As List(Of String)
        ' MonthSalePayment maps yyyyMM to one supplier's monthly sums and is cleared at each
        ' supplier change. Total maps yyyyMM to sums over all suppliers for the grand-total row.
        ' Month lists every month in the range in order, including months with no data.
        Dim MonthSalePayment As Dictionary(Of String, srtPayment())
        Dim Total As Dictionary(Of String, srtPayment())

        Dim shoukei As Decimal
        ' Grand totals per band; subOutputLine adds to them through its ByRef parameter.
        Dim TotalPayment(2) As srtPayment

        '集計用変数
        Dim Soto(2) As Decimal
        Dim decUriage As Decimal 'この単価は税込み
        Dim intZei As Integer '1,合計の課税区分
        Dim intTaxRateKbn As Integer '合計の消費税率を設定する
        Dim gyosha_cd As Integer 'change 2013.10.01 納品業者単位に合計を作成するため'納品業者コード
        Dim nouhin_dt As String
        Dim nouhin_ym As String
        Dim total1 As Double
        Dim withMonth As Boolean
        Dim nouhin_dt_start As Date
        Dim nouhin_dt_end As Date
        Dim temp_dt As Date
        Dim intEndMonthSpace As Integer
        Dim monthSpace As Integer
        Dim maxRow As Integer
        Dim totalKei As Integer
        Dim NewPageLine As Integer

        ' decSotoSum gathers one delivery day's taxable amounts per band until the day changes;
        ' decBreakTotal gathers the truncated tax of those days for the current month.
        Dim decSotoSum(2) As Decimal '外税合計用
        Dim decBreakTotal(2) As Decimal '1,業者計
        Dim nouhin_ym_keep As String = ""
        Dim dr As DataRow

        Try
            Month = New List(Of String)
            MonthSalePayment = New Dictionary(Of String, srtPayment())
            Total = New Dictionary(Of String, srtPayment())

            '行位置を設定する
            BuffRow = 0


            shoukei = 0
            decUriage = 0
            intZei = 0
            intTaxRateKbn = 0
            gyosha_cd = 0

            ' Both ends become the first day of their month, so stepping with AddMonths(1) meets
            ' the end date exactly.
            nouhin_dt_start = CDate(pro_clsDate.fncSetYmdSlash(Me.pro_srtCdtn.srtDate.strS & "01", True))
            nouhin_dt_end = CDate(pro_clsDate.fncSetYmdSlash(Me.pro_srtCdtn.srtDate.strE & "01", True))

            temp_dt = nouhin_dt_start

            withMonth = False
            monthSpace = 0
            nouhin_dt = ""
            ' Month headings go on the row above the first data row, that is row 5.
            RowCnt = fncGetRowStart - 1
            ' The end test runs before the write, so the end month is included: 201904 to 201906
            ' writes 4月, 5月 and 6月 in columns 5, 7 and 9, each month taking two columns.
            While Not withMonth
                If temp_dt = nouhin_dt_end Then
                    withMonth = True
                End If

                BuffRow = 5 + monthSpace
                nouhin_dt = temp_dt.ToString("yyyyMMdd")

                Call subDataItemSet(BuffRow, RowCnt, fncConvDateFormat(3, nouhin_dt), False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                Month.Add(temp_dt.ToString("yyyyMM"))
                monthSpace += 2
                temp_dt = temp_dt.AddMonths(1)
            End While

            'データセット準備
            RowCnt = fncGetRowStart()

            ''頁数を計算する
            intEndMonthSpace = IIf(pri_TaxRateMatchFlg, 2, 4)

            'Moved 2013.10.01
            '総計行数を出しておく
            subPageFormat(Me.pro_GyoshaKensu + Me.pro_GyoshaKensu * intEndMonthSpace + 1 + intEndMonthSpace)


            'ここからデータセット処理ループ
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                dr = prm_dt.Rows(i)
                nouhin_dt = dr("納品日").ToString
                ' The first six characters of the yyyyMMdd delivery date form the month key that
                ' is matched against Month.
                nouhin_ym = nouhin_dt.Substring(0, 6)
                gyosha_cd = Integer.Parse(dr("納品業者コード"))
                'Moved 2013.10.01
                If (gyosha_cd <> kubun) _
                    Or (nouhin_ym <> nouhin_ym_keep) Then

                    ' Empty only before the first row; on a supplier change the reset below runs
                    ' after this block has already closed the month.
                    If nouhin_ym_keep <> "" Then
                        'Moved 2013.10.31
                        Soto = fncCalcSotoTax(decSotoSum)

                        decBreakTotal(1) += Soto(1)
                        decBreakTotal(2) += Soto(2)

                        PaymentWork(1).decTax += decBreakTotal(1)
                        PaymentWork(2).decTax += decBreakTotal(2)

                        MonthSalePayment.Add(nouhin_ym_keep, PaymentWork)

                        'Add Start 2017.02.10 BugNo.3140対応
                        If Total.ContainsKey(nouhin_ym_keep) Then
                            Total(nouhin_ym_keep)(1).decZeinuki += PaymentWork(1).decZeinuki
                            Total(nouhin_ym_keep)(2).decZeinuki += PaymentWork(2).decZeinuki

                            Total(nouhin_ym_keep)(1).decTax += PaymentWork(1).decTax
                            Total(nouhin_ym_keep)(2).decTax += PaymentWork(2).decTax
                        Else
                            ' On a month's first appearance Total keeps the same array PaymentWork
                            ' points to, and later suppliers' sums are added into it. The
                            ' supplier's own line is printed before any later supplier reaches
                            ' this code, and PaymentWork is then replaced, so the printed values
                            ' are not affected.
                            Total.Add(nouhin_ym_keep, PaymentWork)
                        End If
                        'Add End 2017.02.10 BugNo.3140対応
                    End If

                    ' New arrays rather than cleared ones, because the dictionaries still
                    ' reference the previous arrays.
                    PaymentWork = New srtPayment(2) {}
                    decBreakTotal = New Decimal(2) {}
                    decSotoSum = New Decimal(2) {}

                End If

                'Moved 2013.10.01 下へ移動
                If Not gyosha_cd = kubun Then
                    If Not kubun = -1 Then
                        Call subOutputLine(Month, MonthSalePayment, kubun, strTu, RowCnt, TotalPayment)
                    End If

                    '別業者の場合は合計をクリアした後に集計する
                    kubun = -1
                    ' Clearing strMonthName makes the day-change test below skip its tax step on
                    ' the new supplier's first row.
                    strMonthName = ""
                    nouhin_ym_keep = ""
                    MonthSalePayment.Clear()

                    gyosha_cd = Integer.Parse(dr("納品業者コード"))
                    'Moved 2013.10.01
                    strGyoshaName = dr("業者名").ToString
                End If

                ' A new delivery day within the same supplier and month closes the previous day:
                ' its taxable sums are taxed per band, truncated, and added to decBreakTotal.
                ' Taxing each day apart can differ from taxing the month: two days of 1,260 at a
                ' rate of 8 give 100 + 100 = 200, where 2,520 at once would give 201.
                If Not nouhin_dt = strMonthName Then
                    If Not strMonthName = "" Then

                        'Moved 2013.10.31
                        Soto = fncCalcSotoTax(decSotoSum)
                        decBreakTotal(1) += Soto(1)
                        decBreakTotal(2) += Soto(2)
                        decSotoSum = New Decimal(2) {}
                    End If
                End If
                ' Rows with 課税区分 0 add to the tax base, and other values count toward the pre-tax
                ' amount only. 消費税率区分 indexes the band arrays, so a value above 2 raises an
                ' exception that is wrapped below.
                intZei = Integer.Parse(dr("課税区分"))
                intTaxRateKbn = Integer.Parse(dr("消費税率区分"))

                decUriage = Convert.ToDecimal(Double.Parse(dr("納品単価")))

                ' The five quantities are summed, multiplied by the unit price and truncated to a
                ' whole amount: 1.75 units at 123 gives 215.25, stored as 215.
                total1 = Double.Parse(dr("納品量")) + Double.Parse(dr("納品量2")) + _
                    Double.Parse(dr("納品量3")) + Double.Parse(dr("納品量4")) + _
                    Double.Parse(dr("納品量5"))

                shoukei = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, Convert.ToDecimal(total1) * decUriage, 0)
                PaymentWork(intTaxRateKbn).decZeinuki += shoukei

                If intZei = 0 Then
                    decSotoSum(intTaxRateKbn) += shoukei
                End If

                ' This row's supplier, name, day and month are kept so the next row can detect
                ' breaks.
                kubun = gyosha_cd
                strTu = strGyoshaName
                strMonthName = nouhin_dt
                nouhin_ym_keep = nouhin_ym

                '処理中件数加算
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next

            ' Closes the last pending day and month the same way as in the loop. With no data rows
            ' this still runs: zero sums are stored under an empty key, and subOutputLine prints
            ' one line with supplier code -1, an empty name and 0 in every month.
            Soto = fncCalcSotoTax(decSotoSum)

            decBreakTotal(1) += Soto(1)
            decBreakTotal(2) += Soto(2)
            PaymentWork(1).decTax += decBreakTotal(1)
            PaymentWork(2).decTax += decBreakTotal(2)


            MonthSalePayment.Add(nouhin_ym_keep, PaymentWork)

            'Add Start 2017.02.10 BugNo.3140対応
            If Total.ContainsKey(nouhin_ym_keep) Then
                Total(nouhin_ym_keep)(1).decZeinuki += PaymentWork(1).decZeinuki
                Total(nouhin_ym_keep)(2).decZeinuki += PaymentWork(2).decZeinuki

                Total(nouhin_ym_keep)(1).decTax += PaymentWork(1).decTax
                Total(nouhin_ym_keep)(2).decTax += PaymentWork(2).decTax
            Else
                Total.Add(nouhin_ym_keep, PaymentWork)
            End If
            'Add End 2017.02.10 BugNo.3140対応

            Call subOutputLine(Month, MonthSalePayment, kubun, strTu, RowCnt, TotalPayment)
            '合計行の出力
            BuffRow = c_list_col.gyo_name
            ' The grand-total block starts at the row subOutputLine left in RowCnt; its label is
            ' centred in the name column, and subSetLineTop is given columns 1 to 28 on that row.
            Call subDataItemSet(BuffRow, RowCnt, "合　計", False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            subCellAlignHzn(BuffRow, RowCnt, BuffRow, RowCnt, clsEnum.e_alm_hzn.center)
            subSetLineTop(c_header_col.shisetsu, c_header_col.print_date, RowCnt, CType(100663296, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), True)

            ' Band labels follow the supplier block layout; with the combined setting only the
            ' first label and one tax line are printed, and the combined sums go on those lines.
            strTu2 = pri_strTaxWork
            Call subDataItemSet(BuffRow, RowCnt + 1, strTu2, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            Call subDataItemSet(BuffRow, RowCnt + 2, "消費税", False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            If Not pri_TaxRateMatchFlg Then  'change 2019.01.08
                strTu2 = pri_strTaxWork2
                Call subDataItemSet(BuffRow, RowCnt + 3, strTu2, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                Call subDataItemSet(BuffRow, RowCnt + 4, "消費税", False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            End If
            subCellAlignHzn(BuffRow, RowCnt + 1, BuffRow, RowCnt + IIf(pri_TaxRateMatchFlg, 2, 4), clsEnum.e_alm_hzn.right) 'change 2019.01.08

            BuffRow = 3
            ' Column 3 holds the grand total of pre-tax amounts and tax over both bands, taken
            ' from TotalPayment.
            Call subDataItemSet(BuffRow, RowCnt, TotalPayment(1).decZeinuki + TotalPayment(2).decZeinuki + TotalPayment(1).decTax + TotalPayment(2).decTax, CType(1879048192, xlColor))
            If Not pri_TaxRateMatchFlg Then  'change 2019.01.08
                Call subDataItemSet(BuffRow, RowCnt + 1, TotalPayment(1).decZeinuki, CType(1879048192, xlColor))
                Call subDataItemSet(BuffRow, RowCnt + 2, TotalPayment(1).decTax, CType(1879048192, xlColor))
                Call subDataItemSet(BuffRow, RowCnt + 3, TotalPayment(2).decZeinuki, CType(1879048192, xlColor))
                Call subDataItemSet(BuffRow, RowCnt + 4, TotalPayment(2).decTax, CType(1879048192, xlColor))
            Else
                Call subDataItemSet(BuffRow, RowCnt + 1, TotalPayment(1).decZeinuki + TotalPayment(2).decZeinuki, CType(1879048192, xlColor))
                Call subDataItemSet(BuffRow, RowCnt + 2, TotalPayment(1).decTax + TotalPayment(2).decTax, CType(1879048192, xlColor))
            End If

            Dim monthTotalSpace As Integer = 0
            Dim cellIndex As Integer

            ' Per-month grand totals come from Total; a month in which no supplier delivered gets
            ' 0 in each of its 3 or 5 rows, because the loop bound is inclusive.
            For Each nouhin In Month
                BuffRow = 5 + monthTotalSpace * 2

                If Total.ContainsKey(nouhin) Then
                    Payment = Total(nouhin)
                    Call subDataItemSet(BuffRow, RowCnt, Payment(1).decZeinuki + Payment(2).decZeinuki + Payment(1).decTax + Payment(2).decTax, CType(1879048192, xlColor))
                    If Not pri_TaxRateMatchFlg Then  'change 2019.01.08
                        Call subDataItemSet(BuffRow, RowCnt + 1, Payment(1).decZeinuki, CType(1879048192, xlColor))
                        Call subDataItemSet(BuffRow, RowCnt + 2, Payment(1).decTax, CType(1879048192, xlColor))
                        Call subDataItemSet(BuffRow, RowCnt + 3, Payment(2).decZeinuki, CType(1879048192, xlColor))
                        Call subDataItemSet(BuffRow, RowCnt + 4, Payment(2).decTax, CType(1879048192, xlColor))
                    Else
                        Call subDataItemSet(BuffRow, RowCnt + 1, Payment(1).decZeinuki + Payment(2).decZeinuki, CType(1879048192, xlColor))
                        Call subDataItemSet(BuffRow, RowCnt + 2, Payment(1).decTax + Payment(2).decTax, CType(1879048192, xlColor))
                    End If
                Else
                    For cellIndex = 0 To IIf(pri_TaxRateMatchFlg, 2, 4)
                        subDataItemSet(BuffRow, RowCnt + cellIndex, 0, CType(1879048192, xlColor))
                    Next
                End If
                monthTotalSpace += 1
            Next

            ' maxRow counts from row 5 to the first grand-total row. A total row of 61 gives 56,
            ' and 56 mod 40 = 16, so 56 is passed; when the count is an exact multiple of 40, such
            ' as 80, one less (79) is passed instead.
            maxRow = RowCnt - 5
            totalKei = maxRow \ (c_list.row_item_max)
            NewPageLine = maxRow Mod (c_list.row_item_max)

            If NewPageLine > 0 Then
                subNewPageLine(5, c_header_col.print_date, c_list.row_item_max, maxRow, 0, False)
            Else
                subNewPageLine(5, c_header_col.print_date, c_list.row_item_max, maxRow - 1, 0, False)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Writes one supplier block at prm_intRow: code in column 1, name in column 2, band labels
    ''' right-aligned on the following rows, month values in columns 5, 7, 9 and onward, and the
    ''' total over all months in column 3. It adds those totals into prm_PageTotal and moves
    ''' prm_intRow past the block, the same block size subPageFormat was given.
    ''' </summary>
    Protected Sub subOutputLine(ByVal prm_ListMonth As List(Of String), ByVal prm_ListTotal As Dictionary(Of String, srtPayment()), _
                ByVal prm_GyoshaCode As Integer, ByVal prm_GyoshaName As String, _
                ByRef prm_intRow As Integer, ByRef prm_PageTotal As srtPayment())
        Dim buffRow As Integer = 0
        Dim TotalPayment(2) As srtPayment
        Dim monthAddSpace As Integer = 0
        Dim retPayment As srtPayment()
        Dim intTaxMonthsTotalCol As Integer
        Dim strTu As String

        Try
            buffRow = 1
            subDataItemSet(buffRow, prm_intRow, prm_GyoshaCode, CType(1879048192, xlColor))
            buffRow = 2
            subDataItemSet(buffRow, prm_intRow, prm_GyoshaName, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            ' With the combined setting the single band carries the first rate's label, matching
            ' fncCalcSotoTax, which then taxes both bands at tax_rate(1).
            strTu = pri_strTaxWork
            Call subDataItemSet(buffRow, prm_intRow + 1, strTu, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            Call subDataItemSet(buffRow, prm_intRow + 2, "消費税", False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            If Not pri_TaxRateMatchFlg Then  'change 2019.01.08
                strTu = pri_strTaxWork2
                Call subDataItemSet(buffRow, prm_intRow + 3, strTu, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                Call subDataItemSet(buffRow, prm_intRow + 4, "消費税", False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            End If
            subCellAlignHzn(buffRow, prm_intRow + 1, buffRow, prm_intRow + IIf(pri_TaxRateMatchFlg, 2, 4), clsEnum.e_alm_hzn.right) 'change 2019.01.08

            For Each nouhin In prm_ListMonth
                ' Month columns step by two from column 5 in prm_ListMonth order, which is the
                ' order of the headings written in subOvrDataSet.
                buffRow = 5 + monthAddSpace * 2

                If prm_ListTotal.ContainsKey(nouhin) Then
                    retPayment = CType(prm_ListTotal.Item(nouhin), srtPayment())
                    ' Each month cell shows pre-tax plus tax over both bands; the same values are
                    ' summed into TotalPayment for column 3.
                    Call subDataItemSet(buffRow, prm_intRow, retPayment(1).decZeinuki + retPayment(2).decZeinuki + retPayment(1).decTax + retPayment(2).decTax, CType(1879048192, xlColor))
                    If Not pri_TaxRateMatchFlg Then  'change 2019.01.08
                        Call subDataItemSet(buffRow, prm_intRow + 1, retPayment(1).decZeinuki, CType(1879048192, xlColor))
                        Call subDataItemSet(buffRow, prm_intRow + 2, retPayment(1).decTax, CType(1879048192, xlColor))
                        Call subDataItemSet(buffRow, prm_intRow + 3, retPayment(2).decZeinuki, CType(1879048192, xlColor))
                        Call subDataItemSet(buffRow, prm_intRow + 4, retPayment(2).decTax, CType(1879048192, xlColor))
                    Else
                        Call subDataItemSet(buffRow, prm_intRow + 1, retPayment(1).decZeinuki + retPayment(2).decZeinuki, CType(1879048192, xlColor))
                        Call subDataItemSet(buffRow, prm_intRow + 2, retPayment(1).decTax + retPayment(2).decTax, CType(1879048192, xlColor))
                    End If

                    '月ごとの合計
                    TotalPayment(1).decZeinuki += retPayment(1).decZeinuki
                    TotalPayment(2).decZeinuki += retPayment(2).decZeinuki

                    TotalPayment(1).decTax += retPayment(1).decTax
                    TotalPayment(2).decTax += retPayment(2).decTax
                Else
                    ' A month with no deliveries gets 0 in rows +0 to +2, or +0 to +4.
                    For intTaxMonthsTotalCol = 0 To IIf(pri_TaxRateMatchFlg, 2, 4)
                        Call subDataItemSet(buffRow, prm_intRow + intTaxMonthsTotalCol, 0, CType(1879048192, xlColor))
                    Next
                End If
                monthAddSpace += 1
            Next

            buffRow = 3
            Call subDataItemSet(buffRow, prm_intRow, TotalPayment(1).decZeinuki + TotalPayment(2).decZeinuki + TotalPayment(1).decTax + TotalPayment(2).decTax, CType(1879048192, xlColor))
            If Not pri_TaxRateMatchFlg Then  'change 2019.01.08
                Call subDataItemSet(buffRow, prm_intRow + 1, TotalPayment(1).decZeinuki, CType(1879048192, xlColor))
                Call subDataItemSet(buffRow, prm_intRow + 2, TotalPayment(1).decTax, CType(1879048192, xlColor))
                Call subDataItemSet(buffRow, prm_intRow + 3, TotalPayment(2).decZeinuki, CType(1879048192, xlColor))
                Call subDataItemSet(buffRow, prm_intRow + 4, TotalPayment(2).decTax, CType(1879048192, xlColor))
            Else
                Call subDataItemSet(buffRow, prm_intRow + 1, TotalPayment(1).decZeinuki + TotalPayment(2).decZeinuki, CType(1879048192, xlColor))
                Call subDataItemSet(buffRow, prm_intRow + 2, TotalPayment(1).decTax + TotalPayment(2).decTax, CType(1879048192, xlColor))
            End If

            ' prm_PageTotal is the caller's array, so these additions reach the grand totals in
            ' subOvrDataSet.
            prm_PageTotal(1).decZeinuki += TotalPayment(1).decZeinuki
            prm_PageTotal(2).decZeinuki += TotalPayment(2).decZeinuki

            prm_PageTotal(1).decTax += TotalPayment(1).decTax
            prm_PageTotal(2).decTax += TotalPayment(2).decTax

            ' Advances by 1 + 2 or 1 + 4 rows, the same block size used to size the sheet.
            prm_intRow += IIf(pri_TaxRateMatchFlg, 3, 5)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    'change end 2013.10.01

    '/// <summary>
    '/// 日付の和暦変換関数
    '/// </summary>
    '/// <param name="prm_intFlg"></param>
    '/// <param name="prm_Date">開始日付</param>
    '/// <param name="prm_Date2">終了日付(NULL = 指定無)</param>
    '/// <returns></returns>
    '/// <remarks></remarks>
    Protected Function fncConvDateFormat(ByVal prm_intFlg As Integer, _
                        ByVal prm_Date As String, Optional ByVal prm_Date2 As String = "") As String

        ' prm_Date must have at least six characters (yyyyMM or yyyyMMdd); shorter input throws
        ' and is wrapped. Only flag 1 reads prm_Date2, and an unknown flag returns an empty
        ' string.
        Dim strWork As String

        Try
            strWork = ""
            Select Case prm_intFlg
                ' Range form with four-digit years, where a leading zero in the month becomes a
                ' space: 201904 and 201911 give "2019年 4月 ～ 2019年11月".
                Case 1
                    'change start 2013.10.01
                    strWork = String.Format("{0}年{1}月 ～ {2}年{3}月", prm_Date.Substring(0, 4), _
                    IIf(prm_Date.Substring(4, 1) = "0", " ", prm_Date.Substring(4, 1)) & prm_Date.Substring(5, 1), _
                    prm_Date2.Substring(0, 4), _
                    IIf(prm_Date2.Substring(4, 1) = "0", " ", prm_Date2.Substring(4, 1)) & prm_Date2.Substring(5, 1))

                Case 2
                    ' Single month in the same form; Integer.Parse drops any leading zeros in the
                    ' year.
                    strWork = String.Format("{0}年{1}月", Integer.Parse(prm_Date.Substring(0, 4)), IIf(prm_Date.Substring(4, 1) = "0", " ", prm_Date.Substring(4, 1)) & prm_Date.Substring(5, 1))

                Case 3
                    ' Month only, parsed to an integer, so 04 prints as 4月.
                    strWork = String.Format("{0}月", Integer.Parse(prm_Date.Substring(4, 2)))

                    'change end 2013.10.01
            End Select

            Return strWork

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Function
    ''' <summary>軽減税率考慮の税額計算 2019.01.08</summary>
    Protected Function fncCalcSotoTax(ByRef prm_decSoto As Decimal()) As Decimal()
        ' Returns a new array of truncated tax per band; prm_decSoto is read and left unchanged.
        ' When fncTaxRateMatchChk holds, both bands are taxed together at tax_rate(1) and the
        ' result goes in index 1, leaving index 2 at 0: sums of 1,000 and 500 at a rate of 8 give
        ' 120. Otherwise each band uses its own rate and is truncated separately.
        Dim decSoto(2) As Decimal

        Try
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                decSoto(1) = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, _
                    (prm_decSoto(1) + prm_decSoto(2)) * (pro_sys_inf.tax_rate(1) / 100), 0)
            Else
                decSoto(1) = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, _
                                                        prm_decSoto(1) * (pro_sys_inf.tax_rate(1) / 100), 0)
                decSoto(2) = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, _
                                                        prm_decSoto(2) * (pro_sys_inf.tax_rate(2) / 100), 0)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

        Return decSoto

    End Function

End Class
