' Prints a per-vendor payment report: for each vendor it lists dated menu items with quantity,
' unit price and amount, then a block of subtotal, tax and total lines. The constructor sizes the
' page from a tax-rate check, and subSetCondition stores the filter conditions that the header,
' data and count steps read later. subOvrDataSet walks the result rows and starts a new page
' whenever the vendor code changes. For each row it calls subOutputData, which writes the cells
' and adds into running totals that are passed by reference. When a vendor ends, subOutputDataTtl
' turns those totals into the footer lines, and subWriteLine draws the separator rules.
Imports AdvanceSoftware.VBReport7

Public Class clsPrintGyoShiharai
    Inherits clsPrintGyoShiharaiKei_M

    '-- 列挙体定義 --'
    Private Enum c_list
        ''' <summary>
        ''' Layout constants: the sheet has 16 printable columns, the header starts on row 1, detail
        ''' rows start on row 7, and a page has 57 rows with a 3-line footer by default.
        ''' </summary>
        col_max = 16            '印刷項目数
        row_start_header = 1    'ヘッダー部開始位置
        row_start_item = 7      '明細部開始位置
        row_max = 57            '最大行数
        footer_line_cnt = 3
    End Enum
    ''' <summary>
    ''' Level of the date heading to print for a row. Its numeric value is also the first column of
    ''' the separator rule and matches the cell columns: year in 1, month in 2, day in 3.
    ''' </summary>
    Private Enum c_kon_date
        none = 0
        year = 1
        month = 2
        day = 3
    End Enum

    '-- 定数定義 --'
    Private Const pri_conEdaGrouping As String = "0"
    ''' <summary>
    ''' Per-instance page size and footer height, fixed in the constructor. They are used by
    ''' subWriteLine.
    ''' </summary>
    Private pri_row_max As Integer
    Private pri_footer_line_cnt As Integer

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        ' If the tax-rate check is true, the total block has 3 lines (one combined tax line).
        ' Otherwise it has 4 lines, so one detail row is given up for the extra footer line: true
        ' gives 57 and 3, false gives 56 and 4.
        If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
            pri_row_max = CInt(c_list.row_max)
            pri_footer_line_cnt = CInt(c_list.footer_line_cnt)
        Else
            pri_row_max = CInt(c_list.row_max) - 1
            pri_footer_line_cnt = CInt(c_list.footer_line_cnt) + 1
        End If
        ' Copied to the base field so that subWriteLine compares the vendor's row count against
        ' the same limit.
        pro_intRowMax = pri_row_max

        ' This grouping value is passed to fncGetTblData when fncGetOutputCount re-queries the
        ' rows for one vendor.
        pro_strEdaGrouping = pri_conEdaGrouping
    End Sub

    ''' <summary>
    ''' Stores the print conditions in pro_srtCdtn. The header, data and count steps read these
    ''' fields, so they are expected to be set before printing.
    ''' </summary>
    Public Sub subSetCondition( _
            ByVal prm_intSchoolNo As Int32, _
            ByVal prm_strSchoolNm As String, _
            ByVal prm_intEdaNo() As Int32, _
            ByVal prm_strDateS As String, _
            ByVal prm_strDateE As String, _
            ByVal prm_intGyoCdS As Int32, _
            ByVal prm_intGyoCdE As Int32, _
            ByVal prm_intKonKind As clsEnum.e_kon_kind, _
            ByVal prm_blnMarume As Boolean)

        pro_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pro_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        ' Only the array reference is stored. The header prints a branch name only when this array
        ' holds exactly one element.
        pro_srtCdtn.intEdaNo = prm_intEdaNo
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.intGyoCdS = prm_intGyoCdS
        pro_srtCdtn.intGyoCdE = prm_intGyoCdE
        pro_srtCdtn.intKonKind = prm_intKonKind

        ' When True, subOutputData passes each quantity through fncHachuMarume using that row's
        ' own rounding columns.
        pro_srtCdtn.blnMarume = prm_blnMarume
    End Sub

    ''' <summary>
    ''' Sets the first detail row (7) for pages after the first, before the base class lays out any
    ''' rows.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ''２ページ目からのスケジュール欄の間隔を設定
            subSetRowStart(CInt(c_list.row_start_item))

            Return True
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer

            '１行目（タイトル）
            intRow = CInt(c_list.row_start_header)
            subHeadItemSetTitle(7, intRow, "")

            '２行目
            intRow = 2
            ' The header date comes from the start/end pair stored by subSetCondition.
            Dim strDate As String = fncGetYmdJp(pro_srtCdtn.srtDate, False, False)
            subHeadItemSetItem(1, intRow, strDate, False)

            '３行目
            intRow = 3
            '校・枝
            Dim strEda As String
            ' Zero or several branches leave the branch cell blank. A Nothing array would throw
            ' here and be wrapped like any other exception.
            If pro_srtCdtn.intEdaNo.Length = 1 Then
                strEda = pro_clsPrintFunc.fncGetEdaNm(pro_srtCdtn.intEdaNo(0))
                subHeadItemSetItem(7, intRow, strEda, False)
            End If
            subHeadItemSetItem(9, intRow, pro_srtCdtn.srtSchool.strNm, False)
            '日付
            subHeadItemSetPrintDate(16, intRow)

            '5行目
            intRow = 5
            '見出し
            Dim strHead As String = IIf(pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki, "納 品 量", "発 注 量")
            ' The column heading follows the kind: one text for jisseki, another for every other
            ' kind.
            subHeadItemSetItem(9, intRow, strHead, False)

            '枚数
            subHeadItemSetOuin_S(13, 1, 1, 0)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Control-break loop on the vendor code. Rows for one vendor must be contiguous in prm_dt, or
    ''' that vendor is split over several page groups, each with its own totals.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            ' -1 marks "no vendor yet", so the first row never triggers a total block or a page
            ' break.
            Dim intOldGyoCd As Integer = -1
            Dim intCurGyoCd As Integer
            Dim strOldDate As String = ""

            Dim decTtlKingaku As Decimal
            Dim decTtlTax As Decimal
            ' Upper bound 2 gives slots 0 to 2, indexed by each row's 消費税率区分. A category outside
            ' that range throws in subOutputData.
            Dim decTtlKazeiKin(2) As Decimal
            For intCnt As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dtRow As DataRow = prm_dt.Rows(intCnt)

                '出力対象行の設定
                If pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                    intCurGyoCd = Integer.Parse(dtRow("納品業者コード"))
                Else
                    intCurGyoCd = Integer.Parse(dtRow("発注業者コード"))
                End If

                ' The vendor code comes from the delivery column for jisseki and from the order
                ' column otherwise, matching the filter in fncGetOutputCount.
                If intOldGyoCd <> intCurGyoCd Then
                    ''業者が異なったら、改ページ
                    If intOldGyoCd <> -1 Then
                        ''最初の行でなければ
                        subOutputDataTtl(decTtlKingaku, decTtlTax, decTtlKazeiKin)
                        ''-- 改ページ --'
                        subNewPage("Sheet1")
                    End If

                    ' Clearing the previous date makes the new vendor's first row print a full
                    ' year heading.
                    strOldDate = ""
                    decTtlKingaku = 0
                    decTtlTax = 0
                    ' ReDim without Preserve gives a fresh zeroed array, so category totals do not
                    ' carry across vendors.
                    ReDim decTtlKazeiKin(2)

                    ''業者情報合計行を出力する行が増えたので、再計算
                    pro_intOutputCnt = fncGetOutputCount(intCurGyoCd)
                    subPageFormat()

                    ''-- 支払先 --'
                    Dim strGyoSP As String = "支払先 : " & dtRow("業者名").ToString
                    ' The payee line goes on row 3 (7 − 4), above the detail area.
                    Dim intSetRow As Integer = CInt(c_list.row_start_item) - 4
                    subDataItemSet(1, intSetRow, strGyoSP, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                End If

                '日付単位の見出し区分
                Dim konDate As c_kon_date = c_kon_date.none

                Dim strDate As String = dtRow("献立日").ToString
                ' A row with the same date as the one before keeps konDate at none, so its date
                ' cells and separator rule are skipped.
                If strDate <> strOldDate Then
                    konDate = fncGetKonDateKind(strOldDate, strDate)
                End If

                subOutputData( _
                        dtRow, konDate, decTtlKingaku, decTtlTax, decTtlKazeiKin)

                ' Advanced only after the row is written. subOutputData and subWriteLine both use
                ' the current value as the target row.
                pro_intRowCnt += 1
                intOldGyoCd = intCurGyoCd
                strOldDate = strDate

                ''進行状況バーカウントアップ
                If fncPrgrsBarCountUp() = False Then
                    ' Leaving here skips the final total block below.
                    Exit Sub
                End If
            Next

            ' Closes the last vendor. With an empty table the loop does nothing and a block of
            ' zero totals is still written.
            subOutputDataTtl(decTtlKingaku, decTtlTax, decTtlKazeiKin)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the shared WHERE clause, adds a filter on the vendor code for the current kind, and
    ''' returns how many rows that query yields. The DataTable is disposed by the Using block.
    ''' </summary>
    Private Function fncGetOutputCount( _
            ByVal prm_intNhnGyoCd As Integer) As Integer

        Dim intCount As Integer

        Try
            intCount = 0

            ''条件を設定
            Dim strSqlWhere As String = fncGetSqlWhere()
            Dim dataKind As clsEnum.e_data_kind

            ''納品,発注により出力明細が異なる
            If pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                dataKind = clsEnum.e_data_kind.p_Print21_jsk
                strSqlWhere += "AND T_献立実績食品.納品業者コード = " & prm_intNhnGyoCd & Environment.NewLine
            Else
                dataKind = clsEnum.e_data_kind.p_Print21_yti
                strSqlWhere += "AND T_献立予定食品.発注業者コード = " & prm_intNhnGyoCd & Environment.NewLine
            End If

            Dim dtPrint As DataTable = pro_clsDb.fncGetTblData( _
                        dataKind, _
                        pro_sys_inf.tax, _
                        strSqlWhere, _
                        "", _
                        pro_strEdaGrouping, _
                        "", _
                        CType(0, clsEnum.e_db_kind))

            Using dtPrint
                ''件数をカウント
                intCount = dtPrint.Rows.Count
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

        Return intCount
    End Function

    ''' <summary>
    ''' Compares two yyyyMMdd strings by prefix. A different first 4 characters gives year, a
    ''' different first 6 gives month, and otherwise day. Strings that differ only in positions 5–6
    ''' give month. An empty previous date means the first row, which gets year. A string shorter
    ''' than 6 characters throws from Substring.
    ''' </summary>
    Private Function fncGetKonDateKind( _
            ByVal prm_strOldDate As String, _
            ByVal prm_strDate As String) As c_kon_date

        Dim konDate As c_kon_date
        Try
            konDate = c_kon_date.none

            If prm_strOldDate <> "" Then
                ''年月が異なったら年月日々
                If prm_strOldDate.Substring(0, 4) <> prm_strDate.Substring(0, 4) Then
                    konDate = c_kon_date.year
                ElseIf prm_strOldDate.Substring(0, 6) <> prm_strDate.Substring(0, 6) Then
                    konDate = c_kon_date.month
                Else
                    konDate = c_kon_date.day
                End If
            Else
                ''年月が初回な場合
                konDate = c_kon_date.year
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

        Return konDate
    End Function

    ''' <summary>
    ''' Writes one detail row at pro_intRowCnt and adds its amount, tax and taxable amount into the
    ''' caller's totals through ByRef parameters.
    ''' </summary>
    Private Sub subOutputData( _
        ByVal prm_dtRow As DataRow, _
        ByVal prm_intKonDateKind As c_kon_date, _
        ByRef prm_decTtlKingaku As Decimal, _
        ByRef prm_decTtlTax As Decimal, _
        ByRef prm_decTtlKazeiKin() As Decimal)

        Try
            Dim decKazeiKin As Decimal
            Dim decKingaku As Decimal
            Dim decTax As Decimal
            Dim decHachuTanka As Decimal

            ''-- 罫線 --'
            If prm_intKonDateKind <> c_kon_date.none Then
                ' The rule starts at the heading's column, so a year change rules the full width
                ' from column 1 and a day change only from column 3.
                subWriteLine(CInt(prm_intKonDateKind), pro_intRowCnt)
                ' 献立日 must be exactly yyyyMMdd, or ParseExact throws.
                Dim datDate As Date = Date.ParseExact(prm_dtRow("献立日"), "yyyyMMdd", Nothing)


                ''年月が異なったら年月日々
                If prm_intKonDateKind = c_kon_date.year Then
                    subDataItemSet(1, pro_intRowCnt, datDate.Year, CType(1879048192, xlColor))
                End If
                ' A year change also prints the month, and every heading prints the day and
                ' weekday, so a new year shows all three parts.
                If prm_intKonDateKind = c_kon_date.year Or prm_intKonDateKind = c_kon_date.month Then
                    subDataItemSet(2, pro_intRowCnt, datDate.Month, CType(1879048192, xlColor))
                End If
                subDataItemSet(3, pro_intRowCnt, datDate.Day, CType(1879048192, xlColor))
                Dim strYoubi As String = pro_clsDate.fncGetYoubiName(datDate, clsEnum.e_week_fmt.str1)
                subDataItemSet(4, pro_intRowCnt, strYoubi, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

            End If

            ''献立名
            subDataItemSet(5, pro_intRowCnt, prm_dtRow("呼び名").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

            ''発注量単価
            Dim decNounyuRyou As Decimal = 0
            decHachuTanka = 0
            If pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                ' Quantity and price come from the delivery columns for jisseki and from the order
                ' columns otherwise.
                decNounyuRyou = Decimal.Parse(prm_dtRow("納品量合計"))
                decHachuTanka = Decimal.Parse(prm_dtRow("納品単価"))
            Else
                decNounyuRyou = Decimal.Parse(prm_dtRow("発注量合計"))
                decHachuTanka = Decimal.Parse(prm_dtRow("発注量単価"))
            End If

            ''発注量をまるめる
            If pro_srtCdtn.blnMarume Then
                decNounyuRyou = pro_clsPrintFunc.fncHachuMarume( _
                                        decNounyuRyou, _
                                        CInt(prm_dtRow("発注まるめ")), _
                                        CInt(prm_dtRow("発注まるめ桁")))
            Else
                decNounyuRyou = decNounyuRyou
            End If
            subDataItemSet(9, pro_intRowCnt, decNounyuRyou, CType(1879048192, xlColor))
            subDataItemSet(11, pro_intRowCnt, decHachuTanka, CType(1879048192, xlColor))

            ''入数・単位
            If pro_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                ' The content quantity is shown only for multi-unit rows or rows with 個付フラグ set.
                If Integer.Parse(prm_dtRow("納品量単位")) > 1 Or prm_dtRow("個付フラグ") = True Then
                    subDataItemSet(8, pro_intRowCnt, _
                                    Decimal.Parse(prm_dtRow("内容量")), CType(1879048192, xlColor))
                End If
                subDataItemSet(10, pro_intRowCnt, prm_dtRow("納品量単位名").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            Else
                If Integer.Parse(prm_dtRow("発注量単位")) > 1 Or prm_dtRow("個付フラグ") = True Then
                    subDataItemSet(8, pro_intRowCnt, _
                                    Decimal.Parse(prm_dtRow("内容量")), CType(1879048192, xlColor))
                End If
                subDataItemSet(10, pro_intRowCnt, prm_dtRow("発注量単位名").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                ' The remarks column is filled only for non-jisseki output.
                subDataItemSet(13, pro_intRowCnt, prm_dtRow("備考").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            End If

            ''金額
            decKingaku = decNounyuRyou * decHachuTanka
            decKingaku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, _
                        decKingaku, 2)
            ' decTax and decKazeiKin start at zero and get their values here only through
            ' subCalcKingaku, so the running totals depend on what that call sets.
            subCalcKingaku(prm_dtRow, decKingaku, decTax, decKazeiKin)
            subDataItemSet(12, pro_intRowCnt, decKingaku, CType(1879048192, xlColor))

            ''集計
            '小計
            prm_decTtlKingaku += decKingaku
            prm_decTtlTax += decTax
            '消費税課税区分ごとの金額
            prm_decTtlKazeiKin(CInt(prm_dtRow("消費税率区分"))) += decKazeiKin

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a rule between the given row and the one above it, from column prm_intColS to column
    ''' 16. intRow is the last row the vendor's rows plus footer reach: 6 + pro_intOutputCnt +
    ''' footer. With 10 rows and a 3-line footer that is 19. No rule is drawn on the first detail
    ''' row of a page. A rule past intRow is drawn only while the vendor's count is below the page
    ''' maximum.
    ''' </summary>
    Private Sub subWriteLine(ByVal prm_intColS As Integer, ByVal prm_intRowS As Integer)
        Dim intRow As Integer = CInt(c_list.row_start_item) - 1 + pro_intOutputCnt + pri_footer_line_cnt

        ''-- 罫線 --'
        ''右方向に罫線を描画
        If (prm_intRowS <> fncGetRowStart()) And (prm_intRowS <= intRow Or pro_intOutputCnt < pro_intRowMax) Then
            subSetLineTop(prm_intColS, CInt(c_list.col_max), prm_intRowS, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
            subSetLineBottom(prm_intColS, CInt(c_list.col_max), prm_intRowS - 1, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
        End If
    End Sub

    ''' <summary>
    ''' Writes the total block at pro_intRowCnt and advances that counter by one per line, so the
    ''' caller's row position stays correct.
    ''' </summary>
    Private Sub subOutputDataTtl( _
                ByVal prm_decTtlKingaku As Decimal, _
                ByVal prm_decTtlTax As Decimal, _
                ByVal prm_decTtlKazeiKin() As Decimal)

        Try
            Dim conTaxStrFmt As String = "消費税({0}%)"

            ''小計金額を算出
            Dim decTtlSyokei As Decimal = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, _
                    prm_decTtlKingaku, 0)

            ''税金額算出
            Dim decTax1 As Decimal = pro_clsPrintFunc.fncGetTax( _
                    prm_decTtlKazeiKin(1), clsEnum.e_hasu_mode.kirisute, 2, clsEnum.e_tax_rate_kbn.tax1)
            ' Each category's tax is computed with kirisute at 2, then put through kirisute with 0
            ' again before printing.
            decTax1 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decTax1, 0)
            ''項目名称設定
            Dim strTaxItem1 As String = String.Format(conTaxStrFmt, pro_sys_inf.tax_rate(1).ToString.PadLeft(3))
            Dim decTax2 As Decimal = pro_clsPrintFunc.fncGetTax( _
                    prm_decTtlKazeiKin(2), clsEnum.e_hasu_mode.kirisute, 2, clsEnum.e_tax_rate_kbn.tax2)
            decTax2 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decTax2, 0)
            Dim strTaxItem2 As String = String.Format(conTaxStrFmt, pro_sys_inf.tax_rate(2).ToString.PadLeft(3))

            ''項目名、金額の設定
            Dim strTtlLbl() As String
            Dim decTtlPrice() As Decimal
            ' When the check fails, both tax lines are printed separately (4 lines). When it
            ' passes, one tax line carries their sum under rate 1's label. Subtotal 1000 with
            ' taxes 80 and 20 gives a total of 1100 either way.
            If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                strTtlLbl = {"税抜金額", strTaxItem1, strTaxItem2, "合計金額"}

                decTtlPrice = {decTtlSyokei, decTax1, decTax2, decTtlSyokei + decTax1 + decTax2}
            Else
                strTtlLbl = {"税抜金額", strTaxItem1, "合計金額"}

                decTtlPrice = {decTtlSyokei, decTax1 + decTax2, decTtlSyokei + decTax1 + decTax2}
            End If

            ''-- 罫線 --'
            subWriteLine(1, pro_intRowCnt)

            Dim intColS As Integer
            ''合計欄を出力
            For intCnt As Integer = 0 To UBound(strTtlLbl)
                ' Labels go in column 11 (16 − 5) and amounts in column 12 (16 − 4).
                intColS = CInt(c_list.col_max) - 5
                subDataItemSet(intColS, pro_intRowCnt, strTtlLbl(intCnt), False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                intColS = CInt(c_list.col_max) - 4
                ' The cell format is set before the amount is written into the cell.
                subCellAttrFormat(intColS, pro_intRowCnt, 1, 0, "G/標準")
                subDataItemSet(intColS, pro_intRowCnt, decTtlPrice(intCnt), CType(1879048192, xlColor))

                pro_intRowCnt += 1
            Next

            subWriteLine(1, pro_intRowCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
                    ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

End Class
