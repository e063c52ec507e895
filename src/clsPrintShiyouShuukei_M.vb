''' <summary>
''' Fills a spreadsheet report of food usage amounts and costs for one school, a set of branch
''' numbers and one month, with one page per food composition code and summary rows for net amount,
''' tax and grand total at the bottom of each page. subSetCondition must run first, because
''' fncOvrGetDataTable builds its WHERE clause from pri_srtCdtn and subOvrHeadItemSet builds the
''' header from it. subOvrDataSet then walks the returned rows grouped by composition code. Planned
''' menus print one line per row, after a counting pass has sized each page. Actual menus merge
''' consecutive rows of the same food by unit price into pri_ListTanka and two hashtables, flush
''' them into pri_ListPrintInfo, and print that list whenever the composition code changes. Both
''' paths share subOutputData and subOutputDataTtl, which write cells at pro_intRowCnt and add into
''' a running amount and per-rate tax totals.
''' </summary>
Public Class clsPrintShiyouShuukei_M
    Inherits clsBasePrint


    '***検索条件格納用
    Private Structure srtCdtn
        ''' <summary>
        ''' School number and name; the number feeds the WHERE clause and the name goes into the
        ''' header.
        ''' </summary>
        Dim srtSchool As CdtnSub_No
        ''' <summary>
        ''' Branch numbers passed to the WHERE builder. strEdaNm must hold at least one element,
        ''' because the header reads index 0.
        ''' </summary>
        Dim intEdaNo() As Integer
        Dim strEdaNm() As String

        ''' <summary>
        ''' Target month as yyyyMM; srtDate holds its first and last day as yyyyMMdd for the
        ''' date-range filter.
        ''' </summary>
        Dim strDate As String
        Dim srtDate As CdtnSub_RangeDt
        Dim intKonKind As clsEnum.e_kon_kind
        Dim strKonKindNm As String
        ''' <summary>
        ''' Inclusive lower and upper composition codes for the BETWEEN filter in the query.
        ''' </summary>
        Dim srtShnKsiS As CdtnSub_No
        Dim srtShnKsiE As CdtnSub_No
    End Structure
    Private pri_srtCdtn As srtCdtn

    'データ数カウント用
    Private pri_DataCnt As New Collections.Hashtable

    '予定のみ
    Private Structure srtPrintInfo
        ''' <summary>
        ''' One detail line of the report. Planned menus make one per data row; actual menus make
        ''' one per food and distinct unit price.
        ''' </summary>
        Dim srtShnKey As srtShnKey
        Dim strShnNm As String
        Dim strKikaku As String
        ''' <summary>
        ''' The content amount is printed only when the kozuke flag is set.
        ''' </summary>
        Dim blnKozukeFlg As Boolean
        Dim decNaiyouRyou As Decimal
        ''' <summary>
        ''' Pure usage equals decShiyouRyou except for non-kozuke lines in usage unit 1, which take
        ''' the pure-usage column.
        ''' </summary>
        Dim decJShiyouRyou As Decimal
        Dim decShiyouRyou As Decimal
        Dim intTani As Integer
        Dim strTani As String
        Dim decTanka As Decimal
        ''' <summary>
        ''' intTaxKbn 0 marks a taxable line. intTaxRateKbn indexes the 0 to 2 tax accumulator
        ''' array, so it must stay in that range.
        ''' </summary>
        Dim intTaxKbn As Integer        '課税区分
        Dim intTaxRateKbn As Integer    '消費税率区分
    End Structure
    ''' <summary>
    ''' Actual menus only: lines gathered for the current composition code, printed and then cleared
    ''' when the code changes.
    ''' </summary>
    Private pri_ListPrintInfo As New ArrayList

    '実績のみ
    Private pri_ListTanka() As Decimal
    ''' <summary>
    ''' Keyed by unit price for the food currently being merged: pri_ShiyouRyou sums usage and
    ''' pri_JShiyouRyou sums pure usage. pri_ListTanka keeps the same prices in first-seen order.
    ''' </summary>
    Private pri_ShiyouRyou As New Collections.Hashtable
    Private pri_JShiyouRyou As New Collections.Hashtable

    ''' <summary>
    ''' Sheet rows: details start at row 7, and the template holds 50 detail rows before
    ''' subPageFormat must insert more.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1    'ヘッダーの開始行
        row_start_item = 7      '明細の開始行
        row_max = 50            '明細行の数
    End Enum

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' Copies the search conditions into pri_srtCdtn and must be called before the report runs. The
    ''' month range is derived here: the yyyyMM value gets "01" appended for the start, and
    ''' fncGetMonthLastDay supplies the last day as yyyyMMdd for the end.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                                       ByVal prm_intEdaNo() As Integer, ByVal prm_strEdaNm() As String, _
                                       ByVal prm_strDate As String, ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String, _
                                       ByVal prm_intShnKsiCdS As Integer, ByVal prm_strShnKsiNmS As String, _
                                       ByVal prm_intShnKsiCdE As Integer, ByVal prm_strShnKsiNmE As String)
        '検索条件
        With pri_srtCdtn
            .srtSchool.intNo = prm_intSchoolNo
            .srtSchool.strNm = prm_strSchoolNm
            .intEdaNo = prm_intEdaNo
            .strEdaNm = prm_strEdaNm

            .strDate = prm_strDate            'CDは"yyyyMM"
            .srtDate.strS = prm_strDate + "01"
            .srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))

            .intKonKind = prm_intKonKind
            .strKonKindNm = prm_strKonKindNm
            .srtShnKsiS.intNo = prm_intShnKsiCdS
            .srtShnKsiS.strNm = prm_strShnKsiNmS
            .srtShnKsiE.intNo = prm_intShnKsiCdE
            .srtShnKsiE.strNm = prm_strShnKsiNmE
        End With
    End Sub

    ''' <summary>
    ''' Runs before the sheet is filled and registers row_start_item, row 7, as the detail start row
    ''' with the base class.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            subSetRowStart(CInt(c_list.row_start_item))
            Return True
        Catch ex As clsShard.ThrowException
            ' Every method catches the same way. A ThrowException already raised deeper gets this
            ' class and method appended to its call path and is rethrown. Any other exception is
            ' wrapped in a new ThrowException carrying the same location.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    'データの取得
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' Builds the WHERE clause for the planned or actual food table and fetches the rows.
        ' subSetDataCnt_Yti, subDataSet_Yti and subDataSet_Jsk group consecutive rows, so the data
        ' kind requested must return rows ordered by composition code and, for actual menus, by
        ' the food key.
        Try
            '***SQL文***
            'データ種別
            Dim intDataKind As clsEnum.e_data_kind

            'テーブル、WHERE
            Dim strTbl As String
            Dim strSQL_where As String = ""
            Dim strFld_shn As String = ""

            '献立種別によりデータ種別とテーブルを切り替える
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then           '実績
                ' Only the actual menu kind selects T_献立実績食品; any other kind falls to the planned
                ' table.
                intDataKind = clsEnum.e_data_kind.p_Print17_jsk
                strTbl = "T_献立実績食品"
            Else                                                                  '予定
                intDataKind = clsEnum.e_data_kind.p_Print17_yti
                strTbl = "T_献立予定食品"
            End If

            'WHERE文字列の作成
            '検索条件１：学校番号・日付・献立種別
            strSQL_where = pro_clsPrintFunc.fncGetSqlWhere(strTbl, pri_srtCdtn.srtSchool.intNo, pri_srtCdtn.intEdaNo, _
                                                           pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)

            '検索条件２：個付
            strSQL_where += " AND (" + strTbl + ".個付フラグ = 0 OR (" + _
                                        strTbl + ".個付フラグ = 1 AND " + _
                                        strTbl + ".個付番号 <> 0))" + System.Environment.NewLine

            '検索条件３：使用量１が0より大きい
            strFld_shn = " AND " + strTbl + ".使用量1 > 0" + System.Environment.NewLine

            '検索条件４：食品構成
            strFld_shn = strFld_shn + " AND M_食品.食品構成コード BETWEEN {0} AND {1} " + System.Environment.NewLine
            ' The composition range is inclusive at both ends: start 2 and end 5 keep codes 2
            ' through 5. The codes are integers, so they are formatted straight into the SQL text.
            strFld_shn = String.Format(strFld_shn, pri_srtCdtn.srtShnKsiS.intNo, pri_srtCdtn.srtShnKsiE.intNo)

            ' At this point the clause keeps rows that are not kozuke, or kozuke rows with a
            ' non-zero kozuke number, and only rows whose usage 1 is positive.
            strSQL_where += strFld_shn

            'データセットを渡す
            Return pro_clsDb.fncGetTblData(intDataKind, "", strSQL_where, "", "", "")

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Fills the page header from the stored conditions: the month in Japanese date form, the menu
    ''' kind name, the branch label, the school name and the print date.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intCol As Integer = 1       'Aセルから順にセットする
            subHeadItemSetTitle(4, intCol, "")

            intCol = 2      'Bセル
            subHeadItemSetItem(1, intCol, pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True), False)
            intCol = 3      'Cセル
            subHeadItemSetItem(1, intCol, pri_srtCdtn.strKonKindNm, False)
            ' More than one branch shows the fixed label 複数枝番; with exactly one branch, its name
            ' is shown. An empty array would fail on index 0.
            Dim strEdaNm As String = CStr(IIf(pri_srtCdtn.strEdaNm.Length > 1, "複数枝番", pri_srtCdtn.strEdaNm(0)))
            subHeadItemSetItem(3, intCol, strEdaNm, False)
            subHeadItemSetItem(9, intCol, pri_srtCdtn.srtSchool.strNm, False)
            subHeadItemSetPrintDate(11, intCol)

            '印影の設定（仮）
            Call subHeadItemSetOuin_S(8, 1, 0, 0)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    'データのセット
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' Only the planned kind takes the planned path. That path needs the counting pass first,
        ' because subDataSet_Yti looks up each code's row count in pri_DataCnt. Every other kind
        ' goes to the actual path.
        Try
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.yotei Then
                subSetDataCnt_Yti(prm_dt)       '予定のデータ数カウント
                subDataSet_Yti(prm_dt)          '予定のデータセット
            Else
                subDataSet_Jsk(prm_dt)          '実績のデータセット
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '個数のカウント(予定)
    Private Sub subSetDataCnt_Yti(ByVal prm_dt As DataTable)
        ' Counts consecutive rows per composition code into pri_DataCnt; for example, codes 3, 3,
        ' 5 store {3:2, 5:1}. Hashtable.Add throws on a duplicate key, so each code's rows must
        ' arrive together.
        Try
            Dim intSyokuhinShuBf As Integer = -1
            Dim intCnt As Integer
            Dim dtRow As DataRow
            Dim intSyokuhinShu As Integer

            For i = 0 To prm_dt.Rows.Count - 1
                dtRow = prm_dt.Rows(i)

                intSyokuhinShu = Integer.Parse(CStr(dtRow("食品構成コード")))
                If intSyokuhinShu <> intSyokuhinShuBf Then
                    '食品構成のはじめと最後
                    If intSyokuhinShuBf <> -1 Then
                        ' A count is stored only when the code changes, and the -1 start value
                        ' keeps the first change from storing anything.
                        pri_DataCnt.Add(intSyokuhinShuBf, intCnt)
                    End If

                    '食品構成変わり時の処理
                    intCnt = 0
                    intSyokuhinShuBf = intSyokuhinShu
                End If
                intCnt += 1
            Next

            '最後の食品構成
            pri_DataCnt.Add(intSyokuhinShuBf, intCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Prints planned rows one line each. On each new composition code it closes the previous page
    ''' with its totals, starts a new sheet page, sizes it, writes the composition name and resets
    ''' the totals.
    ''' </summary>
    Private Sub subDataSet_Yti(ByVal prm_dt As DataTable)
        Try
            Dim intSyokuhinShuBf As Integer = -1
            Dim decTtlKingaku As Decimal
            Dim decTtlTax(2) As Decimal

            Dim dtRow As DataRow
            Dim intSyokuhinShu As Integer

            Dim srtPrintInfo As srtPrintInfo
            Dim intColTtlcnt As Integer

            For i = 0 To prm_dt.Rows.Count - 1
                dtRow = prm_dt.Rows(i)

                intSyokuhinShu = Integer.Parse(CStr(dtRow("食品構成コード")))
                If intSyokuhinShu <> intSyokuhinShuBf Then
                    '食品構成のはじめと最後
                    If intSyokuhinShuBf <> -1 Then

                        '最終計やTaxの出力・改ページ
                        subOutputDataTtl(decTtlKingaku, decTtlTax)
                        subNewPage("Sheet1")
                    End If

                    'データ数と合計行数込の最終行を設定
                    intColTtlcnt = Integer.Parse(CStr(pri_DataCnt(intSyokuhinShu))) + _
                                    IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 3, 4)
                    subPageFormat(intColTtlcnt)
                    '食品構成名のセット
                    subHeadItemSet(dtRow("食品構成名称").ToString)

                    '印刷開始行
                    pro_intRowCnt = fncGetRowStart()

                    '金額計の初期化
                    decTtlKingaku = 0
                    ' ReDim without Preserve gives a fresh zeroed array for indexes 0 to 2.
                    ReDim decTtlTax(2)

                    '食品構成変わり時の処理
                    intSyokuhinShuBf = intSyokuhinShu
                End If
                '明細の出力
                srtPrintInfo = fncCreateOutputData(dtRow)
                subOutputData(decTtlKingaku, decTtlTax, srtPrintInfo)

                pro_intRowCnt += 1

                ' A False return stops at once, so no totals are written for the current page.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If
            Next

            '最終計やTaxの出力
            subOutputDataTtl(decTtlKingaku, decTtlTax)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    'バッファの初期化（実績のみ）
    Protected Sub subClearBuf(Optional ByVal prm_blnAll As Boolean = True)
        ' Erase sets pri_ListTanka to Nothing, which subSetTankaInfo_Jsk treats as an empty list.
        ' With prm_blnAll False, only the per-price buffers of the current food are cleared and
        ' pri_ListPrintInfo is kept. True clears the collected lines too, as is done once per
        ' composition code.
        Try
            Erase pri_ListTanka

            pri_JShiyouRyou.Clear()
            pri_ShiyouRyou.Clear()

            If prm_blnAll = True Then
                pri_ListPrintInfo.Clear()
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    'ページ編集
    Private Sub subPageFormat(ByVal prm_intDataCnt As Integer)
        ' Each row needed beyond the 50 template rows adds one subRowInsertCopied call. For
        ' example, 53 rows gives three calls, for 51, 52 and 53; 50 or fewer inserts nothing.
        Try
            '1から50まではそのまま
            '51からは下に行挿入（Form)＝Form含めて51番目から新規行挿入になる
            If prm_intDataCnt > CInt(c_list.row_max) Then
                For intI As Integer = CInt(c_list.row_max) + 1 To prm_intDataCnt
                    '開始が行+1になるように調節
                    subRowInsertCopied(1 + fncGetRowStart, 2 + fncGetRowStart)
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Private Sub subHeadItemSet(ByVal prm_strShnKsiNm As String)
        ' Writes the composition name as data item 3 at position 2. It runs once per composition
        ' code, after any new page.
        Try
            Dim intCol As Integer = 2       'Bセルか順にセットする
            subDataItemSet(3, intCol, prm_strShnKsiNm, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    'データの設定
    Private Function fncCreateOutputData(ByVal prm_dtRow As DataRow) As srtPrintInfo
        ' Parses one data row into a srtPrintInfo; a missing or non-numeric value makes a Parse
        ' call throw, and the catch wraps it. Price and usage come from the summed columns 使用量単価
        ' and 使用量合計. The actual path later overwrites the price and both usages with its per-price
        ' sums.
        Try
            Dim srtPri As New srtPrintInfo

            '食品群と食品コードのキー情報
            srtPri.srtShnKey.intGun = Integer.Parse(CStr(prm_dtRow("食品群")))
            srtPri.srtShnKey.intCode = Integer.Parse(CStr(prm_dtRow("食品コード")))
            srtPri.srtShnKey.strEda = prm_dtRow("食品枝番").ToString

            '納品商品の分類情報
            srtPri.strShnNm = prm_dtRow("呼び名").ToString
            srtPri.strKikaku = prm_dtRow("規格").ToString
            ' Boolean.Parse needs the converted text to read True or False.
            srtPri.blnKozukeFlg = Boolean.Parse(CStr(prm_dtRow("個付フラグ")))
            srtPri.decNaiyouRyou = Decimal.Parse(CStr(prm_dtRow("個付内容量")))
            srtPri.intTani = Integer.Parse(CStr(prm_dtRow("使用量単位")))
            srtPri.strTani = prm_dtRow("使用量単位名").ToString

            '単価
            srtPri.decTanka = Decimal.Parse(CStr(prm_dtRow("使用量単価")))

            srtPri.decShiyouRyou = Decimal.Parse(CStr(prm_dtRow("使用量合計")))

            '純使用量
            srtPri.decJShiyouRyou = srtPri.decShiyouRyou
            ' Pure usage is read only for non-kozuke rows in usage unit 1. A kozuke row, or a row
            ' in unit 2, keeps pure usage equal to usage.
            If srtPri.blnKozukeFlg = False And srtPri.intTani = 1 Then
                srtPri.decJShiyouRyou = Decimal.Parse(CStr(prm_dtRow("純使用量合計")))
            End If

            srtPri.intTaxKbn = Integer.Parse(CStr(prm_dtRow("課税区分")))
            srtPri.intTaxRateKbn = Integer.Parse(CStr(prm_dtRow("消費税率区分")))

            Return srtPri

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    'データの出力
    Private Sub subOutputData(ByRef prm_decTtlKingaku As Decimal, ByRef prm_decTtlTax() As Decimal, ByVal prm_srtPrintInfo As srtPrintInfo)
        ' Writes one detail line at pro_intRowCnt and adds its amount and tax into the caller's
        ' totals through ByRef; the caller advances the row.
        Try
            Dim strShnCd As String
            Dim intGun As Integer
            Dim intCode As Integer
            Dim strEda As String
            Dim decKingaku As Decimal
            Dim decTanka As Decimal
            Dim decShiyouRyou As Decimal

            With prm_srtPrintInfo
                intGun = .srtShnKey.intGun
                intCode = .srtShnKey.intCode
                strEda = .srtShnKey.strEda

                '食品コード
                strShnCd = intGun.ToString("00") + "-" + intCode.ToString("000")
                If strEda <> "_" Then
                    strShnCd += "-" + strEda
                End If
                subDataItemSet(1, pro_intRowCnt, strShnCd, False)

                subDataItemSet(2, pro_intRowCnt, .strShnNm, False)         '名称
                subDataItemSet(4, pro_intRowCnt, .strKikaku, False)        '規格

                ' Field 5 stays blank for non-kozuke lines.
                If .blnKozukeFlg = True Then
                    subDataItemSet(5, pro_intRowCnt, .decNaiyouRyou)    '個付の時のみ内容量
                End If

                subDataItemSet(6, pro_intRowCnt, .decJShiyouRyou)   '純使用量

                decShiyouRyou = .decShiyouRyou
                subDataItemSet(7, pro_intRowCnt, decShiyouRyou)     '使用量
                subDataItemSet(8, pro_intRowCnt, .strTani, False)          '単位

                decTanka = .decTanka
                subDataItemSet(9, pro_intRowCnt, decTanka)        '単価

                ' Amount is usage times unit price, then rounded by fncHasuShori in sisyagonyu
                ' mode with 2. For example, 2.5 × 120 gives 300, which goes into both the cell and
                ' the running total.
                decKingaku = decShiyouRyou * decTanka
                decKingaku = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decKingaku, 2)
                subDataItemSet(11, pro_intRowCnt, decKingaku)     '金額
                prm_decTtlKingaku += decKingaku

                '消費税加算額計算
                If .intTaxKbn = 0 Then     '課税項目
                    ' Only tax class 0 is taxed. The tax on the rounded amount, computed in
                    ' kirisute mode for the line's rate class, is added to that rate class's slot,
                    ' so different rates are summed apart.
                    Dim decWk As Decimal = pro_clsPrintFunc.fncGetTax(decKingaku, clsEnum.e_hasu_mode.kirisute, _
                                                                    2, _
                                                                    CType(.intTaxRateKbn, clsEnum.e_tax_rate_kbn))
                    prm_decTtlTax(.intTaxRateKbn) += decWk
                End If

            End With

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '合計金額の出力
    Private Sub subOutputDataTtl(ByVal prm_decTtlKingaku As Decimal, ByVal prm_decTtlTax() As Decimal)
        ' Writes the summary rows below the last detail line, one row each: the label in field 9
        ' and the value in field 11, moving pro_intRowCnt down.
        Try
            Dim decTaxTtl() As Decimal

            Dim strTaxNm As String = "消費税({0}%)"

            'データを表示
            Dim strTaxNmA As String = String.Format(strTaxNm, pro_sys_inf.tax_rate(1).ToString.PadLeft(3))
            Dim strTaxNmB As String = String.Format(strTaxNm, pro_sys_inf.tax_rate(2).ToString.PadLeft(3))

            Dim strDataName() As String
            ' When fncTaxRateMatchChk is False, the two rates get separate rows, 4 rows in all.
            ' For example, net 1000 with taxes 80 and 100 prints 1000, 80, 100 and 1180.
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) = False Then
                ReDim strDataName(3)
                strDataName(0) = "税抜金額"
                strDataName(1) = strTaxNmA
                strDataName(2) = strTaxNmB
                strDataName(3) = "合計金額"

                ReDim decTaxTtl(3)
                decTaxTtl(0) = prm_decTtlKingaku
                decTaxTtl(1) = prm_decTtlTax(1)
                decTaxTtl(2) = prm_decTtlTax(2)
                decTaxTtl(3) = prm_decTtlKingaku + prm_decTtlTax(1) + prm_decTtlTax(2)

            Else
                ' When fncTaxRateMatchChk is True, one tax row labelled with the first rate holds
                ' both slots, 3 rows in all: the same example prints 1000, 180 and 1180.
                ReDim strDataName(2)
                strDataName(0) = "税抜金額"
                strDataName(1) = strTaxNmA
                strDataName(2) = "合計金額"

                ReDim decTaxTtl(2)
                decTaxTtl(0) = prm_decTtlKingaku
                decTaxTtl(1) = prm_decTtlTax(1) + prm_decTtlTax(2)
                decTaxTtl(2) = prm_decTtlKingaku + prm_decTtlTax(1) + prm_decTtlTax(2)

            End If


            Dim intFldNo As Integer
            ' The row count follows the array size, which matches the 3 or 4 summary rows reserved
            ' when the page was sized.
            For i = 0 To UBound(strDataName)
                intFldNo = 9
                subDataItemSet(intFldNo, pro_intRowCnt, strDataName(i), False)

                intFldNo = 11
                subDataItemSet(intFldNo, pro_intRowCnt, decTaxTtl(i))

                pro_intRowCnt += 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds actual-menu lines by merging consecutive rows into one food, split by unit price.
    ''' Rows belong to the same food when they share composition code, food group, food code,
    ''' branch, kozuke flag, content amount and usage unit. Each food is flushed into
    ''' pri_ListPrintInfo when the key changes. The whole list is printed with totals when the
    ''' composition code changes or the rows end.
    ''' </summary>
    Private Sub subDataSet_Jsk(ByVal prm_dt As DataTable)
        Try
            Dim intSyokuShuBf As Integer = -1
            Dim intSyuGunBf As Integer = -1
            Dim intSyuKoudBf As Integer = -1
            Dim strEdaBf As String = ""
            Dim blnKozukeFlgBf As Boolean
            ' The -1 start for the composition code makes the first row count as a key change.
            Dim decNaiyouRyou As Decimal = -1
            Dim intTaniBf As Integer = -1

            Dim decTtlKingaku As Decimal
            Dim decTtlTax(2) As Decimal

            Dim srtPIBf As New srtPrintInfo
            ' Stops the first key change from flushing srtPIBf before any food has been read.
            Dim blnFirst As Boolean = True '初回フラグ

            For i = 0 To prm_dt.Rows.Count - 1
                Dim dtRow As DataRow = prm_dt.Rows(i)

                Dim intSyokuhinShu As Integer = Integer.Parse(CStr(dtRow("食品構成コード")))
                Dim intSyokuhinGun As Integer = Integer.Parse(CStr(dtRow("食品群")))
                Dim intSyokuhinKodu As Integer = Integer.Parse(CStr(dtRow("食品コード")))
                Dim strEda As String = dtRow("食品枝番").ToString
                Dim blnKozukeFlg As Boolean = Boolean.Parse(CStr(dtRow("個付フラグ")))
                Dim decNaiyouRyou_wk As Decimal = Decimal.Parse(CStr(dtRow("個付内容量")))
                Dim intTani As Integer = Integer.Parse(CStr(dtRow("使用量単位")))

                '食品コードが変わったら単価の前に商品データを作成する
                If intSyokuhinShu <> intSyokuShuBf Or _
                    intSyuGunBf <> intSyokuhinGun Or _
                    intSyuKoudBf <> intSyokuhinKodu Or _
                    strEdaBf <> strEda Or _
                    blnKozukeFlgBf <> blnKozukeFlg Or _
                    decNaiyouRyou <> decNaiyouRyou_wk Or _
                    intTaniBf <> intTani Then

                    ' The previous food is flushed before its price buffers are cleared and before
                    ' the composition-level output below. This way the last food of a composition
                    ' reaches the list printed for it.
                    If blnFirst = False Then
                        subAddListPrintInfo_Jsk(decTtlKingaku, decTtlTax, srtPIBf)
                    End If
                    blnFirst = False

                    ' subClearBuf(False) drops only the price buffers, and srtPIBf then takes the
                    ' new food's descriptive fields from this row.
                    subClearBuf(False) '単価バッファの初期化
                    srtPIBf = fncCreateOutputData(dtRow)

                End If

                '食品種別のはじめと最後
                If intSyokuhinShu <> intSyokuShuBf Then
                    ' A composition change is always a key change too, so by here the previous
                    ' food is already in pri_ListPrintInfo.
                    If intSyokuShuBf <> -1 Then
                        '最終計やTaxの出力・改ページ
                        subOutputData_Jsk(decTtlKingaku, decTtlTax)
                        subNewPage("Sheet1")
                    End If

                    subHeadItemSet(dtRow("食品構成名称").ToString)

                    'バッファのクリア
                    subClearBuf(True)

                    '印刷開始行
                    pro_intRowCnt = fncGetRowStart()

                    '金額計の初期化
                    decTtlKingaku = 0
                    ' Totals restart for each composition page; subOutputData_Jsk adds into them
                    ' as it prints.
                    ReDim decTtlTax(2)

                    '食品種別変わり時の処理
                    intSyokuShuBf = intSyokuhinShu
                End If


                ' Runs after any clearing above, so this row's price and amounts land in the new
                ' food's buffers.
                Call subSetTankaInfo_Jsk(dtRow)

                ' The composition code is not stored here; intSyokuShuBf only changes inside the
                ' composition block.
                intSyuGunBf = intSyokuhinGun
                intSyuKoudBf = intSyokuhinKodu
                strEdaBf = strEda
                blnKozukeFlgBf = blnKozukeFlg
                decNaiyouRyou = decNaiyouRyou_wk
                intTaniBf = intTani

                ' A False return exits without flushing or printing the current food and page.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            'ループでは最終行が出力されないため
            subAddListPrintInfo_Jsk(decTtlKingaku, decTtlTax, srtPIBf)

            'ループの時と違い、ここでは最後に金額計を計算している
            subOutputData_Jsk(decTtlKingaku, decTtlTax)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '実績用：単価、純使用量、使用量をバッファに追加
    Private Sub subSetTankaInfo_Jsk(ByVal prm_dtRow As DataRow)
        ' Adds one row's usage and pure usage into the buffers under its unit price. Kozuke rows
        ' use the delivery price as it is. Other rows convert it with fncGetShiyouRyouTanka from
        ' the usage conversion, the delivery price and the delivery conversion, with 2.
        Try
            Dim blnKozukeFlg As Boolean

            Dim decTanka_wk As Decimal
            Dim decShiyouRyou_wk As Decimal
            Dim intTani As Integer
            Dim decJShiyouRyou_wk As Decimal


            blnKozukeFlg = Boolean.Parse(CStr(prm_dtRow("個付フラグ")))
            decTanka_wk = Decimal.Parse(CStr(prm_dtRow("納品単価"))) '納品単価から単価の計算開始
            If blnKozukeFlg = False Then
                decTanka_wk = pro_clsPrintFunc.fncGetShiyouRyouTanka( _
                                                Decimal.Parse(CStr(prm_dtRow("使用量換算"))), _
                                                Decimal.Parse(CStr(prm_dtRow("納品単価"))), _
                                                Decimal.Parse(CStr(prm_dtRow("納品量換算"))), _
                                                2)
            End If

            intTani = Integer.Parse(CStr(prm_dtRow("使用量単位")))
            decShiyouRyou_wk = Decimal.Parse(CStr(prm_dtRow("使用量")))
            decJShiyouRyou_wk = decShiyouRyou_wk
            ' Applies the same pure-usage rule as fncCreateOutputData, but on the per-row columns.
            If blnKozukeFlg = False And intTani = 1 Then
                decJShiyouRyou_wk = Decimal.Parse(CStr(prm_dtRow("純使用量")))
            End If

            'バッファーに登録（ない場合）
            If pri_JShiyouRyou.ContainsKey(decTanka_wk) = False Then

                '単価の配列に追加
                Dim decListLen As Integer
                ' A new price grows pri_ListTanka by one: ReDim Preserve to the old length n gives
                ' indexes 0 to n, and the price goes into slot n. After Erase the array is
                ' Nothing, so its length is taken as 0.
                If IsNothing(pri_ListTanka) = True Then
                    decListLen = 0
                Else
                    decListLen = pri_ListTanka.Length
                End If
                ReDim Preserve pri_ListTanka(decListLen)

                pri_ListTanka(decListLen) = decTanka_wk

                '純使用量のバッファーに追加
                pri_JShiyouRyou.Add(decTanka_wk, decJShiyouRyou_wk)
                '使用量のバッファーに追加
                pri_ShiyouRyou.Add(decTanka_wk, decShiyouRyou_wk)

                '純使用量バッファーに登録している場合
            Else
                ' A repeated price adds into both sums. For example, rows at price 12.5 with usage
                ' 3 and 2, then price 10 with usage 4, leave pri_ListTanka as [12.5, 10] and usage
                ' sums of 5 for 12.5 and 4 for 10.
                Dim decAdd As Decimal

                '純使用量
                decAdd = Decimal.Parse(CStr(pri_JShiyouRyou(decTanka_wk)))
                decAdd += decJShiyouRyou_wk
                pri_JShiyouRyou(decTanka_wk) = decAdd

                '使用量
                decAdd = Decimal.Parse(CStr(pri_ShiyouRyou(decTanka_wk)))
                decAdd += decShiyouRyou_wk
                pri_ShiyouRyou(decTanka_wk) = decAdd

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '商品情報をリストにセット
    Private Sub subAddListPrintInfo_Jsk(ByRef prm_decTtlKingaku As Decimal, ByRef prm_decTtlTax() As Decimal, _
                                            ByVal prm_srtPrintInfo As srtPrintInfo)
        ' Turns the buffered prices of one food into lines. Prices are sorted ascending, and each
        ' gets a copy of the food's srtPrintInfo with that price and its summed usages. Continuing
        ' the example, lines at 10 and then 12.5 are appended.
        Try
            Array.Sort(pri_ListTanka)

            For i = 0 To pri_ListTanka.Length - 1
                Dim srtPri As New srtPrintInfo
                ' srtPrintInfo is a structure, so assignment copies it and each appended line is
                ' independent of the others.
                srtPri = prm_srtPrintInfo
                srtPri.decTanka = pri_ListTanka(i)
                srtPri.decJShiyouRyou = Decimal.Parse(CStr(pri_JShiyouRyou(srtPri.decTanka)))
                srtPri.decShiyouRyou = Decimal.Parse(CStr(pri_ShiyouRyou(srtPri.decTanka)))

                pri_ListPrintInfo.Add(srtPri)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '実績のデータをリストからセット
    Private Sub subOutputData_Jsk(ByRef prm_decTtlKingaku As Decimal, ByRef prm_decTtlTax() As Decimal)
        ' Prints the collected lines of one composition code. The page is sized for the line count
        ' plus 3 or 4 summary rows, and each line is written by subOutputData, which accumulates
        ' the ByRef totals. The summary rows follow the last line.
        Try
            Dim intRowCnt As Integer = pri_ListPrintInfo.Count + _
                                        IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 3, 4)

            'ページ編集(出力する件数で編集)
            Call subPageFormat(intRowCnt)


            'データを表示
            Dim srtPrintInfo As srtPrintInfo

            For Each srtPrintInfo In pri_ListPrintInfo
                subOutputData(prm_decTtlKingaku, prm_decTtlTax, srtPrintInfo)
                pro_intRowCnt += 1
            Next

            'TaxやTTL表示
            subOutputDataTtl(prm_decTtlKingaku, prm_decTtlTax)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Class
