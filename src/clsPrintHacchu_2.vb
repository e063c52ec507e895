''' <summary>
''' Prints a supplier order sheet in which each line is one item and the order quantities of up to
''' five facilities sit side by side in their own columns. fncOvrInitBefore loads the facility list
''' first, which fixes each facility's column position and the size of the per-facility quantity
''' buffer, and subOvrHeadItemSet_List writes those facility names into the header. subOvrDataSet
''' walks the extracted rows in order and starts a new sheet for each supplier. Consecutive rows
''' with the same item key are merged into one buffered line in pri_PrintInfo. subClearOutputInfo,
''' subSetOutputInfo and subOutputData share that buffer in a fixed cycle: clear it, fill it from
''' one or more rows, then write it to the sheet.
''' </summary>
Public Class clsPrintHacchu_2
    Inherits clsPrintHacchu

#Region "定数"
    ''' <summary>
    ''' Page layout limits: meisai_max becomes pro_intRowMax, the number of detail lines per page
    ''' (30), and col_max is passed to subNewPageLine together with the tani column when a page is
    ''' finished.
    ''' </summary>
    Private Enum c_list
        meisai_max = 30
        col_max = 20
    End Enum

    ''' <summary>
    ''' Column positions on the sheet. Several are derived from others, so changing shn_nm or naiyou
    ''' shifts every column computed from them.
    ''' </summary>
    Private Enum c_list_col
        title = 5
        gyosha = 1
        konYM = 5
        school = 12
        eiyosi = 20
        printymd = 20
        ouin = 15
        ''' <summary>
        ''' Resolved detail columns: nouday 1, shn_nm 2, kikaku 4, sanchi 5, naiyou 6, hachu_total
        ''' 7, konday 19, and bikou shares column 20 with eiyosi.
        ''' </summary>
        nouday = c_list_col.gyosha
        konday = c_list_col.school + 7
        shn_nm = c_list_col.gyosha + 1
        kikaku = c_list_col.shn_nm + 2
        naiyou = c_list_col.kikaku + 2
        hachu_total = c_list_col.naiyou + 1
        ''' <summary>
        ''' Refers to hachu_start, declared below, and resolves to 8 (naiyou 6 + 3 - 1). That is the
        ''' same column as hachu_total + 1, where the total's unit name is written.
        ''' </summary>
        tani = c_list_col.hachu_start - 1
        ''' <summary>
        ''' Facility i gets its quantity at 9 + 2*i and its unit name in the next column, so
        ''' facilities 0 to 4 occupy columns 9 to 18.
        ''' </summary>
        hachu_start = c_list_col.naiyou + 3
        hachu_interval = 2
        sanchi = c_list_col.shn_nm + 3
        bikou = c_list_col.eiyosi
    End Enum
#End Region

#Region "構造体定義"
    ''' <summary>
    ''' Buffer for one printed line. Item fields come from the first row of a key group. dblHacchu
    ''' holds one quantity per facility, indexed by the facility's position from pri_ListSstIdx, and
    ''' is filled in as further rows of the same group arrive.
    ''' </summary>
    Private Structure srtPrintInfoLine
        Dim strNouDay As String
        Dim strTime As String
        Dim strKonDay As String
        Dim strShnNm As String
        Dim strKikaku As String
        Dim dblNaiyou As Double
        Dim dblHacchu() As Double
        Dim intTani As Integer
        Dim strTaniNm As String
        Dim strSanchi As String
        Dim strBikou As String
        Dim blnKoFlg As Boolean
        Dim intMarume As Integer
        Dim intKeta As Integer
    End Structure
