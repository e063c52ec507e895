' Prints a daily school-lunch log (給食日誌) from recorded menu data, one page per 献立日. Each page gets
' a header, the day's dish names in a grid, head counts per grade, the day's weather and
' storage-temperature records, one line per food item with quantities, unit price and amount, and
' a footer with the day's totals. fncOvrInitBefore, fncOvrGetDataTable, subOvrHeadItemSet and
' subOvrDataSet override base members, and subOvrDataSet walks the rows and calls the private
' helpers. subSetCondition must run first, because the query, the header and the per-day lookups
' all read pri_srtCdtn. pri_srtTotalKin is shared: subSetShnINfo adds to it, subSetFooter reads
' it, and subOvrDataSet resets it whenever the date changes.
Imports AdvanceSoftware.VBReport7

''' <summary>
'''  給食日誌クラス
''' </summary>
Public Class clsPrintKyuushokuNisshi
    Inherits clsBasePrint

    ''' <summary>ページの印刷内容</summary>
    Private Enum c_list
        ''' <summary>タイトル開始行</summary>
        row_start_header = 1
        ''' <summary>明細開始行</summary>
        row_start_item = 11
        ''' <summary>フッター開始行</summary>
        row_start_footer = 66
        ''' <summary>記録情報開始行</summary>
        row_start_kiroku = 12
        ''' <summary>記録情報行間</summary>
        row_kiroku_interval = 3
        ''' <summary>フッター処理で使用する行数</summary>
        row_cnt_footer = 1
        ''' <summary>最大行数</summary>
        row_max = 55
        ''' <summary>最大桁数</summary>
        col_max = 42
    End Enum

    ''' <summary>列の印刷内容</summary>
    Private Enum c_list_col
        ''' <summary>タイトル開始列</summary>
        title = 7
        ''' <summary>枝番タイトル行開始列</summary>
        eda = 6
        ''' <summary>学校タイトル行開始列</summary>
        school = 37
        ''' <summary>印刷日</summary>
        printymd = 42
        ''' <summary>押印開始列</summary>
        ouin = 30

        ''' <summary>日付開始列</summary>
        konday = 1
        ''' <summary>料理名1開始列</summary>
        kon_nm1 = 2
        ''' <summary>料理名2開始列</summary>
        kon_nm2 = 5
        ''' <summary>料理名3開始列</summary>
        kon_nm3 = 7
        ''' <summary>年齢開始列</summary>
        nen_start = 14
        ''' <summary>印刷年齢行間</summary>
        nen_interval = 2
        ''' <summary>合計人数開始列</summary>
        goukei = 40
        ''' <summary>換算人数開始列</summary>
        kanzan = 42

        ''' <summary>料理名開始列</summary>
        ryo_nm = 1
        ''' <summary>保存食日誌開始列</summary>
        hozon = 3
        ''' <summary>食品コード開始列</summary>
        shn_cd = 4
        ''' <summary>食品名開始列</summary>
        shn_nm = 6
        ''' <summary>個付開始列</summary>
        kozuke = 7
        ''' <summary>一人分量開始列</summary>
        hitori = 8
        ''' <summary>一人分量g開始列</summary>
        hitorig = 10
        ''' <summary>使用量開始列</summary>
        siyou = 11
        ''' <summary>納品量開始列</summary>
        nouhin = 13
        ''' <summary>業者開始列</summary>
        gyousha = 16
        ''' <summary>単価開始列</summary>
        tanka = 18
        ''' <summary>金額開始列</summary>
        kingaku = 22
        ''' <summary>備考開始列</summary>
        bikou = 26

        ''' <summary>記録情報開始列</summary>
        kiroku_1 = 36
        ''' <summary>記録情報(気温、湿度行)終了列</summary>
        kiroku_2 = 40

        ''' <summary>食材料費合計開始列</summary>
        goukei_kin = 10
        ''' <summary>外税開始列</summary>
        sotozei = 17
        ''' <summary>食単価開始列</summary>
        shoku_tanka = 28
    End Enum

    ''' <summary>共通印刷検索条件構造体</summary>
    Private Structure srtCdtn
        ''' <summary>学校情報</summary>
        Dim srtSchool As CdtnSub_No
        ''' <summary>枝番情報</summary>
        Dim srtEda As CdtnSub_No
        ''' <summary>日付範囲</summary>
        Dim srtDate As CdtnSub_RangeDt
    End Structure
    ''' <summary>
    ''' Running totals for the day being printed: decKingaku sums the food amounts, and decTax holds
    ''' one tax sum per 消費税率区分. subOvrDataSet sizes decTax to indices 0 through 2 on each new day.
    ''' </summary>
    Private Structure srtTotalKin
        Dim decKingaku As Decimal
        Dim decTax() As Decimal
    End Structure
    ''' <summary>印刷条件を保持します</summary>
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Filled by subSetShnINfo line by line, read by subSetFooter, and cleared in subOvrDataSet at
    ''' the first row of each new 献立日, so it never carries amounts from one day into the next.
    ''' </summary>
    Private pri_srtTotalKin As srtTotalKin

    ''' <summary>
    ''' clsPrintKyuushokuNisshiコンストラクタ
    ''' </summary>
    ''' <param name="prm_form">プリンター選択フォームインスタンス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' All printer setup is left to the base class; this class adds no state beyond the
        ' condition and totals fields.
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' 印刷条件クラスをセットします
    ''' </summary>
    ''' <param name="prm_intSchoolNo">学校ｺｰﾄﾞ</param>
    ''' <param name="prm_strSchoolNm">学校名</param>
    ''' <param name="prm_intEdaNo">枝番</param>
    ''' <param name="prm_strEdaNm">枝番名</param>
    ''' <param name="prm_strDateS">日付From</param>
    ''' <param name="prm_strDateE">日付To</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String)
        ' Stores the school, 枝番 and date range as given. fncOvrGetDataTable uses them for the
        ' query, subOvrHeadItemSet prints both names, and the per-day lookups for row counts, head
        ' counts and 個付 amounts pass the two numbers. Unset fields stay at 0 or Nothing.
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
    End Sub

    ''' <summary>
    ''' [メダカ]帳票印刷用の初期処理を行います
    ''' </summary>
    ''' <remarks>
    ''' 継承元の印刷用初期処理を実行した後給食日誌帳票において独自に必要な設定を行います
    ''' </remarks>
    ''' <returns>固有処理の結果</returns>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Only moves the current row to the detail start (row 11). subOvrDataSet later compares
        ' pro_intRowCnt with fncGetRowStart to detect that nothing has been written on the page
        ' yet.
        Try

            '明細開始行を定数から取得
            '現在の行を帳票の開始行に移動する
            subSetRowStart(CInt(c_list.row_start_item))

            ' Returning True reports that this class's own setup succeeded.
            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 継承用のデータ取得を行います
    ''' </summary>
    ''' <returns>取得したデータ</returns>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        ' Builds the WHERE clause for T_献立実績食品 from the stored school, 枝番 and date range, then
        ' asks the main database for the p_Print2_jsk data kind.
        Try

            'レコード取得
            Dim strWhere As String = ""

            'SQL文の作成
            strWhere = pro_clsPrintFunc.fncGetSqlWhere( _
                        "T_献立実績食品", pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)
            ' Keeps only rows whose 個付番号 is 0. The fragment is appended to whatever fncGetSqlWhere
            ' returned, so that text must end in a way that lets an AND clause follow.
            strWhere = strWhere & "AND T_献立実績食品.個付番号 =0 " & Environment.NewLine

            'DBから取得する
            Return pro_clsDb.fncGetTblData( _
                        clsEnum.e_data_kind.p_Print2_jsk, "", strWhere, "", "", "", clsEnum.e_db_kind.main)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' [OVERRIDE]ヘッダ部の値を印刷します
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        ' Writes the header starting at row 1: the title and stamp boxes on that row, then the
        ' print date, 枝番 name and school name two rows lower, on row 3.
        Try
            Dim intRow As Integer = 0
            Dim intRowTitle As Integer = 0

            ' Row 1 is the top of the sheet; adding 2 below puts the print date, 枝番 and school on
            ' row 3.
            intRow = 1

            'タイトル
            subHeadItemSetTitle(CInt(c_list_col.title), intRow, "")
            subHeadItemSetOuin(CInt(c_list_col.ouin), intRow, 3, 0)
            '押印枠幅の指定は
            '3                 → 上部3行押印群(作成者・栄養士・調理員)
            '1                 → 上部1行押印群(施設長)
            '0                 → 上部0行押印群(承認者)

            'サブタイトル
            intRow = intRow + 2

            '発行日
            subHeadItemSetPrintDate(CInt(c_list_col.printymd), intRow)

            '枝番
            subHeadItemSetItem(CInt(c_list_col.eda), intRow, pri_srtCdtn.srtEda.strNm, False)

            '学校名
            subHeadItemSetItem(CInt(c_list_col.school), intRow, pri_srtCdtn.srtSchool.strNm, False)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' (オーバーライド用)データセット
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        ' Walks the rows once, printing one page per 献立日. A page break happens only when 献立日
        ' differs from the previous row, so each day's rows must arrive together, and within a day
        ' rows of the same 料理番号 must be adjacent, or a dish name is printed again.
        Try

            Dim strKonday As String = ""
            Dim strKonday_before As String = ""
            Dim intRyouriNo As Integer = 0
            Dim intRyouriNo_before As Integer = 0
            ' Despite its name, this holds the number of detail rows the day needs, as returned by
            ' fncGetKonMeisaiCnt. subPageFormat uses it to extend the template, and subSetFooter
            ' and subNewPageLine use it to find the footer row.
            Dim shokei_kingaku As Long = 0
            Dim dblShokei As Double = 0
            ' Receives the day's 実人数 from subSetShokusu through its ByRef parameter. subSetFooter
            ' divides the day's total by it to get the per-meal price.
            Dim shokei_kingaku_shoku As Double = 0

            'データセット
            '共通処理を用いてデータセットを行う
            Dim drw As DataRow

            For intcnt As Integer = 0 To (prm_dt.Rows.Count - 1)
                drw = prm_dt.Rows(intcnt)
                'データ項目のセット処理
                strKonday = drw("献立日").ToString()
                ' Integer.Parse converts the field through its string form, so a value that is not
                ' a whole number throws and is wrapped by the catch below.
                intRyouriNo = Integer.Parse(drw("料理番号"))
                '改ページの条件  [献立日]が前行と異なる
                If strKonday <> strKonday_before AndAlso Not strKonday_before = "" Then
                    subSetFooter(shokei_kingaku, shokei_kingaku_shoku)
                    subNewPageLine(CInt(c_list_col.goukei_kin), CInt(c_list.col_max), CInt(c_list.row_max), _
                                   CInt(shokei_kingaku), CInt(c_list.row_cnt_footer), False)
                    subNewPage("Sheet1")
                End If
                ' Runs for the first row and for each new date. It fetches the day's row count,
                ' extends the template for it, and sets intRyouriNo_before to 0 so the first dish
                ' name is printed. It also clears the amount total, and ReDim gives decTax three
                ' fresh zero elements.
                If strKonday <> strKonday_before Then
                    shokei_kingaku = pro_clsPrintFunc.fncGetKonMeisaiCnt(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, strKonday, False, _
                                                                         clsEnum.e_kon_kind.jisseki, True)
                    subPageFormat(shokei_kingaku)
                    intRyouriNo_before = 0
                    pri_srtTotalKin.decKingaku = 0
                    ReDim pri_srtTotalKin.decTax(2)
                End If
                '飛び飛びの料理の時にも料理名を表示する。
                If pro_intRowCnt = fncGetRowStart() Then
                    '献立日印刷(1,3)
                    subDataItemSet(CInt(c_list_col.konday), 3, _
                                   pro_clsDate.fncGetYmdJp(strKonday, True, True), False, xlColor.Transparent, xlColor.Transparent)
                    '行事メモ印刷(14,7)
                    subDataItemSet(CInt(c_list_col.nen_start), 7, drw("行事メモ").ToString(), False, xlColor.Transparent, xlColor.Transparent)

                    '食数印刷
                    subSetShokusu(strKonday, shokei_kingaku_shoku)
                    '記録情報印刷
                    subSetKirokuINfo(drw)
                End If
                ' A new 料理番号 takes a row of its own for the bracketed dish name before its foods.
                ' For example, starting at row 11, dish 1 with two foods and dish 2 with one food
                ' give name 11, foods 12 and 13, name 14, food 15.
                If intRyouriNo_before <> intRyouriNo Then
                    '料理名印刷
                    subSetRyoriINfo(drw)
                    pro_intRowCnt += 1
                End If
                'データ印刷行数のカウントアップ
                subSetShnINfo(drw)
                ' Remembering the date and dish only after printing lets the next row compare
                ' against this one.
                strKonday_before = strKonday
                intRyouriNo_before = intRyouriNo
                pro_intRowCnt += 1

                'プログレスバーの経過通知
                '経過通知を行い、キャンセルされたら処理を中断する(キャンセルの場合は内部で例外を発生する)
                If Not fncPrgrsBarCountUp() Then
                    Return
                End If
            Next

            'フッター処理を行う
            subSetFooter(shokei_kingaku, shokei_kingaku_shoku)
            subNewPageLine(CInt(c_list_col.goukei_kin), CInt(c_list.col_max), CInt(c_list.row_max), _
                                   CInt(shokei_kingaku), CInt(c_list.row_cnt_footer), False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Called with the day's detail row count. For each row beyond 55 it calls
    ''' subRowInsertCopied(64, 65) once. For example, 58 rows give three calls, for i = 56, 57 and
    ''' 58. At 55 or fewer nothing is inserted.
    ''' </summary>
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)
        Try
            '献立の件数が55件を超える場合は、ページ数分のフォーマットを作成してあげないと
            ' 無効である罫線が印刷されてしまうため行・列を新たに作成して、再設定してあげる必要がある
            If prm_RowCnt > 55 Then
                For i As Long = 56 To prm_RowCnt

                    subRowInsertCopied(64, 65)
                Next

            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the dish name twice: once into the three-column grid near the top of the page, and
    ''' once in brackets as a line at the current row. 料理番号 n goes to column kon_nm1, kon_nm2 or
    ''' kon_nm3 by (n-1) Mod 3, on row 5 plus (n-1) \ 3.
    ''' </summary>
    Private Sub subSetRyoriINfo(ByVal prm_dtRow As DataRow)
        Try
            '料理情報設定
            Dim strRow As String = "【{0}】"
            Dim intCol As Integer
            Dim intRow As Integer
            Dim intIdx As Integer = CInt(prm_dtRow("料理番号"))
            ' Example: 料理番号 5 gives (4 Mod 3) = 1, so column kon_nm2 (5), and 4 \ 3 = 1, so row 6.
            ' A 料理番号 of 0 or less makes the Mod negative, no Case matches, and intCol stays 0.
            Select Case (intIdx - 1) Mod 3
                Case 0
                    intCol = CInt(c_list_col.kon_nm1)
                Case 1
                    intCol = CInt(c_list_col.kon_nm2)
                Case 2
                    intCol = CInt(c_list_col.kon_nm3)
            End Select
            intRow = 5 + ((intIdx - 1) \ 3)
            subDataItemSet(intCol, intRow, prm_dtRow("料理名").ToString(), False, xlColor.Transparent, xlColor.Transparent)
            ' Casting the string to Object selects the String.Format(String, Object) overload,
            ' producing 【name】 at column 1.
            subDataItemSet(CInt(c_list_col.ryo_nm), pro_intRowCnt, String.Format(strRow, DirectCast(prm_dtRow("料理名").ToString(), Object)), True, xlColor.Transparent, xlColor.Transparent)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Prints one food line at the current row and computes its unit price, amount and tax. It then
    ''' adds the amount and tax to pri_srtTotalKin, so it must run once per food row for the footer
    ''' to be right.
    ''' </summary>
    Private Sub subSetShnINfo(ByVal prm_dtRow As DataRow)
        Try
            Dim dblHitorig As Double = 0

            '保存食フラグ
            subDataItemSet(CInt(c_list_col.hozon), pro_intRowCnt, If(Integer.Parse(prm_dtRow("保存食日誌フラグ")) = 1, "○", ""), False, xlColor.Transparent, xlColor.Transparent)

            '食品コード
            With prm_dtRow
                ' A 食品枝番 of "_" means no branch number and adds nothing; any other value is
                ' appended after a hyphen.
                Dim strEda As String = IIf(prm_dtRow("食品枝番").ToString() = "_", "", "-" & prm_dtRow("食品枝番").ToString())
                ' The code reads group-code[-branch]. With integer fields, group 1, code 23 and
                ' branch "_" give 01-023.
                Dim strshncd As String = String.Format("{0 :D2}", .Item("食品群")) & "-" & _
                                         String.Format("{0 :D3}", .Item("食品コード")) & _
                                         strEda
                subDataItemSet(CInt(c_list_col.shn_cd), pro_intRowCnt, String.Format(strshncd), False, xlColor.Transparent, xlColor.Transparent)
            End With

            '食品名
            subDataItemSet(CInt(c_list_col.shn_nm), pro_intRowCnt, prm_dtRow("呼び名").ToString(), False, xlColor.Transparent, xlColor.Transparent)

            '個付フラグ
            subDataItemSet(CInt(c_list_col.kozuke), pro_intRowCnt, If(prm_dtRow("個付フラグ") = True, "●", ""), False, xlColor.Transparent, xlColor.Transparent)

            '一人分量単位
            If prm_dtRow("一人分量単位") > 0 Then
                If prm_dtRow("個付フラグ") = False Then
                    dblHitorig = prm_dtRow("一人分量")
                Else
                    dblHitorig = prm_dtRow("個付一人分量")
                End If
                subDataItemSet(CInt(c_list_col.hitori), pro_intRowCnt, dblHitorig, xlColor.Transparent)
                subDataItemSet(CInt(c_list_col.hitori) + 1, pro_intRowCnt, prm_dtRow("一人分量単位名").ToString(), False, xlColor.Transparent, xlColor.Transparent)
            End If

            '一人分量g
            If prm_dtRow("個付フラグ") = False Then
                dblHitorig = prm_dtRow("一人分量g")
            Else
                dblHitorig = prm_dtRow("個付一人分量g")
            End If
            subDataItemSet(CInt(c_list_col.hitorig), pro_intRowCnt, dblHitorig, xlColor.Transparent)

            '使用量
            If prm_dtRow("個付フラグ") = False Then
                subDataItemSet(CInt(c_list_col.siyou), pro_intRowCnt, CDbl(prm_dtRow("使用量")), xlColor.Transparent)
                If prm_dtRow("使用量単位") > 0 Then
                    subDataItemSet(CInt(c_list_col.siyou) + 1, pro_intRowCnt, prm_dtRow("使用量単位名").ToString(), False, xlColor.Transparent, xlColor.Transparent)
                End If
            Else
                subDataItemSet(CInt(c_list_col.siyou), pro_intRowCnt, "--------", False, xlColor.Transparent, xlColor.Transparent)
            End If

            '納品量
            If prm_dtRow("個付フラグ") = False Then
                subDataItemSet(CInt(c_list_col.nouhin), pro_intRowCnt, CDbl(prm_dtRow("納品量")), xlColor.Transparent)
                If prm_dtRow("納品量単位") > 0 Then
                    ' The delivery unit name sits two columns right of the quantity, while the
                    ' usage unit name sits one column right.
                    subDataItemSet(CInt(c_list_col.nouhin) + 2, pro_intRowCnt, prm_dtRow("納品量単位名").ToString(), False, xlColor.Transparent, xlColor.Transparent)
                End If
            Else
                subDataItemSet(CInt(c_list_col.nouhin), pro_intRowCnt, "--------", False, xlColor.Transparent, xlColor.Transparent)
            End If

            '業者略称
            subDataItemSet(CInt(c_list_col.gyousha), pro_intRowCnt, prm_dtRow("業者略称").ToString(), False, xlColor.Transparent, xlColor.Transparent)

            '金額(項目一部使用) --個付の場合は、献立実績個付から金額(項目一部使用)・消費税を求める必要あり
            Dim decKingaku As Decimal = Nothing
            Dim decTax As Decimal = Nothing
            Dim decTanka As Decimal = Nothing

            '単価計算(個付の場合は、別途算出する必要がある２か所)
            If prm_dtRow("個付フラグ") = False Then
                ' When delivery and usage units match, 単価 is used as is. When they differ and a
                ' delivery unit is set, the price is scaled as 単価 × 実績使用量換算 / 納品量換算, rounded
                ' (sisyagonyu) to 2 decimals. For example, 300 × 1 / 1000 = 0.30. A zero 納品量換算 or
                ' an unset delivery unit gives 0, which avoids the division.
                If prm_dtRow("納品量単位") = prm_dtRow("使用量単位") Then
                    '単価算出(使用量、納品量の単位が同一の場合は、単価をセット)
                    decTanka = prm_dtRow("単価")
                ElseIf prm_dtRow("納品量単位") > 0 Then
                    '単価算出(使用量、納品量の単位が異なる場合...納品量をそろえて割り算して単価を求める)
                    If prm_dtRow("納品量換算") <> 0 Then
                        decTanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (prm_dtRow("単価") * prm_dtRow("実績使用量換算")) / prm_dtRow("納品量換算"), 2)
                    Else
                        decTanka = 0
                    End If
                Else
                    decTanka = 0
                End If

                '金額
                decKingaku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dtRow("使用量") * decTanka, 2)

                '消費税
                If prm_dtRow("課税区分") = clsEnum.e_tax_kbn.soto_tax Then
                    decTax = pro_clsPrintFunc.fncGetTax(decKingaku, clsEnum.e_hasu_mode.kirisute, 2, Integer.Parse(prm_dtRow("消費税率区分")))
                End If

            Else
                ' 個付 rows take their amount from fncGetKozukeKin, looked up by school, 枝番, 献立日 and
                ' 連番. decTax is passed in, and whatever it holds afterwards is added to the tax
                ' totals below. The unit price printed is 個付単価.
                decKingaku = pro_clsPrintFunc.fncGetKozukeKin(pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.srtEda.intNo, prm_dtRow("献立日"), prm_dtRow("連番"), clsEnum.e_kon_kind.jisseki, decTax)
                decTanka = prm_dtRow("個付単価")
            End If

            '単価印字objのインスタンス作成
            subDataItemSet(CInt(c_list_col.tanka), pro_intRowCnt, decTanka, xlColor.Transparent)
            '金額印字objのインスタンス作成
            subDataItemSet(CInt(c_list_col.kingaku), pro_intRowCnt, decKingaku, xlColor.Transparent)

            ' 消費税率区分 indexes decTax directly, so it must be 0, 1 or 2 to fit the ReDim in
            ' subOvrDataSet. A larger value throws and is wrapped. Note that the footer prints
            ' only indices 1 and 2.
            pri_srtTotalKin.decKingaku = pri_srtTotalKin.decKingaku + decKingaku
            pri_srtTotalKin.decTax(CInt(prm_dtRow("消費税率区分"))) = pri_srtTotalKin.decTax(CInt(prm_dtRow("消費税率区分"))) + decTax

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' フッター項目を設定します。
    ''' </summary>
    ''' <param name="prm_MeisaiCnt">献立の必要行数</param>
    ''' <param name="prm_Jitunin">食品計算用の実人数</param>
    ''' <remarks></remarks>
    Private Sub subSetFooter(ByVal prm_MeisaiCnt As Long, ByVal prm_Jitunin As Double)
        ' Prints the day's amount total, the 外税 lines and the per-meal price on the footer row.
        ' The footer row is row 66 moved down by the detail rows beyond 55, matching the rows
        ' subPageFormat inserted; for example, 58 rows put the footer on row 69.
        Try
            Dim strGaizei As String = "外税({0}%)："
            Dim intRowNo As Integer = 0
            Dim strGaizeiWk As String
            Dim decShokuTanka As Decimal

            '合計
            If prm_MeisaiCnt > 55 Then
                intRowNo = CInt(c_list.row_start_footer) + (prm_MeisaiCnt - 55)
            Else
                intRowNo = CInt(c_list.row_start_footer)
            End If
            subDataItemSet(CInt(c_list_col.goukei_kin), intRowNo, System.Convert.ToDouble(pri_srtTotalKin.decKingaku), xlColor.Transparent)


            '消費税
            strGaizeiWk = String.Format(strGaizei, pro_sys_inf.tax_rate(1).ToString.PadLeft(3))
            subDataItemSet(CInt(c_list_col.goukei_kin) + 3, intRowNo, strGaizeiWk, False, xlColor.Transparent, xlColor.Transparent)

            ' When fncTaxRateMatchChk returns False, each rate gets its own line: rate 1 on the
            ' footer row and rate 2 one row below, with its own 円. Otherwise both tax sums are
            ' added and printed on one line under the rate 1 label.
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) = False Then
                subDataItemSet(CInt(c_list_col.sotozei), intRowNo, Convert.ToDouble(pri_srtTotalKin.decTax(1)), xlColor.Transparent)
                strGaizeiWk = String.Format(strGaizei, pro_sys_inf.tax_rate(2).ToString.PadLeft(3))
                subDataItemSet(CInt(c_list_col.goukei_kin) + 3, intRowNo + 1, strGaizeiWk, False, xlColor.Transparent, xlColor.Transparent)
                subDataItemSet(CInt(c_list_col.sotozei), intRowNo + 1, Convert.ToDouble(pri_srtTotalKin.decTax(2)), xlColor.Transparent)
                subDataItemSet(CInt(c_list_col.sotozei) + 3, intRowNo + 1, "円", False, xlColor.Transparent, xlColor.Transparent)
            Else
                subDataItemSet(CInt(c_list_col.sotozei), intRowNo, Convert.ToDouble(pri_srtTotalKin.decTax(1) + pri_srtTotalKin.decTax(2)), xlColor.Transparent)
            End If

            ' The per-meal price is (amount + tax 1 + tax 2) / 実人数, rounded to 2 decimals. For
            ' example, (30000 + 2400) / 400 = 81.00. A zero amount or zero head count prints 0 and
            ' avoids dividing by zero.
            If pri_srtTotalKin.decKingaku > 0 And prm_Jitunin > 0 Then
                decShokuTanka = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Convert.ToDouble(pri_srtTotalKin.decKingaku + pri_srtTotalKin.decTax(1) + pri_srtTotalKin.decTax(2)) / prm_Jitunin, 2)
            Else
                decShokuTanka = 0
            End If
            '単価印字objのインスタンス作成
            subDataItemSet(CInt(c_list_col.shoku_tanka), intRowNo, Convert.ToDouble(decShokuTanka), xlColor.Transparent)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 食数設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetShokusu(ByVal prm_Date As String, ByRef prm_Jitunin As Double)
        ' Fetches the day's head-count entries and sums them by gakunen_no into 14 slots (0 to
        ' 13). A gakunen_no outside that range throws. Slots 1 to 13 with a name are printed left
        ' to right, with the name on row 5 and the count on row 6. Slot 0 fills the total columns
        ' and becomes the 実人数 returned to the caller.
        Try
            Dim intNisuCol As Integer
            ' 食種情報 食種数分
            Dim dtgakunen(13) As clsBasePrint.srtShokusu
            Dim shs() As clsShard.srtShs
            Dim intGrade As Integer
            ' データセットの取得
            ' 献立日の学校食数、児童数、入力ﾁｪｯｸ、教職員数の検索
            shs = pro_clsCom.fncGetShs(pri_srtCdtn.srtSchool.intNo, pro_timeKbn, pro_shokushuKbn, pri_srtCdtn.srtEda.intNo, prm_Date, clsEnum.e_kon_kind.jisseki)
            ' 食種毎にデータを格納する（0行施設名あり）、(1界施設名なし教職員)
            For i As Integer = 0 To shs.Length - 1
                intGrade = shs(i).gakunen_no
                ' A name is copied only when it is nonblank, so a later blank entry for the same
                ' grade does not erase one already set, while its counts are still added.
                If Not shs(i).gakunen_name = "" Then
                    dtgakunen(intGrade).strGakunen_nm = shs(i).gakunen_name
                End If
                dtgakunen(intGrade).intJitu_nin += shs(i).jitu_nin
                dtgakunen(intGrade).dblKan_nin += CType(shs(i).kan_nin, Double)
            Next

            Dim intCnt As Integer = 0
            intNisuCol = 0
            ' Grades without a name are skipped without leaving a gap. For example, the third
            ' named grade lands at column 14 + 2 × 2 = 18.
            For i As Integer = 1 To dtgakunen.Length - 1
                '教職員のみ表示なし
                If Not dtgakunen(i).strGakunen_nm = "" Then
                    '食数列決
                    intNisuCol = CInt(c_list_col.nen_start) + (intCnt * CInt(c_list_col.nen_interval))
                    '行事名
                    subDataItemSet(intNisuCol, 5, dtgakunen(i).strGakunen_nm, False, xlColor.Transparent, xlColor.Transparent)
                    '実人数
                    subDataItemSet(intNisuCol, 6, dtgakunen(i).intJitu_nin, xlColor.Transparent)
                    intCnt = intCnt + 1
                End If
            Next

            '教職員分合計の設定(実人数)
            subDataItemSet(CInt(c_list_col.goukei), 6, dtgakunen(0).intJitu_nin, xlColor.Transparent)
            '教職員分合計の設定(換算人数)
            subDataItemSet(CInt(c_list_col.kanzan), 6, dtgakunen(0).dblKan_nin, xlColor.Transparent)

            '食単価計算用実人数
            prm_Jitunin = dtgakunen(0).intJitu_nin

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 給食記録情報設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetKirokuINfo(ByVal prm_dtRow As DataRow)
        ' Fills the records column at fixed rows from row 14, stepping 3 rows with extra gaps. The
        ' rows are: weather 14, air temperature 17, humidity 20, the five storage temperatures 26
        ' to 38, residual chlorine 41, the three leftover amounts 47, 50 and 53, and the morning
        ' and afternoon finishing times 60 and 63.
        Try
            Dim intRow As Integer
            Dim intCol1 As Integer
            Dim intCol2 As Integer
            intRow = 14
            intCol1 = CInt(c_list_col.kiroku_1)
            intCol2 = CInt(c_list_col.kiroku_2)

            '天気
            subDataItemSet(intCol1, intRow, prm_dtRow("天気").ToString(), False, xlColor.Transparent, xlColor.Transparent)
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '気温
            If prm_dtRow("気温1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("気温1"))), xlColor.Transparent)
            End If
            If prm_dtRow("気温2") <> "" Then
                subDataItemSet(intCol2, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("気温2"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)
            '湿度
            If prm_dtRow("湿度1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("湿度1"))), xlColor.Transparent)
            End If
            If prm_dtRow("湿度2") <> "" Then
                subDataItemSet(intCol2, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("湿度2"))), xlColor.Transparent)
            End If
            ' The double step leaves a 6-row gap between humidity and the storage temperatures.
            intRow = intRow + 2 * CInt(c_list.row_kiroku_interval)


            '冷蔵庫温度
            If prm_dtRow("冷蔵庫温度1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("冷蔵庫温度1"))), xlColor.Transparent)
            End If
            If prm_dtRow("冷蔵庫温度2") <> "" Then
                subDataItemSet(intCol2, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("冷蔵庫温度2"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '冷凍庫温度
            If prm_dtRow("冷凍庫温度1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("冷凍庫温度1"))), xlColor.Transparent)
            End If
            If prm_dtRow("冷凍庫温度2") <> "" Then
                subDataItemSet(intCol2, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("冷凍庫温度2"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '保冷庫温度
            If prm_dtRow("保冷庫温度1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("保冷庫温度1"))), xlColor.Transparent)
            End If
            If prm_dtRow("保冷庫温度2") <> "" Then
                subDataItemSet(intCol2, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("保冷庫温度2"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '牛乳保管庫温度
            If prm_dtRow("牛乳保管庫温度1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("牛乳保管庫温度1"))), xlColor.Transparent)
            End If
            If prm_dtRow("牛乳保管庫温度2") <> "" Then
                subDataItemSet(intCol2, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("牛乳保管庫温度2"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '食材保管庫温度
            If prm_dtRow("食材保管庫温度1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("食材保管庫温度1"))), xlColor.Transparent)
            End If
            If prm_dtRow("食材保管庫温度2") <> "" Then
                subDataItemSet(intCol2, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("食材保管庫温度2"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '残留塩素
            If prm_dtRow("残留塩素1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("残留塩素1"))), xlColor.Transparent)
            End If
            If prm_dtRow("残留塩素2") <> "" Then
                subDataItemSet(intCol2, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("残留塩素2"))), xlColor.Transparent)
            End If
            ' Another 6-row gap follows residual chlorine. The leftover amounts use only the first
            ' column.
            intRow = intRow + 2 * CInt(c_list.row_kiroku_interval)

            '残菜量1
            If prm_dtRow("残菜量1") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("残菜量1"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '残菜量2
            If prm_dtRow("残菜量2") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("残菜量2"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '残菜量3
            If prm_dtRow("残菜量3") <> "" Then
                subDataItemSet(intCol1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("残菜量3"))), xlColor.Transparent)
            End If
            ' A 7-row step moves from the last leftover amount (row 53) to the morning finishing
            ' time on row 60.
            intRow = intRow + 7

            '作業終了時刻1
            If prm_dtRow("午前作業終了時") <> "" Then
                ' The finishing times print the hour at column 37 and the minute at column 39,
                ' inside the two reading columns used above.
                subDataItemSet(CInt(c_list_col.kiroku_1) + 1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("午前作業終了時"))), xlColor.Transparent)
            End If
            If prm_dtRow("午前作業終了分") <> "" Then
                subDataItemSet(CInt(c_list_col.kiroku_2) - 1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("午前作業終了分"))), xlColor.Transparent)
            End If
            intRow = intRow + CInt(c_list.row_kiroku_interval)

            '作業終了時刻2
            If prm_dtRow("午後作業終了時") <> "" Then
                subDataItemSet(CInt(c_list_col.kiroku_1) + 1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("午後作業終了時"))), xlColor.Transparent)
            End If
            If prm_dtRow("午後作業終了分") <> "" Then
                subDataItemSet(CInt(c_list_col.kiroku_2) - 1, intRow, Convert.ToDouble(Decimal.Parse(prm_dtRow("午後作業終了分"))), xlColor.Transparent)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

End Class
