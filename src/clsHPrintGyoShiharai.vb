' Prints a payment list for one facility group and delivery date range, with one page per delivery
' supplier, and splits each line amount across five resident-category columns. subSetCondition
' stores the filter that fncOvrGetDataTable turns into a query. fncOvrInitBefore loads the
' category names and the tax-rate match flag that later steps read, so it has to run before them.
' subOvrDataSet gets each supplier's last row from fncMeisaiCount, widens the page with
' subPageFormat, then writes details through subOutputData and closes dates and suppliers with
' subOutputSubTotal and subOutputTotal, carrying money in srtPrintShiharaiInfo.
Imports AdvanceSoftware.VBReport7

''' <summary>
''' Fills the override hooks of clsBasePrint. pri_TaxRateMatchFlg chooses the shape of every
''' subtotal and total block: three rows when a single combined rate is used, or five rows when
''' tax_rate(1) and tax_rate(2) appear separately.
''' </summary>
Public Class clsHPrintGyoShiharai
    Inherits clsBasePrint
    ''=========================================================================================
    '''　<summary>
    '''データ区分
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Enum c_data_kbn As Integer
        head = 1
    End Enum
    ''' <summary>
    ''' Header column numbers used by subOvrHeadItemSet. shisetsu, nouhin_date and gyousya all use
    ''' column 1 because they are written on separate rows 2, 3 and 4.
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 7
        shisetsu = 1
        nouhin_date = 1
        gyousya = 1
        print_date = 15
        ouin = 11
    End Enum
    ''' <summary>
    ''' Page template limits. row_start_item is the first detail row, fixed in fncOvrInitBefore.
    ''' subPageFormat compares row_max with the last row counted by fncMeisaiCount. col_max is the
    ''' right edge of the ruled lines in the subtotal and total blocks, and row_max_m goes to
    ''' subNewPageLine.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        row_start_header_m = 1
        col_start_header_m = 8
        row_start_item = 8
        row_max = 47
        row_max_m = 40
        col_max = 15
    End Enum
    ''' <summary>
    ''' Detail columns. subOutputData writes the ※ mark in column 3. The five category amount
    ''' columns are 9 to 12 and 14, so column 13 holds no category amount.
    ''' </summary>
    Private Enum c_list_col As Integer
        nouhin_date = 1
        shokuhin_nm = 2
        naiyou_ryou = 4
        nouhin_ryou = 5
        nouhin_tani = 6
        tanka = 7
        goukei = 8
        nyusyosha1 = 9
        nyusyosha2 = 10
        nyusyosha3 = 11
        nyusyosha4 = 12
        nyusyosha5 = 14
    End Enum
    ''' <summary>
    ''' Selects the layout in fncConvDateFormat: kikan for the date range in the header and
    ''' NouhinDate for the date column of detail rows.
    ''' </summary>
    Protected Enum pro_DateFormat As Integer
        kikan
        NouhinDate
    End Enum
    ''' <summary>
    ''' Helper object created in the constructor around this report instance.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
#Region "パラメータ用構造体"
    ''=========================================================================================
    '''　<summary>
    '''SQL文条件項目(条件設定用)
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Structure srtCdtn
        '----------------------------------------------------------------
        '   名称      設備
        '----------------------------------------------------------------
        Dim srtShisetsu As CdtnSub_No
        '----------------------------------------------------------------
        '   名称      納品日(範囲指定)
        '----------------------------------------------------------------
        Dim srtDate As CdtnSub_RangeDt
        '----------------------------------------------------------------
        '   名称      業者
        '----------------------------------------------------------------
        Dim srtGyousha As CdtnSub_No
    End Structure
#End Region
    ''' <summary>
    ''' Passes the form to clsBasePrint, then builds pro_clsHPrintFunc with Me as its argument.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        'ヘルプライブラリ準備
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
    ''' <summary>
    ''' Number of resident-category columns. subOvrDataSet passes this value minus one to
    ''' srtPrintShiharaiInfo, so each accumulator has category indexes 0 to 4, which matches the
    ''' fixed loops 0 To 4 used elsewhere.
    ''' </summary>
    Dim pri_NyusyoshaColumn As Integer = 5
    ''' <summary>
    ''' Set once in fncOvrInitBefore. fncMeisaiCount, subOutputSubTotal and subOutputTotal all
    ''' branch on it, and they must agree, or the rows counted ahead of time will differ from the
    ''' rows actually written.
    ''' </summary>
    Private pri_TaxRateMatchFlg As Boolean

    ''' <summary>
    ''' Filter set by subSetCondition. fncOvrGetDataTable reads it to build the query and
    ''' subOvrHeadItemSet reads it for the header text.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Resident-category names in the order the master query returns them. Indexes 0 to 4 map to
    ''' the captions for nyusyosha1 through nyusyosha5.
    ''' </summary>
    Private pri_htNyusyoshaName As New ArrayList

    
    ''=========================================================================================
    ''' <summary>
    ''' 条件設定
    ''' </summary>
    ''' <remarks></remarks>
    ''=========================================================================================
    Public Sub subSetCondition(ByVal prm_intHacchuuGrpNo As Integer, _
                               ByVal prm_strHacchuuGrpNm As String, _
                               ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String, _
                               ByVal prm_intGyoushaNo As Integer)

        With pro_srtCdtn
            .srtShisetsu.intNo = prm_intHacchuuGrpNo
            .srtShisetsu.strNm = prm_strHacchuuGrpNm
            ' Dates are expected as eight-character yyyymmdd text. fncConvDateFormat slices them
            ' by position, and fncOvrGetDataTable compares them as strings.
            .srtDate.strS = prm_strDateS
            .srtDate.strE = prm_strDateE
            ' Rules for the supplier number: a positive value selects that one supplier, 0 selects
            ' every supplier with a nonzero code, and -1 selects only code 0. fncOvrGetDataTable
            ' applies these rules.
            .srtGyousha.intNo = prm_intGyoushaNo
        End With
    End Sub

    ''=========================================================================================
    '''　<summary>
    '''初期処理前
    '''</summary>
    '''<remarks></remarks>
    '''<returns>初期こうりOK=true</returns>
    '''=========================================================================================
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Dim idx As Integer
        ' Prepares state that later hooks read: it fixes the first detail row, fills
        ' pri_htNyusyoshaName and sets pri_TaxRateMatchFlg. It returns True when it finishes;
        ' failures leave through the Catch blocks instead of a False result.
        Try
            '印刷行固定
            Call subSetRowStart(CInt(c_list.row_start_item))

            '入所者区分マスタ情報の取得(固定列数ヘッダー作成用)
            Using DtTmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_nyusyosya, , , , , , clsEnum.e_db_kind.p_main)
                With DtTmp
                    For idx = 0 To .Rows.Count - 1
                        Dim dr As DataRow
                        dr = .Rows(idx)
                        pri_htNyusyoshaName.Add(dr("入所者区分名").ToString)
                        dr = Nothing
                    Next
                End With
            End Using

            ' subSetRowStart and this flag must be in place before fncMeisaiCount runs, because
            ' its row arithmetic depends on both.
            pri_TaxRateMatchFlg = pro_clsCom.fncTaxRateMatchChk(pro_sys_inf)

            Return True

        Catch ex As clsShard.ThrowException
            ' Error pattern used by every method here. A ThrowException raised further down gets
            ' this class and method name appended through subAddKeiro and is rethrown unchanged.
            ' Any other exception is wrapped in a new ThrowException that keeps the original
            ' exception.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''=========================================================================================
    '''　<summary>
    '''データ取得 【オーバーライド】
    '''</summary>
    '''<returns>取得データ</returns>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim Table As String, Joken As String, SqlOrder As String
        Try
            ' Builds the WHERE text for the p_Print112_yti query. Table holds only the table name
            ' used to qualify columns; it is not passed as the query's source.
            Table = "T_献立予定食品"

            '条件作成
            Joken = ""
            SqlOrder = ""

            ' The group number is an Integer, so it is inserted without quotes.
            Joken &= String.Format(" MS.発注グループ番号 = {0} ", pro_srtCdtn.srtShisetsu.intNo)
            ' Dates are inserted as quoted strings, with every single quote doubled so the literal
            ' stays well formed. BETWEEN includes both ends, so a range that starts and ends on
            ' the same day returns that one day.
            Joken &= String.Format(" AND {0}.納品日 BETWEEN '{1}' AND '{2}' ", Table, pro_srtCdtn.srtDate.strS.Replace("'", "''"), pro_srtCdtn.srtDate.strE.Replace("'", "''"))

            ' A positive supplier number filters to that code. Zero keeps rows with a nonzero
            ' code, and -1 keeps only code 0. Any other negative value adds no supplier clause at
            ' all.
            If pro_srtCdtn.srtGyousha.intNo > 0 Then
                Joken &= String.Format(" AND {0}.納品業者コード = {1} ", Table, pro_srtCdtn.srtGyousha.intNo)
            Else
                If pro_srtCdtn.srtGyousha.intNo = 0 Then
                    Joken &= String.Format(" AND {0}.納品業者コード <> 0 ", Table)
                End If
                If pro_srtCdtn.srtGyousha.intNo = -1 Then
                    Joken &= String.Format(" AND {0}.納品業者コード = 0 ", Table)
                End If
            End If

            ' Row order matters downstream. subOvrDataSet and fncMeisaiCount start a new page
            ' whenever the supplier code changes and a new subtotal whenever the date changes, so
            ' rows must arrive grouped by supplier and then by date.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print112_yti, , Joken, , , , clsEnum.e_db_kind.p_main)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''=========================================================================================
    '''　<summary>
    '''ヘッダー項目設定 【オーバーライド】
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Overrides Sub subOvrHeadItemSet()
        Dim int_Row As Integer
        Dim intNo As Integer
        ' Fills the fixed header. Row 1 gets the title and the seal area, row 2 the facility, row
        ' 3 the date range, row 4 the supplier and print date, and row 6 the category captions.
        Try
            '行・カラム番号初期化
            int_Row = 0
            int_Row = 1 'initial row
            'タイトル設定
            subHeadItemSetTitle(CInt(c_header_col.title), int_Row, "")

            subHeadItemSetOuin_S(c_header_col.ouin, int_Row, 37, 0)
            int_Row += 1
            '設備セット
            subHeadItemSetItem(CInt(c_header_col.shisetsu), int_Row, pro_srtCdtn.srtShisetsu.strNm)
            int_Row += 1
            '納品日セット
            subHeadItemSetItem(CInt(c_header_col.nouhin_date), int_Row, fncConvDateFormat(pro_DateFormat.kikan, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE), False)
            int_Row += 1
            '業者名セット
            subHeadItemSetItem(CInt(c_header_col.gyousya), int_Row, pro_srtCdtn.srtGyousha.strNm)
            subHeadItemSetPrintDate(CInt(c_header_col.print_date), int_Row)
            ' Skips row 5, so the category captions land on row 6.
            int_Row += 2

            '入所者区分によって金額の列が異なる
            For intLoopCnt As Integer = 0 To pri_htNyusyoshaName.Count - 1
                Select Case intLoopCnt
                    Case 0
                        subHeadItemSetItem(CInt(c_list_col.nyusyosha1), int_Row, pri_htNyusyoshaName(intLoopCnt).ToString & " 金額")
                    Case 1
                        subHeadItemSetItem(CInt(c_list_col.nyusyosha2), int_Row, pri_htNyusyoshaName(intLoopCnt).ToString & " 金額")
                    Case 2
                        subHeadItemSetItem(CInt(c_list_col.nyusyosha3), int_Row, pri_htNyusyoshaName(intLoopCnt).ToString & " 金額")
                    Case 3
                        subHeadItemSetItem(CInt(c_list_col.nyusyosha4), int_Row, pri_htNyusyoshaName(intLoopCnt).ToString & " 金額")
                    Case 4
                        subHeadItemSetItem(CInt(c_list_col.nyusyosha5), int_Row, pri_htNyusyoshaName(intLoopCnt).ToString & " 金額")
                End Select

            Next


            '食品備考をセット
            intNo = 48
            If pro_sys_inf.keigen_tax Or pro_sys_inf.keigen_tax2 Then
                subHeadItemSetItem(1, intNo, pro_conKeigenComment)

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''=========================================================================================
    '''　<summary>
    '''期間の日付の区分を設定
    '''</summary>
    ''' <param name="prm_Date1">[IN]検索開始日 代入値は yyyymmdd ※区分が期間以外はこの日付を使用する</param>
    ''' <param name="prm_Date2">[IN]検索終了日 代入値は yyyymmdd</param>
    ''' <param name="prm_FormatKbn">[IN]フォーマット区分</param>
    '''<remarks>日付の区分は区分設定確認</remarks>
    '''=========================================================================================
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat, ByVal prm_Date1 As String, Optional ByVal prm_Date2 As String = "") As String
        Try
            ' Slices yyyymmdd text by position. Integer.Parse drops leading zeros, so a month of
            ' "03" prints as 3. Any other prm_FormatKbn value returns an empty string.
            Dim strDate As String = ""

            Select Case prm_FormatKbn
                Case pro_DateFormat.NouhinDate
                    ' NouhinDate layout: month and day joined by "/", followed by the weekday text
                    ' from fncGetYoubiName in kakko style. Substring(6) takes everything after
                    ' position 6, so the input must be exactly eight characters for the day to
                    ' parse.
                    strDate = String.Format("{0}/{1}{2}", Integer.Parse(prm_Date1.Substring(4, 2)), Integer.Parse(prm_Date1.Substring(6)), pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.kakko))
                Case pro_DateFormat.kikan
                    ' kikan layout: the start and end dates are each written as year, month and
                    ' day with 年月日 markers, joined by ～. prm_Date2 must be supplied for this
                    ' layout; with its empty default, Substring throws and the error is wrapped
                    ' below.
                    strDate = String.Format("{0}年 {1}月 {2}日 ～　{3}年 {4}月 {5}日", prm_Date1.Substring(0, 4), Integer.Parse(prm_Date1.Substring(4, 2)), Integer.Parse(prm_Date1.Substring(6, 2)), prm_Date2.Substring(0, 4), Integer.Parse(prm_Date2.Substring(4, 2)), Integer.Parse(prm_Date2.Substring(6, 2)))
            End Select

            Return strDate
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''=========================================================================================
    '''　<summary>
    '''出力行数が1ページの行数を超える場合は超過分の行をコピーして挿入する
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Sub subPageFormat(ByRef prm_RowCntUp As Long)
        Dim i As Long
        Try
            ' prm_RowCntUp is the last row number fncMeisaiCount predicts for one supplier. When
            ' it exceeds row_max (47), one copied row is inserted per extra row, always just below
            ' the start row. For example, 50 runs the loop for 48, 49 and 50, giving three
            ' insertions; 47 or less inserts none.
            If prm_RowCntUp > CLng(c_list.row_max) Then
                For i = CLng(c_list.row_max + 1) To prm_RowCntUp
                    Call subRowInsertCopied(fncGetRowStart + 1, fncGetRowStart + 2)
                Next
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''=========================================================================================
    '''　<summary>
    '''データセット 【オーバーライド】
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            ' Tracks the current supplier in cntHead, which is -1 before the first row, and the
            ' current delivery date. MeisaiCnt is the sheet row for the next output; each detail
            ' row advances it, and so do the ByRef subtotal and total writers.
            Dim cntHead As Integer = -1
            Dim gyousya As String = ""
            Dim nouhin_date As String = ""
            Dim blnFalg As Boolean = False
            Dim shou2_up_cnt As New ArrayList   '業者ごとの出力行数
            Dim MeisaiCnt As Integer = 0
            Dim PageCnt As Long = 0
            Dim ArrCnt As Integer = 0

            ' srtSubTotal collects one delivery date and srtTotal one supplier. subOutputSubTotal
            ' folds the first into the second.
            Dim srtSubTotal As srtPrintShiharaiInfo = New srtPrintShiharaiInfo(pri_NyusyoshaColumn - 1)
            Dim srtTotal As srtPrintShiharaiInfo = New srtPrintShiharaiInfo(pri_NyusyoshaColumn - 1)


            Dim dblStandard As Decimal = 0

            ' Returns one entry per supplier in row order. PageCnt indexes this list and advances
            ' on the same supplier-change test, so entry n belongs to page n.
            shou2_up_cnt = fncMeisaiCount(prm_dt)

            ' Widens the first page before any detail is written.
            Call subPageFormat(shou2_up_cnt.Item(PageCnt))

            MeisaiCnt = fncGetRowStart()
            'データセット
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow
                Dim Gyousya2 As String
                Dim nouhin_date2 As String

                dr = prm_dt.Rows(i)
                Gyousya2 = CStr(Integer.Parse(dr("納品業者コード")))
                nouhin_date2 = dr("納品日").ToString


                ' After the first row, a change of supplier closes the open date subtotal and the
                ' supplier total, finishes the page, opens a new one and widens it from the next
                ' entry. The first row skips this because cntHead is still -1.
                If Gyousya2 <> cntHead Then
                    If cntHead <> -1 Then
                        Call subOutputSubTotal(srtSubTotal, srtTotal, MeisaiCnt)
                        subOutputTotal(srtTotal, MeisaiCnt, gyousya)

                        PageCnt += 1
                        ' The fourth argument is the number of rows used on the page counted from
                        ' row_start_item. For example, MeisaiCnt 28 gives 28 - 8 = 20.
                        subNewPageLine(7, CInt(c_list.col_max), CInt(c_list.row_max_m), MeisaiCnt - (CInt(c_list.row_start_item)), , False)
                        ' Opens the next page on Sheet1 before subPageFormat widens it.
                        subNewPage("Sheet1")

                        Call subPageFormat(shou2_up_cnt.Item(PageCnt))

                        ' Clearing nouhin_date stops the date test below from writing an extra
                        ' subtotal for the new supplier's first row. Setting blnFalg to False
                        ' makes that row print its date.
                        cntHead = -1
                        nouhin_date = ""
                        MeisaiCnt = fncGetRowStart()
                        blnFalg = False

                        ' Fresh accumulators, so the new page starts from zero.
                        srtSubTotal = New srtPrintShiharaiInfo(pri_NyusyoshaColumn - 1)
                        srtTotal = New srtPrintShiharaiInfo(pri_NyusyoshaColumn - 1)
                    End If
                End If


                ' A date change within the same supplier closes the previous date's block, which
                ' also moves MeisaiCnt past it, and starts a new date subtotal. The first date on
                ' a page has an empty nouhin_date and writes no subtotal.
                If nouhin_date2 <> nouhin_date Then
                    If nouhin_date <> "" Then
                        Call subOutputSubTotal(srtSubTotal, srtTotal, MeisaiCnt)

                        blnFalg = False
                        srtSubTotal = New srtPrintShiharaiInfo(pri_NyusyoshaColumn - 1)
                    End If
                End If

                ' blnFalg is passed ByRef. subOutputData prints the date only when the flag is
                ' False and then sets it True, so only the first row of each date shows the date.
                Call subOutputData(dr, blnFalg, MeisaiCnt, srtSubTotal)

                nouhin_date = nouhin_date2
                cntHead = CInt(Gyousya2)
                gyousya = dr("業者名").ToString
                ' Moves to the next detail row. The subtotal and total writers add a further 3 or
                ' 5 rows.
                MeisaiCnt += 1

                ' If fncPrgrsBarCountUp returns False, the sub exits at once and the last date
                ' subtotal and supplier total are never written.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next
            ' Closes the last date and the last supplier the same way. With an empty table these
            ' calls still run, writing zero-filled blocks at the start row with an empty supplier
            ' name.
            Call subOutputSubTotal(srtSubTotal, srtTotal, MeisaiCnt)
            Call subOutputTotal(srtTotal, MeisaiCnt, gyousya)
            ' Ends the last page. No subNewPage follows because no supplier remains.
            Call subNewPageLine(7, CInt(c_list.col_max), CInt(c_list.row_max_m), MeisaiCnt - (CInt(c_list.row_start_item)), , False)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''=========================================================================================
    '''　<summary>
    '''指定した期間内のページ数を計算する（指定した区分分類をリストに入れている）
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Function fncMeisaiCount(ByVal prm_dtCnt As DataTable) As ArrayList

        Dim MeisaiCnt As New ArrayList
        Dim gyoushaCd As Integer = -1
        Dim row_up_cnt As Long
        Dim Nouhinbi As String = ""

        row_up_cnt = 1

        Dim dr As DataRow

        Try
            ' Predicts, for each supplier, the last sheet row subOvrDataSet will write. It starts
            ' from the start row, adds one per detail row, adds a subtotal block of 3 or 5 rows
            ' for each date change, and adds 5 or 9 at the supplier's end. Example with start row
            ' 8, match flag on, and two dates holding two rows and one row: 8+1+1+3+1+5 = 19. That
            ' matches details on rows 8-9, subtotal 10-12, detail 13, subtotal 14-16 and total
            ' 17-19.
            row_up_cnt = fncGetRowStart()

            With prm_dtCnt
                For i As Integer = 0 To prm_dtCnt.Rows.Count - 1
                    dr = prm_dtCnt.Rows(i)


                    ' A supplier change closes the previous supplier: its closing rows are added,
                    ' the figure is stored, and counting restarts from the start row. A gyoushaCd
                    ' of -1 means no supplier has been seen yet.
                    If gyoushaCd <> Integer.Parse(dr("納品業者コード")) Then
                        'データセット開始フラグ
                        If gyoushaCd <> -1 Then
                            ' 5 = 3 + 3 - 1 and 9 = 5 + 5 - 1. These cover the final subtotal
                            ' block plus the total block, minus one because the stored value is
                            ' the number of the last row written, not a count of rows.
                            row_up_cnt += IIf(pri_TaxRateMatchFlg, 5, 9)
                            MeisaiCnt.Add(row_up_cnt)


                            row_up_cnt = fncGetRowStart()
                            ' Clearing the date keeps the new supplier's first row from counting a
                            ' subtotal block, matching what subOvrDataSet does.
                            Nouhinbi = ""
                        End If
                    End If

                    ' Subtotal rows are counted only between two dates, never before a supplier's
                    ' first date.
                    If Nouhinbi <> dr("納品日").ToString Then
                        If Nouhinbi <> "" Then
                            '小計欄の行数を加算

                            row_up_cnt += IIf(pri_TaxRateMatchFlg, 3, 5)

                        End If
                    End If

                    'データセット
                    row_up_cnt += 1
                    gyoushaCd = Integer.Parse(dr("納品業者コード"))
                    Nouhinbi = dr("納品日").ToString
                Next

                '最後の業者の行数と合計欄をMEISAICNTに追加
                row_up_cnt += IIf(pri_TaxRateMatchFlg, 5, 9)
                MeisaiCnt.Add(row_up_cnt)
            End With
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

        Return MeisaiCnt
    End Function
    ''=========================================================================================
    '''　<summary>
    '''データ出力
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Sub subOutputData(ByVal prm_dr As DataRow, ByRef prm_blnFalg As Boolean, ByVal prm_intMeisaiCnt As Integer, _
                                ByRef prm_srtSubTotal As srtPrintShiharaiInfo)

        Dim dstr As String = ""
        Dim dblStandard As Double = 0
        Dim int_Col As Integer = 0

        Dim decNyuryou As New Decimal   '納品量
        Dim decTanka As New Decimal     '納品単価
        Dim decGoukei As New Decimal   '金額
        Dim decKatsu_Ryou As New Decimal    'かつ量
        Dim dblSuuryou As Double = 0
        ' Writes one detail row at prm_intMeisaiCnt and adds its per-category amounts into
        ' prm_srtSubTotal. The caller advances the row afterwards.
        Try
            '納品日出力
            If prm_blnFalg = False Then
                int_Col = CInt(c_list_col.nouhin_date)
                dstr = fncConvDateFormat(pro_DateFormat.NouhinDate, prm_dr("納品日").ToString)
                Call subDataItemSet(int_Col, prm_intMeisaiCnt, dstr)
                prm_blnFalg = True
            End If
            '食品名
            int_Col = CInt(c_list_col.shokuhin_nm)
            dstr = prm_dr("食品名").ToString
            Call subDataItemSet(int_Col, prm_intMeisaiCnt, dstr)

            '消費税率区分に合わせて価格欄に(※)を記載
            int_Col = CInt(c_list_col.shokuhin_nm + 1)
            ' Column 3 gets ※ for taxable rows whose rate class is tax1 while keigen_tax is on, or
            ' tax2 while keigen_tax2 is on. hika_tax rows never get the mark.
            If prm_dr("課税区分") <> clsEnum.e_tax_kbn.hika_tax Then
                If ((pro_sys_inf.keigen_tax = True And prm_dr("消費税率区分") = clsEnum.e_tax_rate_kbn.tax1) Or (pro_sys_inf.keigen_tax2 = True And prm_dr("消費税率区分") = clsEnum.e_tax_rate_kbn.tax2)) Then
                    Call subDataItemSet(int_Col, prm_intMeisaiCnt, "※")
                End If
            End If

            '納品単位
            If Integer.Parse(prm_dr("納品量単位")) > 1 Then
                int_Col = CInt(c_list_col.naiyou_ryou)
                dblStandard = Double.Parse(prm_dr("納品量換算"))

                Call subDataItemSet(int_Col, prm_intMeisaiCnt, dblStandard)
            End If

            '納品量
            int_Col = CInt(c_list_col.nouhin_ryou)
            ' Delivered quantity is the sum of the five quantity columns. For example, 1 + 2 + 0 +
            ' 0 + 0 gives 3.
            dblSuuryou = Double.Parse(prm_dr("納品量")) + Double.Parse(prm_dr("納品量2")) + Double.Parse(prm_dr("納品量3")) + Double.Parse(prm_dr("納品量4")) + Double.Parse(prm_dr("納品量5"))

            Call subDataItemSet(int_Col, prm_intMeisaiCnt, dblSuuryou)

            '納品量単位名
            int_Col = CInt(c_list_col.nouhin_tani)
            dstr = prm_dr("納品量単位名").ToString
            Call subDataItemSet(int_Col, prm_intMeisaiCnt, dstr)

            ''納品単価
            int_Col = CInt(c_list_col.tanka)
            dblStandard = Double.Parse(prm_dr("納品単価"))
            subDataItemSet(int_Col, prm_intMeisaiCnt, dblStandard)
            decTanka = dblStandard

            '小計
            decGoukei = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, dblSuuryou * prm_dr("納品単価"))

            Dim dblNyuryou(4) As Decimal

            dblNyuryou(0) = prm_dr("納品量")
            dblNyuryou(1) = prm_dr("納品量2")
            dblNyuryou(2) = prm_dr("納品量3")
            dblNyuryou(3) = prm_dr("納品量4")
            dblNyuryou(4) = prm_dr("納品量5")

            ' fncGetHiritu receives the five quantities and returns tab-separated text.
            ' fncGetHirituSuryo takes that text and the line amount, and the loop below reads
            ' entries 0 to 4 of its result as the category amounts.
            Dim strHiritsu() As String = pro_clsCom.fncGetHiritu(0, dblNyuryou).Split(vbTab)

            Dim dblPrice() As Decimal = pro_clsCom.fncGetHirituSuryo(decGoukei, strHiritsu, True)
            Dim int_NyusyoshaColumn() As Integer = {c_list_col.nyusyosha1, c_list_col.nyusyosha2, c_list_col.nyusyosha3, c_list_col.nyusyosha4, c_list_col.nyusyosha5}

            Dim intTaxKbn As Integer = Integer.Parse(prm_dr("課税区分"))
            Dim intTaxRateKbn As Integer = Integer.Parse(prm_dr("消費税率区分"))
            ' For each category, the amount is printed and added to the subtotal cell for this
            ' row's tax rate class. The rate class is the first index, from 0 to 2, but
            ' subOutputSubTotal reads back only classes 1 and 2.
            For intnum As Integer = 0 To 4

                int_Col = int_NyusyoshaColumn(intnum)
                subDataItemSet(int_Col, prm_intMeisaiCnt, Convert.ToDouble(dblPrice(intnum)))

                '消費税区分に合わせて小計(税込)と小計(税抜き)に金額を加算
                prm_srtSubTotal.decPrice(intTaxRateKbn, intnum) = prm_srtSubTotal.decPrice(intTaxRateKbn, intnum) + dblPrice(intnum)
                ' Only rows whose 課税区分 is soto_tax add to decSotoTax, the base
                ' subOutputSubTotal applies the tax rate to. Every row adds to decPrice.
                If intTaxKbn = clsEnum.e_tax_kbn.soto_tax Then
                    prm_srtSubTotal.decSotoTax(intTaxRateKbn, intnum) = prm_srtSubTotal.decSotoTax(intTaxRateKbn, intnum) + dblPrice(intnum)
                End If

            Next


            int_Col = CInt(c_list_col.goukei)
            ' Column 8 shows decGoukei itself, the amount before the split.
            subDataItemSet(int_Col, prm_intMeisaiCnt, Convert.ToDouble(decGoukei))

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''=========================================================================================
    '''　<summary>
    '''小計部分を出力
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Sub subOutputSubTotal(ByVal prm_subTotal As srtPrintShiharaiInfo, ByRef prm_Total As srtPrintShiharaiInfo, ByRef prm_intMeisaiCnt As Integer)
        Dim int_Col As Integer = 0
        Dim decSetteiritsu As Decimal = 0     '消費税額(端数処理前)
        Dim decSubtotal1 As Decimal = 0     '金額(税率1)
        Dim decSubtotal2 As Decimal = 0     '金額(税率2)
        Dim decShoukei1 As Decimal = 0     '小計(税率1)
        Dim decShoukei2 As Decimal = 0     '小計(税率2)
        Dim decSotoZei1 As Decimal = 0   '外税対象額(税率1)
        Dim decSotoZei2 As Decimal = 0   '外税対象額(税率2)
        Dim decHutanZei1 As Decimal = 0     '算出された不担税額
        Dim decHutanZei2 As Decimal = 0     '算出された不担税額
        Dim decSumShoukei As Decimal = 0    '合計金額
        Dim decSumShoukei2 As Decimal = 0    '合計金額

        Dim str1 As String = "{0}%対象　　小計"
        Dim taxtitle1 As String = String.Format(str1, Int(pro_sys_inf.tax_rate(1)).ToString.PadLeft(2))
        Dim taxtitle2 As String = String.Format(str1, Int(pro_sys_inf.tax_rate(2)).ToString.PadLeft(2))
        ' Writes the block for one delivery date at prm_intMeisaiCnt, adds its figures into
        ' prm_Total and moves prm_intMeisaiCnt past the block. With the match flag the block has
        ' three rows: amount, tax and payment. Without it the block has five: rate-1 amount,
        ' rate-1 tax, rate-2 amount, rate-2 tax and payment.
        Try

            '行タイトル
            int_Col = 2
            ' Draws a ruled line above each block row and below the last one, and right-aligns the
            ' captions in column 2.
            If pri_TaxRateMatchFlg Then
                subDataItemSet(int_Col, prm_intMeisaiCnt, taxtitle1)
                '消費税額
                subDataItemSet(int_Col, prm_intMeisaiCnt + 1, "消費税計")
                '支払小計
                subDataItemSet(int_Col, prm_intMeisaiCnt + 2, "支　払　小　計")

                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 1)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 2)

                subSetLineBottom(1, CInt(c_list.col_max), prm_intMeisaiCnt + 2)

                subCellAlignHzn(int_Col, prm_intMeisaiCnt, int_Col, prm_intMeisaiCnt + 2, clsEnum.e_alm_hzn.right)
            Else
                subDataItemSet(int_Col, prm_intMeisaiCnt, taxtitle1)
                '消費税額
                subDataItemSet(int_Col, prm_intMeisaiCnt + 1, "消費税計")
                '2つ目の税率の小計
                subDataItemSet(int_Col, prm_intMeisaiCnt + 2, taxtitle2)
                '2つ目の税率の消費税額
                subDataItemSet(int_Col, prm_intMeisaiCnt + 3, "消費税計")
                '支払小計
                subDataItemSet(int_Col, prm_intMeisaiCnt + 4, "支　払　小　計")

                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 1)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 2)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 3)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 4)

                subSetLineBottom(1, CInt(c_list.col_max), prm_intMeisaiCnt + 4)

                subCellAlignHzn(int_Col, prm_intMeisaiCnt, int_Col, prm_intMeisaiCnt + 4, clsEnum.e_alm_hzn.right)
            End If


            ' For each category column: with the match flag, both rates are summed onto the first
            ' row; otherwise each rate goes on its own amount row. Tax and payment rows get "-"
            ' because tax is computed only on the totals in column 8.
            For intnum As Integer = 0 To 4
                decSubtotal1 = prm_subTotal.decPrice(1, intnum)

                decSubtotal2 = prm_subTotal.decPrice(2, intnum)

                Select Case intnum
                    Case 0

                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 4, "-")
                        End If
                    Case 1
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 4, "-")
                        End If
                    Case 2
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 4, "-")
                        End If
                    Case 3
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 4, "-")
                        End If
                    Case 4
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 4, "-")
                        End If

                End Select

                '小計額の加算
                decShoukei1 = decShoukei1 + decSubtotal1
                decShoukei2 = decShoukei2 + decSubtotal2

                decSotoZei1 = decSotoZei1 + prm_subTotal.decSotoTax(1, intnum)  '外税対象額（税率1）
                decSotoZei2 = decSotoZei2 + prm_subTotal.decSotoTax(2, intnum)  '外税対象額（税率2）

                prm_Total.decPrice(1, intnum) = prm_Total.decPrice(1, intnum) + decSubtotal1
                prm_Total.decPrice(2, intnum) = prm_Total.decPrice(2, intnum) + decSubtotal2
            Next

            '支払小計1行目の各列に表示
            If pri_TaxRateMatchFlg Then
                ' Column 8 amount rows: with the match flag, one combined sum on the first row;
                ' otherwise rate 1 on the first row and rate 2 on row +2.
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt, Convert.ToDouble(decShoukei1 + decShoukei2))
            Else
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt, Convert.ToDouble(decShoukei1))
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + 2, Convert.ToDouble(decShoukei2))
            End If

            '不担税額
            If pri_TaxRateMatchFlg Then
                ' With the match flag, one tax is computed on both bases at tax_rate(1) and
                ' rounded with fncHasuShori in kirisute mode. For example, bases 1000 and 500 at a
                ' rate of 8 give 120 before rounding.
                decSetteiritsu = (decSotoZei1 + decSotoZei2) * (pro_sys_inf.tax_rate(1) / 100)
                decHutanZei1 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decSetteiritsu)
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + 1, Convert.ToDouble(decHutanZei1))
            Else
                ' With separate rates, each tax is rounded on its own. For example, a base of 1000
                ' at 8 gives 80 on row +1, and a base of 500 at 10 gives 50 on row +3.
                decSetteiritsu = decSotoZei1 * (pro_sys_inf.tax_rate(1) / 100)
                decHutanZei1 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decSetteiritsu)
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + 1, Convert.ToDouble(decHutanZei1))
                decSetteiritsu = decSotoZei2 * (pro_sys_inf.tax_rate(2) / 100)
                decHutanZei2 = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, decSetteiritsu)
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + 3, Convert.ToDouble(decHutanZei2))
            End If

            ' Payment subtotal is both amounts plus both taxes; decHutanZei2 stays 0 under the
            ' match flag. With the separate-rate example and all rows soto_tax: 1000 + 500 + 80 +
            ' 50 = 1630.
            decSumShoukei = decShoukei1 + decShoukei2 + decHutanZei1 + decHutanZei2

            decSumShoukei2 = decSumShoukei

            '合計金額
            subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + IIf(pri_TaxRateMatchFlg, 2, 4), Convert.ToDouble(decSumShoukei2))

            ' The supplier total stores these already rounded taxes, so subOutputTotal adds them
            ' up instead of computing tax again from an overall base.
            prm_Total.decSubTot(1) += decShoukei1
            prm_Total.decSubTot(2) += decShoukei2

            prm_Total.decTaxTot(1) += decHutanZei1
            prm_Total.decTaxTot(2) += decHutanZei2

            ' Moves the caller's row past the block by 3 or 5, the same figures fncMeisaiCount
            ' uses.
            prm_intMeisaiCnt += IIf(pri_TaxRateMatchFlg, 3, 5)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub
    ''=========================================================================================
    '''　<summary>
    '''総計を出力
    '''</summary>
    '''<remarks></remarks>
    '''=========================================================================================
    Protected Sub subOutputTotal(ByVal prm_Total As srtPrintShiharaiInfo, ByRef prm_intMeisaiCnt As Integer, ByVal prm_strGyousyaName As String)
        Dim int_Col As Integer = 0
        Dim decSubtotal1 As Decimal = 0     '金額(税率1)
        Dim decSubtotal2 As Decimal = 0     '金額(税率2)
        Dim decSotoZei1 As Decimal = 0   '小計(税率1)
        Dim decSotoZei2 As Decimal = 0   '小計(税率2)
        Dim decHutanZei1 As Decimal = 0     '算出された不担税額
        Dim decHutanZei2 As Decimal = 0     '算出された不担税額
        Dim decSumShoukei As Decimal = 0    '合計金額

        Dim str1 As String = "{0}%対象　総合計"
        Dim taxtitle1 As String = String.Format(str1, Int(pro_sys_inf.tax_rate(1)).ToString.PadLeft(2))
        Dim taxtitle2 As String = String.Format(str1, Int(pro_sys_inf.tax_rate(2)).ToString.PadLeft(2))

        ' Writes the supplier total block in the same shape as subOutputSubTotal, using the values
        ' accumulated in prm_Total, and puts the supplier name on header row 4.
        Try
            '業者名行
            int_Col = 1
            ' Header row 4, column 1 gets the name from the last row processed for this supplier.
            subDataItemSet(int_Col, 4, prm_strGyousyaName)
            '行タイトル
            int_Col = 2

            If pri_TaxRateMatchFlg Then
                subDataItemSet(int_Col, prm_intMeisaiCnt, taxtitle1)
                '消費税額
                subDataItemSet(int_Col, prm_intMeisaiCnt + 1, "消費税合計")
                '支払総合計
                subDataItemSet(int_Col, prm_intMeisaiCnt + 2, "支　払　総　合　計")

                ' A double line above the first total row sets the total apart from the
                ' single-ruled subtotal blocks above it.
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt, BorderStyle.Double)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 1)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 2)

                subSetLineBottom(1, CInt(c_list.col_max), prm_intMeisaiCnt + 2)

                subCellAlignHzn(int_Col, prm_intMeisaiCnt, int_Col, prm_intMeisaiCnt + 2, clsEnum.e_alm_hzn.right)
            Else
                subDataItemSet(int_Col, prm_intMeisaiCnt, taxtitle1)
                '消費税額
                subDataItemSet(int_Col, prm_intMeisaiCnt + 1, "消費税合計")
                '2つ目の税率の総合計
                subDataItemSet(int_Col, prm_intMeisaiCnt + 2, taxtitle2)
                '2つ目の税率の消費税額
                subDataItemSet(int_Col, prm_intMeisaiCnt + 3, "消費税合計")
                '支払総合計
                subDataItemSet(int_Col, prm_intMeisaiCnt + 4, "支　払　総　合　計")

                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt, BorderStyle.Double)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 1)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 2)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 3)
                subSetLineTop(1, CInt(c_list.col_max), prm_intMeisaiCnt + 4)

                subSetLineBottom(1, CInt(c_list.col_max), prm_intMeisaiCnt + 4)

                subCellAlignHzn(int_Col, prm_intMeisaiCnt, int_Col, prm_intMeisaiCnt + 4, clsEnum.e_alm_hzn.right)
            End If

            ' Category columns show the summed date amounts per rate, laid out like the subtotal
            ' block, with "-" on the tax and payment rows.
            For intnum As Integer = 0 To 4

                decSubtotal1 = prm_Total.decPrice(1, intnum)

                decSubtotal2 = prm_Total.decPrice(2, intnum)

                Select Case intnum
                    Case 0
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha1), prm_intMeisaiCnt + 4, "-")
                        End If
                    Case 1
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha2), prm_intMeisaiCnt + 4, "-")
                        End If
                    Case 2
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha3), prm_intMeisaiCnt + 4, "-")
                        End If
                    Case 3
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha4), prm_intMeisaiCnt + 4, "-")
                        End If
                    Case 4
                        If pri_TaxRateMatchFlg Then
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1 + decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 1, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 2, "-")
                        Else
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt, Convert.ToDouble(decSubtotal1))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 1, "-")

                            '2つ目の税率対象
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 2, Convert.ToDouble(decSubtotal2))
                            '消費税行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 3, "-")

                            '支払小計行の各列に「-」表示
                            subDataItemSet(CInt(c_list_col.nyusyosha5), prm_intMeisaiCnt + 4, "-")
                        End If
                End Select
            Next

            ' decSotoZei1 and decSotoZei2 here take decSubTot, which holds the summed per-rate
            ' amounts from each date block.
            decSotoZei1 = prm_Total.decSubTot(1)

            decSotoZei2 = prm_Total.decSubTot(2)

            '支払小計1行目の各列に表示
            If pri_TaxRateMatchFlg Then
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt, Convert.ToDouble(decSotoZei1 + decSotoZei2))
            Else
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt, Convert.ToDouble(decSotoZei1))
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + 2, Convert.ToDouble(decSotoZei2))
            End If

            '支払小計2行目の各列に表示
            If pri_TaxRateMatchFlg Then
                ' Tax is the sum of the already rounded per-date taxes. Under the match flag both
                ' rates are added into one figure on row +1.
                decHutanZei1 = prm_Total.decTaxTot(1) + prm_Total.decTaxTot(2)
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + 1, Convert.ToDouble(decHutanZei1))
            Else
                decHutanZei1 = prm_Total.decTaxTot(1)
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + 1, Convert.ToDouble(decHutanZei1))
                decHutanZei2 = prm_Total.decTaxTot(2)
                subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + 3, Convert.ToDouble(decHutanZei2))
            End If

            ' Grand payment is the amounts plus the taxes, written on the last row of the block.
            decSumShoukei = decSotoZei1 + decSotoZei2 + decHutanZei1 + decHutanZei2

            '支払小計3行目の各列に表示
            subDataItemSet(CInt(c_list_col.goukei), prm_intMeisaiCnt + IIf(pri_TaxRateMatchFlg, 2, 4), Convert.ToDouble(decSumShoukei))

            ' Advances past the block like subOutputSubTotal. subOvrDataSet then passes the new
            ' row to subNewPageLine.
            prm_intMeisaiCnt += IIf(pri_TaxRateMatchFlg, 3, 5)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Accumulator for one date or one supplier. decPrice and decSotoTax are indexed by tax rate
    ''' class (0 to 2) and category (0 to prm_int). decSubTot and decTaxTot are indexed by rate
    ''' class, and subOutputSubTotal adds only to indexes 1 and 2.
    ''' </summary>
    Protected Structure srtPrintShiharaiInfo
        Public decPrice(,) As Decimal       '金額
        Public decSotoTax(,) As Decimal     '外税対象額
        Public decSubTot() As Decimal       '小計
        Public decTaxTot() As Decimal       '税額


        ''' <summary>
        ''' Build this structure through this constructor, because the default structure value
        ''' leaves every array Nothing. ReDim bounds are upper indexes, so New(4) gives 3 × 5 cells.
        ''' </summary>
        Public Sub New(ByVal prm_int As Integer)
            ReDim decPrice(2, prm_int)
            ReDim decSotoTax(2, prm_int)
            ReDim decSubTot(2)
            ReDim decTaxTot(2)
        End Sub
    End Structure
End Class