#End Region

    Private pri_PrintInfo As srtPrintInfoLine
    ''' <summary>
    ''' Facility numbers, short names and the number-to-position map, all filled by subGetSstInfo.
    ''' The arrays are sized to every returned row, but only the first five are filled, so
    ''' pri_ListSstIdx.Count, not the array length, is the number of facilities in use.
    ''' </summary>
    Private pri_ListSstNo() As Integer
    Private pri_ListSstNm() As String
    ''' <summary>
    ''' The key is the facility number as Integer and the value is its 0-based position. That
    ''' position selects both the dblHacchu slot and the printed column.
    ''' </summary>
    Private pri_ListSstIdx As New Hashtable

    '******************************************************************************
    '機能：コンストラクタ
    '引数：prm_form      ：呼び出し元のフォームインスタンス
    '返値：なし
    '備考：
    '******************************************************************************
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' Tells the base class where to print its header items and how many detail lines fit on
        ' one page.
        pro_intCol_title = c_list_col.title
        pro_intCol_gyosha = c_list_col.gyosha
        pro_intCol_date_YM = c_list_col.konYM
        pro_intCol_school = c_list_col.school
        pro_intCol_eiyoshi = c_list_col.eiyosi
        pro_intCol_print_date = c_list_col.printymd
        pro_intCol_ouin = c_list_col.ouin
        pro_intRowMax = c_list.meisai_max
        ' Grouping column handed to the base class for extraction. subSetOutputInfo reads one
        ' facility's quantity from each row and places it by that row's facility number.
        pro_strGroupBy = "T_献立予定食品.施設番号"
    End Sub

    '******************************************************************************
    '機能：ヘッダその他処理
    '引数：
    '返値：なし
    '備考
    '******************************************************************************
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            ' The base header items are written first, and this class only adds the seal boxes at
            ' column 15.
            MyBase.subOvrHeadItemSet()

            'ヘッダーの応印欄作成
            Me.subHeadItemSetOuin(pro_intCol_ouin, 1, 16)

        Catch ex As clsShard.ThrowException
            ' An exception that is already clsShard.ThrowException gets this class and method
            ' appended to its route and is rethrown. Any other exception is wrapped into that type
            ' with the same route, so callers see one exception type. The other methods follow the
            ' same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    '******************************************************************************
    '機能：表頭の施設毎の発注量設定
    '引数：なし
    '返値：なし
    '備考：
    '******************************************************************************
    Protected Overrides Sub subOvrHeadItemSet_List()
        Try
            Dim i As Integer
            Dim col_Sst As Integer

            col_Sst = 0
            ' Loops over the loaded facilities only (at most five), so the header names line up
            ' with the quantity columns that subOutputData uses for the same position.
            For i = 0 To pri_ListSstIdx.Count - 1

                ' Example: the third facility (i = 2) goes to column 9 + 2*2 = 13.
                col_Sst = c_list_col.hachu_start + (i * c_list_col.hachu_interval)
                Me.subHeadItemSetItem(col_Sst, c_list_col.tani, pri_ListSstNm(i), False)

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    '******************************************************************************
    '機能：初期処理
    '引数：なし
    '返値：正常時True， 異常時False
    '備考：
    '******************************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            Dim blnRet As Boolean

            ' Base initialisation runs first, and on failure its False is returned without loading
            ' facilities. The facility list must be loaded before subOvrDataSet runs, because
            ' subClearOutputInfo sizes the quantity buffer and subOutputData chooses columns from
            ' pri_ListSstIdx.Count.
            blnRet = MyBase.fncOvrInitBefore()
            If blnRet = False Then
                Return (blnRet)
            End If

            '施設一覧を取得
            Call subGetSstInfo()

            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Function

    '******************************************************************************
    '機能：データをレポートに転送する
    'DataSet1作成
    '引数：prm_dt()  ：抽出データ
    '返値：なし
    '備考
    '******************************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            ' The Prev variables hold the key of the previous row. sngGyosyaCdPrev = -1 means no
            ' line of the current supplier has been buffered yet.
            Dim sngGyosyaCdPrev As Integer = -1
            Dim strNouDayPrev As String = "0000"
            Dim strKonDayPrev As String = ""
            Dim strTimePrev As String = ""
            Dim intShokugunPrev As Integer = 0
            Dim intShokuhinPrev As Integer = 0
            Dim strEdanoPrev As String = ""
            Dim blnKoFukiPrev As Boolean = False
            Dim dblKonNaiyoPrev As Double = 0.0
            Dim intTaniPrev As Integer = 0
            Dim dblTankaPrev As Double = 0.0
            Dim intSanchiPrev As Integer = 0

            ' intMeisaiCnt holds the current supplier's line count from fncGetRowCnt. intPageRow
            ' counts lines on the current page and is checked by fncChkFirstRow.
            Dim intMeisaiCnt As Integer = 0
            Dim blnChangeRec As Boolean = False
            Dim blnNouhinByde As Boolean = False

            Dim row_work As DataRow
            Dim intGyoshaRow As Integer


            '********** データセット開始 ********************************************************************************
            Dim intDataCnt As Integer
            Dim intGyosyaCd As Integer
            Dim intPageRow As Integer = 1

            ' Rows are handled as control breaks, so they must arrive sorted by supplier and then
            ' by the key fields compared below. Otherwise one item would be split over several
            ' printed lines.
            For intDataCnt = 0 To prm_dt.Rows.Count - 1
                row_work = prm_dt.Rows(intDataCnt)
                intGyosyaCd = Integer.Parse(row_work("発注業者コード"))
                '2段目処理
                If Integer.Parse(row_work("発注業者コード")) <> sngGyosyaCdPrev Then

                    ' For every supplier after the first, the previous supplier's last buffered
                    ' line is written, its page is finished with subNewPageLine, and a new sheet
                    ' begins with intPageRow back at 1.
                    If sngGyosyaCdPrev <> -1 Then
                        '最終行とSheet進める
                        Call subOutputData()

                        pro_intRowCnt = pro_intRowCnt + 1
                        intPageRow = intPageRow + 1
                        Call subNewPageLine(c_list_col.tani, c_list.col_max, pro_intRowMax, intMeisaiCnt)
                        subNewPage("Sheet1")
                        intPageRow = 1
                    End If

                    ' Resetting the delivery date to 0000 and the supplier to -1 makes the key
                    ' check below report a change, so the item fields get loaded. Nothing is
                    ' written a second time, because the previous supplier's line was already
                    ' output above.
                    strNouDayPrev = "0000"
                    sngGyosyaCdPrev = -1
                    Call subClearOutputInfo()

                    '業者替りの時
                    intMeisaiCnt = fncGetRowCnt(intGyosyaCd)
                    Call subPageFormat(intMeisaiCnt)

                    '業者名
                    intGyoshaRow = c_list_col.gyosha + 3
                    subDataItemSet(c_list_col.gyosha, intGyoshaRow, row_work("業者名").ToString(), False)
                End If

                '3,4,5段目の変わり目
                blnChangeRec = False
                ' Any difference in these eleven fields starts a new printed line. Consecutive
                ' rows equal in all of them are merged into one line, each adding its facility's
                ' quantity.
                If (row_work("納品日").ToString() <> strNouDayPrev Or _
                   row_work("納品時刻").ToString() <> strTimePrev Or _
                   row_work("献立日").ToString() <> strKonDayPrev Or _
                   row_work("食品群") <> intShokugunPrev Or _
                   row_work("食品コード") <> intShokuhinPrev Or _
                   (row_work("食品枝番").ToString() <> strEdanoPrev) Or _
                   row_work("個付フラグ") <> blnKoFukiPrev Or _
                   row_work("個付内容量") <> dblKonNaiyoPrev Or _
                   row_work("発注量単位") <> intTaniPrev Or _
                   row_work("発注量単価") <> dblTankaPrev Or _
                   row_work("産地コード") <> intSanchiPrev) Then

                    blnChangeRec = True
                End If

                ' The buffered line is written only when one exists for this supplier. After
                ' writing, the row counters advance and the buffer is cleared for the new key.
                If blnChangeRec And sngGyosyaCdPrev <> -1 Then
                    Call subOutputData()

                    pro_intRowCnt = pro_intRowCnt + 1
                    intPageRow = intPageRow + 1

                    Call subClearOutputInfo()
                End If

                '納品分が変わる?
                blnNouhinByde = False
                ' The delivery date is printed only when it changes or when this line is the first
                ' on a page. Repeated dates therefore stay blank within a page but reappear at the
                ' top of the next one.
                If (row_work("納品日").ToString() <> strNouDayPrev) Or fncChkFirstRow(intPageRow, pro_intRowMax) Then '改頁もみる
                    blnNouhinByde = True
                End If

                Call subSetOutputInfo(row_work, blnNouhinByde, blnChangeRec)

                sngGyosyaCdPrev = intGyosyaCd
                strNouDayPrev = row_work("納品日").ToString()
                strTimePrev = row_work("納品時刻").ToString()
                strKonDayPrev = row_work("献立日").ToString()
                intShokugunPrev = row_work("食品群")
                intShokuhinPrev = row_work("食品コード")
                strEdanoPrev = row_work("食品枝番").ToString()
                blnKoFukiPrev = row_work("個付フラグ")
                dblKonNaiyoPrev = row_work("個付内容量")
                intTaniPrev = row_work("発注量単位")
                dblTankaPrev = row_work("発注量単価")
                intSanchiPrev = row_work("産地コード")

                ' When the progress bar call returns False, the method returns at once and the
                ' final output after the loop is not done.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If
            Next

            '最終行とSheet進める
            Call subOutputData()
            ' The last buffered line has just been written. The final page is now completed the
            ' same way as at a supplier change, but no new sheet is started.
            Call subNewPageLine(c_list_col.tani, c_list.col_max, pro_intRowMax, intMeisaiCnt)
            '********** データセット終了**************************************************************************
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    '******************************************************************************
    '機能：ページ印字物クリア処理
    '引数：なし
    '返値：なし
    '備考：
    '******************************************************************************
    Private Sub subClearOutputInfo()
        Try
            ' Empties the line buffer. An empty strNouDay is what makes subOutputData leave the
            ' delivery date cell blank on the next line.
            pri_PrintInfo.strNouDay = ""
            pri_PrintInfo.strTime = ""
            pri_PrintInfo.strKonDay = ""
            pri_PrintInfo.strShnNm = ""
            pri_PrintInfo.strKikaku = ""
            pri_PrintInfo.dblNaiyou = 0.0
            pri_PrintInfo.strSanchi = ""
            pri_PrintInfo.strBikou = ""
            pri_PrintInfo.blnKoFlg = False
            pri_PrintInfo.intTani = 0
            pri_PrintInfo.strTaniNm = ""
            pri_PrintInfo.intMarume = 0
            pri_PrintInfo.intKeta = 0

            '発注量クリア
            pri_PrintInfo.dblHacchu = Nothing
            ' Recreates the quantity array with one zeroed slot per loaded facility; for example,
            ' three facilities give indices 0 to 2. Slots no row fills stay 0 and are not printed.
            ReDim pri_PrintInfo.dblHacchu(pri_ListSstIdx.Count - 1)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    '******************************************************************************
    '機能：印刷データセット
    '引数：prm_dtRow    ：抽出行データ
    '    ：prm_blnNouhin：納品分かどうか
    '    ：prm_blnChange：その他の変わり目かどうか
    '返値：なし
    '備考：
    '******************************************************************************
    Private Sub subSetOutputInfo(ByVal prm_dtRow As DataRow, ByVal prm_blnNouhin As Boolean, ByVal prm_blnChange As Boolean)
        Try
            Dim strHachu As String
            Dim intSst As Integer
            Dim p_idx As Integer

            ' An empty delivery date is stored as 9999, which subOutputData prints as a blank date
            ' placeholder instead of parsing it.
            If prm_blnNouhin Then
                If prm_dtRow("納品日") <> "" Then
                    pri_PrintInfo.strNouDay = prm_dtRow("納品日").ToString()
                Else
                    pri_PrintInfo.strNouDay = "9999"
                End If
            End If

            ' Item fields are taken only from the first row of a key group. Later rows of the same
            ' group contribute only their facility quantity.
            If prm_blnChange Then

                strHachu = ""
                ' Whatever strHachu holds after subGetBikou becomes the remark.
                Call subGetBikou(prm_dtRow, strHachu)

                pri_PrintInfo.strTime = prm_dtRow("納品時刻").ToString()
                pri_PrintInfo.strKonDay = prm_dtRow("献立日").ToString()
                pri_PrintInfo.strShnNm = prm_dtRow("呼び名").ToString()
                pri_PrintInfo.strKikaku = prm_dtRow("規格").ToString()
                pri_PrintInfo.dblNaiyou = CType(prm_dtRow("内容量"), Double)
                pri_PrintInfo.strSanchi = prm_dtRow("産地略称").ToString()
                pri_PrintInfo.strBikou = strHachu
                pri_PrintInfo.intTani = CType(prm_dtRow("発注量単位"), Integer)
                pri_PrintInfo.strTaniNm = prm_dtRow("発注量単位名").ToString()
                pri_PrintInfo.blnKoFlg = CType(prm_dtRow("個付フラグ"), Boolean)
                pri_PrintInfo.intMarume = CType(prm_dtRow("発注まるめ"), Integer)
                pri_PrintInfo.intKeta = CType(prm_dtRow("発注まるめ桁"), Integer)

            End If

            '施設ごとの発注量
            intSst = Integer.Parse(prm_dtRow("施設番号"))
            ' The facility number is mapped to its position through pri_ListSstIdx. The quantity
            ' is assigned, not added, so a second row for the same facility within one line
            ' replaces the first.
            p_idx = Integer.Parse(pri_ListSstIdx(intSst))
            pri_PrintInfo.dblHacchu(p_idx) = CType(prm_dtRow("発注量合計"), Double)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    '******************************************************************************
    '機能：レポートに出力する
    '引数：なし
    '返値：なし
    '備考
    '******************************************************************************
    Private Sub subOutputData()
        Try
            Dim col_ss As Integer
            Dim dblHaTotal As Double
            Dim d_hacchu As Decimal
            Dim dte_YMD As Date
            Dim intSst As Integer
            Dim dte_work As DateTime
            Dim strWdName As String


            '納品時刻・納品日
            If pri_PrintInfo.strNouDay <> "" Then
                ' 9999 marks a missing date. Otherwise the yyyyMMdd string is shown as month/day
                ' followed by the weekday name in bracket format.
                If pri_PrintInfo.strNouDay = "9999" Then
                    subDataItemSet(c_list_col.nouday, pro_intRowCnt, "  /  (  )", False)
                Else
                    dte_work = Date.ParseExact(pri_PrintInfo.strNouDay, "yyyyMMdd", Nothing)
                    strWdName = pro_clsDate.fncGetYoubiName(dte_work, clsEnum.e_week_fmt.kakko)
                    subDataItemSet(c_list_col.nouday, pro_intRowCnt, dte_work.Month & "/" & dte_work.Day & strWdName, False)
                End If
            End If

            '献立日
            dte_YMD = Date.ParseExact(pri_PrintInfo.strKonDay, "yyyyMMdd", Nothing)
            ' strKonDay must be a yyyyMMdd string set by subSetOutputInfo. It is shown as
            ' month/day, without a weekday, at column 19.
            subDataItemSet(c_list_col.konday, pro_intRowCnt, dte_YMD.Month & "/" & dte_YMD.Day, False)

            '商品名
            subDataItemSet(c_list_col.shn_nm, pro_intRowCnt, pri_PrintInfo.strShnNm, False)
            '規格
            subDataItemSet(c_list_col.kikaku, pro_intRowCnt, pri_PrintInfo.strKikaku, False)
            '内容量
            If pri_PrintInfo.intTani > 1 Or pri_PrintInfo.blnKoFlg Then
                ' Reached only when the unit code exceeds 1 or the individual flag is set;
                ' otherwise the content cell stays empty.
                subDataItemSet(c_list_col.naiyou, pro_intRowCnt, pri_PrintInfo.dblNaiyou)
            End If

            '発注量
            dblHaTotal = 0
            col_ss = 0
            ' A zero quantity leaves both the facility's quantity and unit cells empty. Example:
            ' 2.5 for facility 0 and 1.5 for facility 2 go to columns 9 and 13, their units go to
            ' 10 and 14, and the total becomes 4.
            For intSst = 0 To pri_ListSstIdx.Count - 1
                If pri_PrintInfo.dblHacchu(intSst) > 0 Then

                    col_ss = c_list_col.hachu_start + (intSst * c_list_col.hachu_interval)

                    subDataItemSet(col_ss, pro_intRowCnt, pri_PrintInfo.dblHacchu(intSst))
                    dblHaTotal = dblHaTotal + pri_PrintInfo.dblHacchu(intSst)

                    subDataItemSet(col_ss + 1, pro_intRowCnt, pri_PrintInfo.strTaniNm, False)
                End If
            Next
            d_hacchu = 0
            ' When rounding is requested in the print conditions, fncHachuMarume rounds the total
            ' using the item's rounding mode and digit. Otherwise the Double is converted to
            ' Decimal through its string form.
            If pro_srtCdtn.blnMarume Then
                d_hacchu = pro_clsPrintFunc.fncHachuMarume(dblHaTotal, pri_PrintInfo.intMarume, pri_PrintInfo.intKeta)
            Else
                d_hacchu = Decimal.Parse(CStr(dblHaTotal))
            End If
            ' The total goes to column 7 and its unit name to column 8, just left of the first
            ' facility column.
            subDataItemSet(c_list_col.hachu_total, pro_intRowCnt, d_hacchu)
            subDataItemSet(c_list_col.hachu_total + 1, pro_intRowCnt, pri_PrintInfo.strTaniNm, False)

            '産地
            subDataItemSet(c_list_col.sanchi, pro_intRowCnt, pri_PrintInfo.strSanchi, False)
            '備考
            subDataItemSet(c_list_col.bikou, pro_intRowCnt, pri_PrintInfo.strBikou, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    '******************************************************************************
    '機能：施設情報を取得する
    '引数：
    '返値：なし
    '備考：
    '******************************************************************************
    Sub subGetSstInfo()
        Try
            Dim strSst As String
            Dim strFrom As String
            Dim idx As Integer
            Dim drwRow As DataRow
            Dim intRow As Integer
            Dim sngSstCode As Integer

            strSst = ""
            ' Joins the selected facility numbers with commas. For example, 3 and 7 give "3,7" and
            ' the condition M_施設.施設番号 IN (3,7).
            For idx = 0 To pro_srtCdtn.intSchoolNo.Length - 1
                If idx <> 0 Then strSst = strSst & ","
                strSst = strSst & pro_srtCdtn.intSchoolNo(idx)
            Next

            strFrom = ""
            strFrom = "M_施設.施設番号 IN ({0})  " & Environment.NewLine
            strFrom = String.Format(strFrom, strSst)
            strFrom = String.Format(strFrom, strSst)

            'データテーブルにデータを取り込む
            Using tblDt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print14, "", strFrom)

                ' The arrays are sized to all returned rows, but the loop stops after five. At
                ' most five facilities get columns, and any others have no entry in
                ' pri_ListSstIdx.
                ReDim pri_ListSstNo(tblDt.Rows.Count - 1)
                ReDim pri_ListSstNm(tblDt.Rows.Count - 1)
                ' Clearing the map first lets the list be reloaded without duplicate-key errors
                ' from an earlier call.
                pri_ListSstIdx.Clear()
                For intRow = 0 To tblDt.Rows.Count - 1
                    If intRow >= 5 Then
                        Exit For
                    End If

                    drwRow = tblDt.Rows(intRow)
                    sngSstCode = Integer.Parse(drwRow("施設番号"))
                    pri_ListSstNo(intRow) = sngSstCode
                    pri_ListSstNm(intRow) = drwRow("施設略称").ToString()
                    ' Hashtable.Add throws on a duplicate facility number, and the handler below
                    ' wraps that like any other error.
                    pri_ListSstIdx.Add(sngSstCode, intRow)
                Next

            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

End Class
