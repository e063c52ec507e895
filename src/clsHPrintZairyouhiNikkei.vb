' Builds a per-day sheet of food usage and amounts, split into up to five resident-category column
' pairs, with subtotal, total, head-count, unit-price and consumption-tax rows. subSetCondition
' stores the facility, food-type, branch, date-range and menu-kind filters that
' fncOvrGetDataTable, the header and the head-count lookups read, so it has to run before them.
' fncOvrInitBefore loads the time-category names and the resident categories into pri_nyusyosya,
' whose order fixes the column layout. subOvrDataSet walks the query rows and merges them per day
' into pri_ListPrintInfo by time category, food and unit. At each date change it calls
' subPageFormat, subOutputData and a new page, and subOutputData writes either the head-count
' layout or the shorter amount-only layout depending on pro_kijun_ssu.
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
Imports AdvanceSoftware.VBReport7

Public Class clsHPrintZairyouhiNikkei
    Inherits clsBasePrint

#Region "構造体"

    ''' <summary>
    ''' Members number from 0 in declaration order, so Nyuusyo1 to Nyuusyo5 are 0 to 4, SubTotal is
    ''' 5 and Total is 6, the same slot numbering subOutputData uses for its seven-element amount
    ''' arrays.
    ''' </summary>
    Protected Enum pro_ColName As Integer
        Nyuusyo1
        Nyuusyo2
        Nyuusyo3
        Nyuusyo4
        Nyuusyo5
        SubTotal
        Total
    End Enum

    ''' <summary>
    ''' Selects the output format in fncConvDateFormat; kondateDate is the only member and the only
    ''' case handled there.
    ''' </summary>
    Protected Enum pro_DateFormat As Integer
        kondateDate
    End Enum

    ''' <summary>
    ''' Values passed as the first argument of the header setters in subOvrHeadItemSet; VB lets
    ''' members share a value, so shisetsu and kondate_date are both 1 and title and eda are both 7,
    ''' while ouin_offx is a negative offset passed together with the seal position.
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 7
        shisetsu = 1
        kondate_date = 1
        syokusyu = 5
        syubetu = 3
        eda = 7
        print_date = 19
        ouin = 14
        ouin_offx = -4
    End Enum

    ''' <summary>
    ''' Sheet geometry: row_start_item is the first detail row, row_max is both the row count above
    ''' which subPageFormat inserts rows and the floor for the footnote position, row_max_m goes to
    ''' subNewPageLine, and col_max is the rightmost column reached by row borders.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        ''' <summary>
        ''' subOvrHeadItemSet subtracts 4 from this, giving 1 as the first header position.
        ''' </summary>
        col_start_header_m = 5
        row_start_item = 7

        row_max = 46
        row_max_m = 40
        col_max = 19

        row_fotter = 0
    End Enum

    ''' <summary>
    ''' Column numbers of the detail grid: time category in 1, food name in 2, unit name in 3, then
    ''' usage and amount pairs from 4 onward, matching the literal column numbers subOutputData
    ''' writes to.
    ''' </summary>
    Private Enum c_list_col As Integer
        time_kbn = 1
        shokuhin = 2
        siyou_tani = 3
        nyuusho_col1_1 = 4
        nyuusho_col1_2 = 5
        nyuusho_col2_1 = 6
        nyuusho_col2_2 = 7
        nyuusho_col3_1 = 8
        nyuusho_col3_2 = 9
        nyuusho_col4_1 = 10
        nyuusho_col4_2 = 11
        nyuusho_col5_1 = 12
        nyuusho_col5_2 = 13
        nyuusho_col6_1 = 14
        nyuusho_col6_2 = 15
        nyuusho_col_tot1 = 16
        nyuusho_col_tot2 = 17
    End Enum

    ''' <summary>
    ''' One resident-category column of the report; pri_nyusyosya holds five of these, and their
    ''' order decides which column each category lands in.
    ''' </summary>
    Private Structure srtNyusyosya
        Dim kbn As Integer           '入所者区分
        Dim kbn_nm As String         '入所者区分名
        ''' <summary>
        ''' The first entry with this True gets the subtotal column pair inserted just before it, on
        ''' the heading row, every detail line and every subtotal and total row.
        ''' </summary>
        Dim flg As Boolean           '職員フラグ
        ''' <summary>
        ''' Head count for the time category being closed; subOutputData zeroes it and refills it
        ''' from fncGetShsKbn before each subtotal, matching each record's gakunen_no against kbn.
        ''' </summary>
        Dim ninzu As Long
    End Structure

    ''' <summary>
    ''' 印刷に必要な検索条件
    ''' </summary>
    Protected Structure srtCdtn
        ''' <summary>
        ''' Filled only by subSetCondition; a food-type number of 0 or less and a branch number
        ''' below 0 each drop that filter from the query.
        ''' </summary>
        Dim srtShisetsu As clsBasePrint.CdtnSub_No      '施設
        Dim srtShokusyu As clsBasePrint.CdtnSub_No      '献立表
        Dim srtEda As clsBasePrint.CdtnSub_No           '枝番
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt     '献立日付
        ''' <summary>
        ''' Chooses between the jisseki and yti data kinds in fncOvrGetDataTable and is also passed
        ''' to the head-count lookup.
        ''' </summary>
        Dim intKonKind As clsEnum.e_kon_kind        '献立種別（実績・予定）
        Dim strKonKindNm As String                  '献立種別（実績・予定）
    End Structure

    ''' <summary>
    ''' 印刷に必要な情報
    ''' </summary>
    ''' <remarks>使用量の単位が変わったら新規に追加する</remarks>
    Protected Structure srtPrintInfo
        ''' <summary>
        ''' One merged detail line; the numbered pairs hold usage and amount for the resident
        ''' categories whose kbn is 1 to 5, summed over all rows of a day that share the same
        ''' srtPrintInfoKey.
        ''' </summary>
        Dim strJikanKubun As String
        Dim strShokuhinName As String
        Dim strSiyouRyouTani As String
        Dim decSiyouryou1 As Decimal
        Dim decKingaku1 As Decimal
        Dim decSiyouryou2 As Decimal
        Dim decKingaku2 As Decimal
        Dim decSiyouryou3 As Decimal
        Dim decKingaku3 As Decimal
        Dim decSiyouryou4 As Decimal
        Dim decKingaku4 As Decimal
        Dim decSiyouryou5 As Decimal
        Dim decKingaku5 As Decimal
        ''' <summary>
        ''' A value of 0 makes the line's amounts count toward consumption tax in subOutputData;
        ''' intTaxKubun then picks the first index of the decKazei array, which accepts 0 to 2.
        ''' </summary>
        Dim intKazeiKubun As Integer
        Dim intTaxKubun As Integer
    End Structure

    ''' <summary>
    ''' srtPrintInfo構造体用のKey
    ''' </summary>
    Protected Structure srtPrintInfoKey
        ''' <summary>
        ''' Used as a Dictionary key, so equality is the default field-by-field comparison of the
        ''' structure: rows merge only when time category, food group, food code, food branch and
        ''' unit all match, and the same food in another unit stays a separate line.
        ''' </summary>
        Dim intTimeKubun As Integer
        Dim intShokuhinGun As Integer
        Dim intShokuhinCode As Integer
        Dim strShokuhinEda As String
        Dim intSiyouryouTani As Integer
    End Structure

#End Region

#Region "メンバー変数"
    ''' <summary>
    ''' Created in the constructor with a reference to this instance; here it only loads the
    ''' time-category names.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    Private pri_NyusyoshaColumn As Integer = 5

    ''' <summary>
    ''' Written by subOutputDayTotal in column 1 on the row after the grand total, pushed down so it
    ''' never sits above row_max + 1; the amount-only layout does not write it.
    ''' </summary>
    Private Const pri_conZaidayRyoShokuComment As String = "※１食平均単価には、料理毎に設定された食数は加味されません"
    '検索条件
    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Per-day accumulator; subOvrDataSet clears it after each day is written, and subOutputData
    ''' walks it in enumeration order, opening a new time-category block whenever intTimeKubun
    ''' differs from the previous entry, so a category's rows must be grouped in the input to form
    ''' one block.
    ''' </summary>
    Protected pri_ListPrintInfo As New Dictionary(Of srtPrintInfoKey, srtPrintInfo)      '使用量を構造体にして加算していく

    ''' <summary>
    ''' Set of food-type numbers seen in the current day (values are Nothing); its keys drive the
    ''' head-count lookups, and it is cleared together with the accumulator at each date change.
    ''' </summary>
    Private pri_ShokusyuList As New Hashtable       '食種区分保持用

    '入所者
    Protected pri_NyushoShs() As clsShard.srtShsSisetu
#End Region

    ''' <summary>
    ''' Read from the facility at the start of subOvrDataSet; e_kijun_shokusuu.shokusyu selects the
    ''' layout with head counts and unit prices, any other value the amount-only layout, and
    ''' subPageFormat sizes its row estimate by the same choice.
    ''' </summary>
    Protected pro_kijun_ssu As clsEnum.e_kijun_shokusuu

    ''' <summary>
    ''' Maps a time-category number to its name; loaded in fncOvrInitBefore and read through
    ''' fncGetTimeKbnNm.
    ''' </summary>
    Private pri_TimeKbnNmList As New Hashtable
    ''' <summary>
    ''' Five entries, indices 0 to 4, filled in fncOvrInitBefore; entries the query does not reach
    ''' keep kbn 0, no name and flg False, so they print as a column of zeros.
    ''' </summary>
    Private pri_nyusyosya(4) As srtNyusyosya

#Region " New "
    ''' <summary>
    ''' Runs the base constructor with the form first, then builds the helper that needs a reference
    ''' to this instance.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Copies the filters into pro_srtCdtn without any checks; call it before the query and header
    ''' are built, since fncOvrGetDataTable, subOvrHeadItemSet and the head-count lookups all read
    ''' this structure.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, ByVal prm_intKondateEda As Integer, ByVal prm_strKondateEda As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String, ByVal prm_intKonKind As e_kon_kind, ByVal prm_strKonKindNm As String)
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtShokusyu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokusyu.strNm = prm_strShokushuNm
        pro_srtCdtn.srtEda.intNo = prm_intKondateEda
        pro_srtCdtn.srtEda.strNm = prm_strKondateEda
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.intKonKind = prm_intKonKind
        pro_srtCdtn.strKonKindNm = prm_strKonKindNm
    End Sub

#Region " fncOvrInitBefore "
    ''' <summary>
    ''' 印刷前処理
    ''' </summary>
    ''' <returns>成否</returns>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' Places the start of the detail area at row_start_item, the row that fncGetRowStart
            ' reports to subOvrDataSet.
            subSetRowStart(c_list.row_start_item)

            pri_TimeKbnNmList = pro_clsHPrintFunc.fncGetTimeKbnNmList("時間区分略称")

            ' Loads the resident categories; rows go into pri_nyusyosya in the order returned, so
            ' that order becomes the column order on the sheet.
            Using ds As DataTable = pro_clsDb.fncGetTblData( _
            e_data_kind.m_nyusyosya, "", "", "", "1", "", e_db_kind.AllType)

                With ds
                    Dim i As Integer

                    ' A sixth row would overrun the five-element array and raise
                    ' IndexOutOfRangeException, which the general catch below wraps in
                    ' ThrowException.
                    For i = 0 To .Rows.Count - 1
                        With .Rows(i)
                            ' CStr of a DBNull cell throws, so a null category number also ends in
                            ' the wrapped exception.
                            pri_nyusyosya(i).kbn = Integer.Parse(CStr(.Item("入所者区分")))
                            pri_nyusyosya(i).kbn_nm = .Item("入所者区分名").ToString
                            ' Boolean.Parse accepts only the text True or False, in any case and
                            ' with surrounding spaces, so a 1 or 0 in this column throws and is
                            ' wrapped below.
                            pri_nyusyosya(i).flg = Boolean.Parse(CStr(.Item("職員フラグ")))
                        End With
                    Next i
                End With
            End Using

            Return True
        Catch ex As ThrowException
            ' An exception that is already a ThrowException gets this class and method appended to
            ' its path and is rethrown as is; any other exception is wrapped once with its message
            ' and origin. The other methods with a Try block repeat this pattern.
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
#End Region

#Region " fncOvrGetDataTable "
    ''' <summary>
    ''' データテーブル取得
    ''' </summary>
    ''' <returns>Datatable</returns>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim intGetKind As e_data_kind
            Dim strTable As String
            Dim strWhere As String
            ' Kind p_Print116_jsk when the menu kind is jisseki and p_Print116_yti for any other
            ' kind; IIf evaluates both branches, which has no effect here because both are
            ' constants.
            intGetKind = CInt(IIf(pro_srtCdtn.intKonKind = e_kon_kind.jisseki, e_data_kind.p_Print116_jsk, e_data_kind.p_Print116_yti))
            ' The table name depends on the menu kind and serves only to qualify the column names
            ' in the WHERE text.
            strTable = "T_献立" + pro_strKonKind(pro_srtCdtn.intKonKind) + "食品"

            strWhere = ""

            ' Numbers are formatted straight into the SQL text, and only the two date strings are
            ' quoted, with any single quote inside them doubled. For example, facility 3, food
            ' type 0 and branch -1 give just the facility test followed by the BETWEEN range.
            strWhere &= String.Format(" {0}.施設番号 = {1} ", strTable, pro_srtCdtn.srtShisetsu.intNo)
            If pro_srtCdtn.srtShokusyu.intNo > 0 Then
                strWhere &= String.Format(" AND {0}.食種区分 = {1} ", strTable, pro_srtCdtn.srtShokusyu.intNo)
            End If
            ' Branch 0 is still a filter; only a negative branch number drops it.
            If pro_srtCdtn.srtEda.intNo >= 0 Then
                strWhere &= String.Format(" AND {0}.献立枝番 = {1} ", strTable, pro_srtCdtn.srtEda.intNo)
            End If
            ' BETWEEN includes both ends, so rows dated exactly on the start or end value are
            ' returned.
            strWhere &= String.Format(" AND {0}.献立日 BETWEEN '{1}' AND '{2}' ", strTable, _
                Replace(pro_srtCdtn.srtDate.strS, "'", "''"), _
                Replace(pro_srtCdtn.srtDate.strE, "'", "''"))

            Return pro_clsDb.fncGetTblData( _
            intGetKind, "", strWhere, "", "", "", e_db_kind.AllType)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Returns the stored name for the time category, or an empty string when the Hashtable has no
    ''' such key, so a missing name prints as a blank cell.
    ''' </summary>
    Protected Function fncGetTimeKbnNm(ByVal prm_intTimeKbn As Integer) As String
        Dim strRet As String = ""

        If pri_TimeKbnNmList.ContainsKey(prm_intTimeKbn) Then _
            strRet = pri_TimeKbnNmList(prm_intTimeKbn).ToString

        Return strRet
    End Function

#Region " subOvrHeadItemSet "
    ''' <summary>
    ''' ヘッダ部セット関数
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intColTmp As Integer = 0

            ' col_start_header_m minus 4 gives 1: the title and seal use 1, the facility name 2,
            ' and the menu kind, branch and print date 3.
            intColTmp = CInt(c_list.col_start_header_m - 4)

            subHeadItemSetTitle(c_header_col.title, intColTmp, "")

            subHeadItemSetOuin(c_header_col.ouin, intColTmp, _
                c_header_col.ouin_offx, 0)

            intColTmp += 1

            '施設名
            subHeadItemSetItem(c_header_col.shisetsu, _
                intColTmp, pro_srtCdtn.srtShisetsu.strNm, False)

            intColTmp += 1

            '実績＆予定
            subHeadItemSetItem(c_header_col.syubetu, _
                intColTmp, pro_srtCdtn.strKonKindNm, False)

            '枝番
            subHeadItemSetItem(c_header_col.eda, _
                intColTmp, pro_srtCdtn.srtEda.strNm, False)

            '印刷日付
            subHeadItemSetPrintDate(c_header_col.print_date, intColTmp)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Expects an eight-character year-month-day string: the first four characters are kept as
    ''' text, while month and day are parsed as integers so leading zeros disappear (a month of 03
    ''' prints as 3), followed by the weekday name in kakko format. A shorter string makes Substring
    ''' throw, and a kind other than kondateDate returns an empty string.
    ''' </summary>
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat, ByVal prm_Date As String) As String
        Dim strReturn As String
        Try
            strReturn = ""

            Select Case prm_FormatKbn
                Case pro_DateFormat.kondateDate
                    strReturn = String.Format("{0}年{1}月{2}日{3}", _
                                    prm_Date.Substring(0, 4), _
                                    Integer.Parse(prm_Date.Substring(4, 2)), _
                                    Integer.Parse(prm_Date.Substring(6, 2)), _
                                    pro_clsDate.fncGetYoubiName(prm_Date, e_week_fmt.kakko))
            End Select

            Return strReturn

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Adds to prm_RowCntUp (the next free row) the rows the day's subtotal and total blocks will
    ''' take, then inserts rows if the result passes row_max. Head-count layout: 3 rows per time
    ''' category plus 5; amount-only layout: 1 per category plus 2; either layout takes one more row
    ''' when fncTaxRateMatchChk is False, for the second tax line.
    ''' </summary>
    Protected Sub subPageFormat( _
    ByRef prm_RowCntUp As Integer, _
    ByVal prm_CntTimeOnDay As Integer)
        Dim RowCnt As Long
        Try
            If pro_kijun_ssu = e_kijun_shokusuu.shokusyu Then
                prm_RowCntUp += 3 * prm_CntTimeOnDay + 5 + _
                    IIf(Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 1, 0)
            Else
                prm_RowCntUp += 1 * prm_CntTimeOnDay + 2 + _
                    IIf(Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 1, 0)
            End If

            ' Example: next free row 37, 3 categories, head-count layout, rates differing: 37 + 9
            ' + 5 + 1 = 52, so the loop runs 52 - 46 = 6 times. The caller's value is replaced by
            ' subOutputData right afterwards, so this estimate only drives these insertions.
            If prm_RowCntUp > c_list.row_max Then
                For RowCnt = c_list.row_max + 1 To prm_RowCntUp
                    ' Each pass calls subRowInsertCopied with the first and second rows below the
                    ' detail start row.
                    subRowInsertCopied(Me.fncGetRowStart + 1, Me.fncGetRowStart + 2)
                Next RowCnt
            End If

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#Region " subOvrDataSet "
    ''' <summary>
    ''' データをセット
    ''' </summary>
    ''' <param name="prm_dt">DataTable</param>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim intCnt As Integer
            Dim intMeisaiCntM As Integer = 0
            Dim intMeisaiCnt As Integer = 0
            Dim intCntTimeKbn As Integer = 0
            Dim strDateW As String
            Dim intPrevKbn As Integer = -1
            Dim strPrevDate As String = ""      'ブレイク用(献立日付)
            Dim intPrevJikan As Integer = -1    'ブレイク用(時間区分)
            Dim shokusyu As Integer

            ' Fixed for the whole run and read by subPageFormat and subOutputData to choose the
            ' layout.
            pro_kijun_ssu = pro_clsCom.fncGetSisetuKijunSsu(pro_srtCdtn.srtShisetsu.intNo, 0, "")

            '明細項目開始行取得
            intMeisaiCntM = fncGetRowStart()

            ' Rows are handled in the order returned; a day ends when the date text changes, so
            ' the rows of one day have to be contiguous or that date is printed as more than one
            ' block.
            For intCnt = 0 To prm_dt.Rows.Count - 1
                Dim row As DataRow = prm_dt.Rows(intCnt)

                ' Food type, date and time category are read before the break check, so the new
                ' row's values are ready once the previous day has been flushed.
                shokusyu = Integer.Parse(CStr(row.Item("食種区分")))       '食種区分の取得
                strDateW = row.Item("献立日").ToString      '献立日の取得
                Dim Jikan As Integer = Integer.Parse(CStr(row.Item("時間区分")))       '時間区分の取得

                'データが変わったら印刷処理 及び 各項目クリア
                If strPrevDate <> strDateW Then
                    ' The empty starting date skips the flush for the very first row; after that
                    ' the finished day is sized, written and bordered, and a new page is started
                    ' before the state is reset.
                    If strPrevDate <> "" Then

                        '１ページ内に印刷できるか判断して改ページ処理
                        subPageFormat(intMeisaiCntM, intCntTimeKbn)
                        ' subOutputData overwrites intMeisaiCntM with the row after the day's last
                        ' block, so the border extent computed next comes from what was actually
                        ' written.
                        subOutputData(intMeisaiCntM, strPrevDate, intPrevKbn, intCntTimeKbn)

                        ' Number of rows used below row_start_item, handed to subNewPageLine
                        ' together with row_max_m and col_max for the border grid.
                        intMeisaiCnt = intMeisaiCntM - c_list.row_start_item

                        '罫線設定
                        subNewPageLine( _
                        6, c_list.col_max, c_list.row_max_m, _
                        intMeisaiCnt, 0, False)
                        ' Starts the next page; fncGetRowStart is read again a few lines below to
                        ' get the start row for the next day.
                        subNewPage("Sheet1")
                        ' Clearing the merged lines here, and the food-type set and category count
                        ' below, makes each of them hold one day only.
                        pri_ListPrintInfo.Clear()
                        '各項目クリア
                        strPrevDate = ""                    '献立日ブレイク用項目のクリア
                        intPrevKbn = -1
                        intPrevJikan = -1
                        intMeisaiCntM = fncGetRowStart()
                        intCntTimeKbn = 0
                        pri_ShokusyuList.Clear()
                    End If
                End If

                ' Records each food type once per day; every recorded type is queried for each
                ' time category when head counts are rebuilt.
                If Not pri_ShokusyuList.ContainsKey(shokusyu) Then _
                    pri_ShokusyuList.Add(shokusyu, Nothing)

                '献立日内の時間区分が変わったら時間区分数カウントアップ
                If intPrevJikan <> Jikan Then
                    ' Counts changes, not distinct values: categories arriving as 1, 2, 1 count 3.
                    ' The count only feeds the page-size estimate.
                    intCntTimeKbn += 1
                End If

                ' Rows that agree on all five key fields merge into one printed line.
                Dim key As New srtPrintInfoKey
                key.intTimeKubun = Jikan
                key.intShokuhinGun = Integer.Parse(CStr(row.Item("食品群")))
                key.intShokuhinCode = Integer.Parse(CStr(row.Item("食品コード")))
                key.strShokuhinEda = row.Item("食品枝番").ToString
                key.intSiyouryouTani = Integer.Parse(CStr(row.Item("使用量単位")))

                ' The first row of a key supplies the time-category name, food name, unit name and
                ' both tax fields; later rows of that key only add their usage and amounts.
                If Not pri_ListPrintInfo.ContainsKey(key) Then
                    Dim info As New srtPrintInfo
                    info.strJikanKubun = fncGetTimeKbnNm(Jikan)
                    info.strShokuhinName = row.Item("呼び名").ToString
                    info.strSiyouRyouTani = row.Item("使用量単位名").ToString
                    info.decSiyouryou1 = Decimal.Parse(CStr(row.Item("使用量1")))
                    info.decKingaku1 = Decimal.Parse(CStr(row.Item("使用量計算1")))
                    info.decSiyouryou2 = Decimal.Parse(CStr(row.Item("使用量2")))
                    info.decKingaku2 = Decimal.Parse(CStr(row.Item("使用量計算2")))
                    info.decSiyouryou3 = Decimal.Parse(CStr(row.Item("使用量3")))
                    info.decKingaku3 = Decimal.Parse(CStr(row.Item("使用量計算3")))
                    info.decSiyouryou4 = Decimal.Parse(CStr(row.Item("使用量4")))
                    info.decKingaku4 = Decimal.Parse(CStr(row.Item("使用量計算4")))
                    info.decSiyouryou5 = Decimal.Parse(CStr(row.Item("使用量5")))
                    info.decKingaku5 = Decimal.Parse(CStr(row.Item("使用量計算5")))
                    info.intKazeiKubun = Integer.Parse(CStr(row.Item("課税区分")))
                    info.intTaxKubun = Integer.Parse(CStr(row.Item("消費税率区分")))

                    pri_ListPrintInfo.Add(key, info)

                    ' One new detail line, so the next free row moves down by one.
                    intMeisaiCntM += 1
                Else
                    ' srtPrintInfo is a structure, so Item returns a copy; the write-back after
                    ' the additions is what stores the new sums in the dictionary.
                    Dim info As srtPrintInfo = pri_ListPrintInfo.Item(key)
                    info.decSiyouryou1 = info.decSiyouryou1 + Decimal.Parse(CStr(row.Item("使用量1")))
                    info.decKingaku1 = info.decKingaku1 + Decimal.Parse(CStr(row.Item("使用量計算1")))
                    info.decSiyouryou2 = info.decSiyouryou2 + Decimal.Parse(CStr(row.Item("使用量2")))
                    info.decKingaku2 = info.decKingaku2 + Decimal.Parse(CStr(row.Item("使用量計算2")))
                    info.decSiyouryou3 = info.decSiyouryou3 + Decimal.Parse(CStr(row.Item("使用量3")))
                    info.decKingaku3 = info.decKingaku3 + Decimal.Parse(CStr(row.Item("使用量計算3")))
                    info.decSiyouryou4 = info.decSiyouryou4 + Decimal.Parse(CStr(row.Item("使用量4")))
                    info.decKingaku4 = info.decKingaku4 + Decimal.Parse(CStr(row.Item("使用量計算4")))
                    info.decSiyouryou5 = info.decSiyouryou5 + Decimal.Parse(CStr(row.Item("使用量5")))
                    info.decKingaku5 = info.decKingaku5 + Decimal.Parse(CStr(row.Item("使用量計算5")))

                    pri_ListPrintInfo.Item(key) = info
                End If

                intPrevKbn = shokusyu           '変わったのかな判定用変数に代入
                intPrevJikan = Jikan               '変わったのかな判定用変数に代入
                strPrevDate = strDateW         '日付が変わったのかな判定用の変数に代入

                ' When the progress-bar call returns False the method returns at once, leaving the
                ' day being gathered unwritten.
                If Not fncPrgrsBarCountUp() Then
                    Return
                End If
            Next

            '１ページ内に印刷できるか判断して改ページ処理
            subPageFormat(intMeisaiCntM, intCntTimeKbn)
            ' The last day has no following date to trigger its flush, so it is written here, with
            ' no new page after it. With no rows at all the date is empty and the Substring calls
            ' in fncConvDateFormat throw, ending in the wrapped exception.
            subOutputData(intMeisaiCntM, strPrevDate, intPrevKbn, intCntTimeKbn)

            intMeisaiCnt = intMeisaiCntM - c_list.row_start_item
            '罫線設定
            subNewPageLine( _
            6, c_list.col_max, c_list.row_max_m, _
            intMeisaiCnt, 0, False)

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Writes one day: header cells, resident-category headings, one line per merged entry grouped
    ''' by time category, a subtotal block after each category, and the day-total block. On return
    ''' prm_intMeisaiCnt holds the row after everything written.
    ''' </summary>
    Protected Sub subOutputData(ByRef prm_intMeisaiCnt As Integer, ByVal prm_strDate As String, ByVal prm_intShokushu As Integer, ByVal prm_intCntTimeKbn As Integer)
        Dim intColCnt As Integer = 0
        Dim RowCnt As Integer = 0
        Dim PrevTimeKbn As Integer = -1
        Dim strDateW As String = ""
        ' Amount slots: 0 to 4 follow the positions in pri_nyusyosya, 5 is the subtotal pair
        ' inserted before the first staff entry (or after the last when there is none), and 6 is
        ' the line total.
        Dim decSubTotal(6) As Decimal
        ' decDayTotal, decShsTot and decTanTot collect each category's subtotal amounts, head
        ' counts and unit prices for the day-total block.
        Dim decDayTotal(6) As Decimal
        Dim decShsTot(6) As Decimal
        ' Taxable amounts by tax kind (first index, 0 to 2) and category position (second index).
        Dim decKazei(2, 6) As Decimal
        ' Running usage and amount across the columns of the current line; zeroed after each line.
        Dim decShukei(1) As Decimal
        Dim decTan(6) As Decimal
        Dim decTanTot(6) As Decimal
        ' ByRef accumulators filled by subOutputSubTotal: the day's sum of subtotal-column unit
        ' prices and of total-column unit prices.
        Dim decTanNsTol As Decimal = 0
        Dim decTanTol As Decimal = 0
        Dim strNyusyoNm As String = ""
        Dim flgShokuin As Boolean = False
        Dim intColCntW As Integer = 0
        Dim intColSiyou As Integer = 0
        Dim intColKingaku As Integer = 0
        Dim decTempSiyouryou As Decimal = 0
        Dim decTempKingaku As Decimal = 0

        Try
            ' The date goes to column 1 and the food-type name from the conditions to column 5,
            ' both on row 3.
            intColCnt = 1
            RowCnt = 3
            strDateW = fncConvDateFormat(pro_DateFormat.kondateDate, prm_strDate)
            subDataItemSet( _
                intColCnt, RowCnt, strDateW, False, _
                CType(&H70000000, xlColor), CType(&H70000000, xlColor)) '献立日の出力
            intColCnt = 5
            RowCnt = 3

            strDateW = pro_srtCdtn.srtShokusyu.strNm            '食種区分名
            subDataItemSet(intColCnt, RowCnt, strDateW, False, _
                CType(&H70000000, xlColor), CType(&H70000000, xlColor)) '食種区分名の出力
            RowCnt = 5
            intColCnt = 4

            '入所者職員 列設定
            For ColCnt As Integer = 0 To pri_nyusyosya.Length - 1
                ' Headings go on row 5 from column 4 in steps of 2, and the subtotal heading takes
                ' the pair before the first entry with flg True. For flags F, F, T, F, F the
                ' headings fall in columns 4, 6, 8 (subtotal), 10, 12 and 14.
                If Not flgShokuin And pri_nyusyosya(ColCnt).flg Then
                    strNyusyoNm = "小計"
                    subDataItemSet(intColCnt, RowCnt, strNyusyoNm, False, _
                        CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                    flgShokuin = True
                    intColCnt += 2
                End If

                strNyusyoNm = pri_nyusyosya(ColCnt).kbn_nm
                subDataItemSet(intColCnt, RowCnt, strNyusyoNm, False, _
                    CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                intColCnt += 2
            Next

            ' With no staff entry the subtotal heading goes after the fifth category instead.
            If Not flgShokuin Then
                strNyusyoNm = "小計"
                subDataItemSet(intColCnt, RowCnt, strNyusyoNm, False, _
                    CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            End If

            ' Detail lines start at row 7.
            RowCnt = 7
            For Each keyValue As KeyValuePair(Of srtPrintInfoKey, srtPrintInfo) In pri_ListPrintInfo
                Dim info As srtPrintInfo = keyValue.Value

                ' A change of time category first closes the previous category (skipped for the
                ' first line) and then prints the new category's name.
                If PrevTimeKbn <> keyValue.Key.intTimeKubun Then

                    '前の時間区分の小計を印刷する
                    If PrevTimeKbn <> -1 Then
                        '人数をクリアする
                        For ColCnt As Integer = 0 To pri_nyusyosya.Length - 1
                            ' Head counts are rebuilt for each category: zeroed, then summed over
                            ' every food type seen that day for the category being closed
                            ' (PrevTimeKbn, not the new one).
                            pri_nyusyosya(ColCnt).ninzu = 0
                        Next

                        For Each shokusyu_P As Object In pri_ShokusyuList.Keys
                            Dim shokusyu1 As Integer = Integer.Parse(CStr(shokusyu_P))
                            ' Each returned record adds its jitu_nin to every entry whose kbn
                            ' equals its gakunen_no; a record matching no entry adds nothing.
                            Dim usedMst As clsShard.srtShs() = _
                            pro_clsCom.fncGetShsKbn( _
                                pro_srtCdtn.srtShisetsu.intNo, _
                                PrevTimeKbn, shokusyu1, pro_srtCdtn.srtEda.intNo, _
                                prm_strDate, pro_srtCdtn.intKonKind, _
                                True)

                            For ColCnt As Integer = 0 To usedMst.Length - 1
                                For i As Integer = 0 To pri_nyusyosya.Length - 1
                                    If usedMst(ColCnt).gakunen_no = pri_nyusyosya(i).kbn Then
                                        pri_nyusyosya(i).ninzu += usedMst(ColCnt).jitu_nin
                                    End If
                                Next
                            Next
                        Next

                        ' The head-count layout takes three rows and the amount-only layout one,
                        ' and RowCnt moves past them.
                        If pro_kijun_ssu = e_kijun_shokusuu.shokusyu Then
                            subOutputSubTotal(RowCnt, decSubTotal, decTan, decTanNsTol, decTanTol)
                            RowCnt += 3
                        Else
                            subOutputSubTotalRyoSsu(RowCnt, decSubTotal, decTan, decTanNsTol, decTanTol)
                            RowCnt += 1
                        End If
                        ' Category subtotals roll into the day arrays before ReDim zeroes
                        ' decSubTotal and decTan for the next category.
                        For intNCount As Integer = 0 To decSubTotal.Length - 1
                            decDayTotal(intNCount) += decSubTotal(intNCount)
                        Next
                        For intNCount3 As Integer = 0 To pri_nyusyosya.Length - 1
                            decShsTot(intNCount3) += pri_nyusyosya(intNCount3).ninzu
                        Next
                        For intNCount2 As Integer = 0 To pri_nyusyosya.Length - 1
                            decTanTot(intNCount2) += decTan(intNCount2)
                        Next
                        ReDim decSubTotal(6)
                        ReDim decTan(6)

                    End If

                    '時間区分が変わった場合
                    '時間区分名を出力
                    intColCnt = 1

                    ' The category name and the top border across columns 1 to col_max appear only
                    ' on the category's first line.
                    strDateW = info.strJikanKubun            '時間区分名
                    subDataItemSet(intColCnt, RowCnt, strDateW, False, _
                        CType(&H70000000, xlColor), CType(&H70000000, xlColor)) '時間区分名の出力
                    subSetLineTop(1, c_list.col_max, RowCnt, _
                        CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), False)

                End If

                '食品名を出力
                intColCnt = 2

                ' Food name goes in column 2 and the unit name in column 3.
                strDateW = info.strShokuhinName
                subDataItemSet(intColCnt, RowCnt, strDateW, False, _
                    CType(&H70000000, xlColor), CType(&H70000000, xlColor)) '食品名の出力

                intColCnt = 3

                strDateW = info.strSiyouRyouTani
                subDataItemSet(intColCnt, RowCnt, strDateW, False, _
                    CType(&H70000000, xlColor), CType(&H70000000, xlColor)) '使用量単位の出力

                ' Per-line reset: columns restart at 4, and the subtotal pair can be inserted
                ' again on this line.
                intColCntW = 4
                intColSiyou = 0
                intColKingaku = 0
                decTempSiyouryou = 0
                decTempKingaku = 0
                flgShokuin = False

                For ColCnt As Integer = 0 To pri_nyusyosya.Length - 1
                    ' The subtotal pair shows decShukei as accumulated so far, the sum of the
                    ' categories to its left. For example, amounts 100 and 200 followed by a staff
                    ' entry with 50 give 300 here and 350 in the total pair, and 300 goes into
                    ' slot 5.
                    If Not flgShokuin And pri_nyusyosya(ColCnt).flg Then
                        intColSiyou = intColCntW
                        intColKingaku = intColCntW + 1
                        subDataItemSet(intColSiyou, RowCnt, System.Convert.ToDouble(decShukei(0)), CType(&H70000000, xlColor))
                        subDataItemSet(intColKingaku, RowCnt, System.Convert.ToDouble(decShukei(1)), CType(&H70000000, xlColor))
                        decSubTotal(5) += decShukei(1)
                        flgShokuin = True
                        intColCntW += 2
                    End If

                    ' Position in pri_nyusyosya fixes the column, while kbn picks which usage
                    ' pair of info is shown (1 to 5; an unused column, kbn 0, shows 0).
                    Select Case pri_nyusyosya(ColCnt).kbn
                        Case 1
                            decTempSiyouryou = info.decSiyouryou1
                            ' Amounts are rounded with fncHasuShori mode 3 before they are shown
                            ' or summed, so every subtotal, day total and tax base is built from
                            ' rounded values; usage is taken as stored.
                            decTempKingaku = pro_clsCom.fncHasuShori(3, info.decKingaku1, 0)
                        Case 2
                            decTempSiyouryou = info.decSiyouryou2
                            decTempKingaku = pro_clsCom.fncHasuShori(3, info.decKingaku2, 0)
                        Case 3
                            decTempSiyouryou = info.decSiyouryou3
                            decTempKingaku = pro_clsCom.fncHasuShori(3, info.decKingaku3, 0)
                        Case 4
                            decTempSiyouryou = info.decSiyouryou4
                            decTempKingaku = pro_clsCom.fncHasuShori(3, info.decKingaku4, 0)
                        Case 5
                            decTempSiyouryou = info.decSiyouryou5
                            decTempKingaku = pro_clsCom.fncHasuShori(3, info.decKingaku5, 0)
                        Case Else
                            '入所者区分の無い列
                            decTempSiyouryou = 0
                            decTempKingaku = 0
                    End Select

                    intColSiyou = intColCntW
                    intColKingaku = intColCntW + 1
                    subDataItemSet(intColSiyou, RowCnt, System.Convert.ToDouble(decTempSiyouryou), CType(&H70000000, xlColor))
                    subDataItemSet(intColKingaku, RowCnt, System.Convert.ToDouble(decTempKingaku), CType(&H70000000, xlColor))
                    ' Usage and the rounded amount both feed the running line totals, and the
                    ' amount also goes into slot ColCnt of the category subtotal.
                    decShukei(0) += decTempSiyouryou
                    decShukei(1) += decTempKingaku
                    decSubTotal(ColCnt) += decTempKingaku
                    ' Lines whose intKazeiKubun is 0 add their amount to decKazei under their
                    ' intTaxKubun; a tax kind above 2 would fall outside the array and throw.
                    If info.intKazeiKubun = 0 Then
                        decKazei(info.intTaxKubun, ColCnt) += decTempKingaku
                    End If

                    intColCntW += 2
                Next

                ' With no staff entry the subtotal pair comes after the fifth category and equals
                ' the line total.
                If Not flgShokuin Then
                    intColSiyou = intColCntW
                    intColKingaku = intColCntW + 1
                    subDataItemSet(intColSiyou, RowCnt, System.Convert.ToDouble(decShukei(0)), CType(&H70000000, xlColor))
                    subDataItemSet(intColKingaku, RowCnt, System.Convert.ToDouble(decShukei(1)), CType(&H70000000, xlColor))
                    decSubTotal(5) += decShukei(1)
                    flgShokuin = True
                    intColCntW += 2
                End If

                '合計列
                intColSiyou = intColCntW
                ' The total pair starts two columns past the last pair, and its amount is written
                ' two further right, which is the same column subOutputSubTotal uses for the total
                ' amount.
                intColKingaku = intColCntW + 2
                subDataItemSet(intColSiyou, RowCnt, System.Convert.ToDouble(decShukei(0)), CType(&H70000000, xlColor))
                subDataItemSet(intColKingaku, RowCnt, System.Convert.ToDouble(decShukei(1)), CType(&H70000000, xlColor))
                ' Slot 6 gets the full line amount; ReDim then zeroes decShukei for the next line.
                decSubTotal(6) += decShukei(1)
                ReDim decShukei(1)

                PrevTimeKbn = keyValue.Key.intTimeKubun
                RowCnt += 1
            Next

            ' Closes the last category in the same way; PrevTimeKbn is still -1 only when the day
            ' has no lines.
            If PrevTimeKbn <> -1 Then
                '人数をクリアする
                For ColCnt As Integer = 0 To pri_nyusyosya.Length - 1
                    pri_nyusyosya(ColCnt).ninzu = 0
                Next

                For Each shokusyu_P As Object In pri_ShokusyuList.Keys
                    Dim shokusyu1 As Integer = Integer.Parse(CStr(shokusyu_P))
                    Dim usedMst As clsShard.srtShs() = _
                    pro_clsCom.fncGetShsKbn( _
                        pro_srtCdtn.srtShisetsu.intNo, _
                        PrevTimeKbn, shokusyu1, pro_srtCdtn.srtEda.intNo, _
                        prm_strDate, pro_srtCdtn.intKonKind, _
                        True)

                    For ColCnt As Integer = 0 To usedMst.Length - 1
                        For i As Integer = 0 To pri_nyusyosya.Length - 1
                            If usedMst(ColCnt).gakunen_no = pri_nyusyosya(i).kbn Then
                                pri_nyusyosya(i).ninzu += usedMst(ColCnt).jitu_nin
                            End If
                        Next
                    Next
                Next

                If pro_kijun_ssu = e_kijun_shokusuu.shokusyu Then
                    subOutputSubTotal(RowCnt, decSubTotal, decTan, decTanNsTol, decTanTol)
                    RowCnt += 3
                Else
                    subOutputSubTotalRyoSsu(RowCnt, decSubTotal, decTan, decTanNsTol, decTanTol)
                    RowCnt += 1
                End If
                For intNCount As Integer = 0 To decSubTotal.Length - 1
                    decDayTotal(intNCount) += decSubTotal(intNCount)
                Next
                For intNCount3 As Integer = 0 To pri_nyusyosya.Length - 1
                    decShsTot(intNCount3) += pri_nyusyosya(intNCount3).ninzu
                Next
                For intNCount2 As Integer = 0 To pri_nyusyosya.Length - 1
                    decTanTot(intNCount2) += decTan(intNCount2)
                Next

            End If

            ' The row advance (5 or 2, then 1 or 2 more for the tax rows) lands on the row after
            ' the grand total, where the caller's next block begins.
            If pro_kijun_ssu = e_kijun_shokusuu.shokusyu Then
                subOutputDayTotal(RowCnt, decDayTotal, decKazei, decShsTot, decTanTot, prm_intCntTimeKbn, decTanNsTol, decTanTol)
                RowCnt += 5
            Else
                subOutputDayTotalRyoSsu(RowCnt, decDayTotal, decKazei, decShsTot, decTanTot, prm_intCntTimeKbn, decTanNsTol, decTanTol)
                RowCnt += 2
            End If

            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                RowCnt += 1
            Else
                RowCnt += 2
            End If

            prm_intMeisaiCnt = RowCnt

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the three subtotal rows for one time category: amount, head count and amount per
    ''' head, with right-aligned labels in column 2. Amounts sit in the amount column of each pair
    ''' (5, 7, …). Each unit price is the amount divided by the head count, rounded with
    ''' fncHasuShori in sisyagonyu mode, or 0 when the count is 0. Unit prices go into prm_decTan,
    ''' which writes through to the caller's array because arrays are reference types.
    ''' </summary>
    Protected Sub subOutputSubTotal( _
    ByVal prm_intRow As Integer, _
    ByVal prm_decSubTotal() As Decimal, _
    ByVal prm_decTan() As Decimal, _
    ByRef decTanNsTol As Decimal, ByRef decTanTol As Decimal)
        Dim ColCnt As Integer = 0
        Dim ColCTot As Integer
        Dim RowCnt As Integer = 0
        Dim decTanXAddr As Decimal = 0
        Dim decTanYAddr As Decimal = 0
        Dim TankaBeforeFlg As Boolean = False
        Dim decShokusu As Decimal = 0
        Dim decShokusuTot As Decimal = 0

        ColCTot = 0

        Try
            '集計開始行へ移動
            RowCnt = prm_intRow
            '列の初期化
            ColCTot = 4
            '金額小計処理

            ColCnt = 2
            subDataItemSet( _
          ColCnt, RowCnt, "金額小計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, 19, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)

            ColCnt = 2
            subDataItemSet( _
          ColCnt, RowCnt + 1, "食数小計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, 19, RowCnt + 1, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)

            ColCnt = 2
            subDataItemSet( _
          ColCnt, RowCnt + 2, "１食平均単価", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, 19, RowCnt + 2, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)

            subCellAlignHzn(ColCnt, RowCnt, ColCnt, RowCnt + 2, e_alm_hzn.right)

            For intNCount As Integer = 0 To pri_nyusyosya.Length - 1
                ' The subtotal column uses decShokusuTot as gathered so far, the heads of the
                ' categories to its left, and its unit price is added to decTanNsTol.
                If Not TankaBeforeFlg And pri_nyusyosya(intNCount).flg Then
                    ColCnt = ColCTot + 1
                    decTanXAddr = prm_decSubTotal(5)
                    subDataItemSet( _
                  ColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                    subDataItemSet( _
                  ColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusuTot), CType(&H70000000, xlColor))

                    If decShokusuTot > 0 Then
                        ' Example: a subtotal of 3000 over 10 + 20 = 30 heads gives 100.
                        decTanYAddr = decTanXAddr / decShokusuTot
                        decTanXAddr = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decTanYAddr, 0)
                        subDataItemSet( _
                      ColCnt, RowCnt + 2, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                        decTanNsTol = decTanNsTol + decTanXAddr
                    Else
                        subDataItemSet( _
                            ColCnt, RowCnt + 2, 0, _
                            CType(&H70000000, xlColor))
                    End If

                    TankaBeforeFlg = True
                    ColCTot = ColCTot + 2
                End If

                ColCnt = ColCTot + 1
                decTanXAddr = prm_decSubTotal(intNCount)
                subDataItemSet( _
              ColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                ' The head count comes from the ninzu values that subOutputData filled for this
                ' category.
                decShokusu = CDec(pri_nyusyosya(intNCount).ninzu)
                subDataItemSet( _
              ColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusu), CType(&H70000000, xlColor))
                decShokusuTot += decShokusu

                ' A zero count prints 0 and leaves prm_decTan at the 0 set by the caller's ReDim.
                If decShokusu > 0 Then
                    decTanYAddr = decTanXAddr / decShokusu
                    decTanXAddr = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decTanYAddr, 0)
                    subDataItemSet( _
                  ColCnt, RowCnt + 2, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                    prm_decTan(intNCount) = decTanXAddr
                Else
                    subDataItemSet( _
                            ColCnt, RowCnt + 2, 0, _
                            CType(&H70000000, xlColor))
                End If

                ColCTot = ColCTot + 2
            Next intNCount

            ' With no staff entry the subtotal column follows the fifth category and covers every
            ' head.
            If Not TankaBeforeFlg Then
                ColCnt = ColCTot + 1
                decTanXAddr = prm_decSubTotal(5)
                subDataItemSet( _
              ColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                subDataItemSet( _
              ColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusuTot), CType(&H70000000, xlColor))

                If decShokusuTot > 0 Then
                    decTanYAddr = decTanXAddr / decShokusuTot
                    decTanXAddr = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decTanYAddr, 0)
                    subDataItemSet( _
                  ColCnt, RowCnt + 2, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                    decTanNsTol = decTanNsTol + decTanXAddr
                Else
                    subDataItemSet( _
                            ColCnt, RowCnt + 2, 0, _
                            CType(&H70000000, xlColor))
                End If

                TankaBeforeFlg = True
                ColCTot = ColCTot + 2
            End If

            ' The loop always runs five times and the subtotal pair is always added once, so
            ' ColCTot is 16 here and the total amount lands in column 18.
            ColCnt = ColCTot + 2
            decTanXAddr = prm_decSubTotal(6)
            subDataItemSet( _
          ColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
            subDataItemSet( _
          ColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusuTot), CType(&H70000000, xlColor))

            ' The total unit price divides by every head counted, and it is added to decTanTol
            ' even when it is 0.
            If decShokusuTot > 0 Then
                decTanYAddr = decTanXAddr / decShokusuTot
                decTanXAddr = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decTanYAddr, 0)
            Else
                decTanXAddr = 0
            End If

            subDataItemSet( _
          ColCnt, RowCnt + 2, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
            decTanTol = decTanTol + decTanXAddr

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the day-total block of the head-count layout from the arrays gathered by
    ''' subOutputData: amount, heads, average per head, per-day unit price, one or two tax rows and
    ''' the grand total. When fncTaxRateMatchChk is True there is one tax row at offset 4 and the
    ''' grand total at 5; when it is False the second rate takes offset 5 and the grand total moves
    ''' to 6.
    ''' </summary>
    Protected Sub subOutputDayTotal( _
    ByVal prm_intRow As Integer, _
    ByVal prm_decDayTotal() As Decimal, _
    ByVal prm_decKazei(,) As Decimal, _
    ByVal prm_decShsTot() As Decimal, _
    ByVal prm_decTanTot() As Decimal, _
    ByVal prm_intCntTime As Integer, _
    ByRef decTanNsTol As Decimal, ByRef decTanTol As Decimal)
        Dim intColCnt As Integer = 0
        Dim RowCnt As Integer = 0
        Dim decTanXAddr As Decimal = 0
        Dim decTanYAddr As Decimal = 0
        Dim decKingaku10Tot As Decimal = 0
        Dim decKingaku8Tot As Decimal = 0
        Dim decShokusu As Decimal = 0
        Dim decShokusuTot As Decimal = 0
        Dim decKingaku As Decimal = 0
        Dim TankaBeforeFlg As Boolean = False
        Dim intCnt As Integer = 0
        ' The labels take the integer part of each rate, left-padded to two characters, so a rate
        ' of 8 prints with a leading space.
        Dim strRate10 As String = String.Format("消費税({0}%)", Int(pro_sys_inf.tax_rate(1)).ToString.PadLeft(2))
        Dim strRate8 As String = String.Format("消費税({0}%)", Int(pro_sys_inf.tax_rate(2)).ToString.PadLeft(2))
        Dim decKingakuTot As Decimal

        Try
            RowCnt = prm_intRow

            intCnt = 4

            subSetLineTop(1, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), False)

            subDataItemSet( _
                1, RowCnt + 2, "１", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subDataItemSet( _
                1, RowCnt + 3, "日", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

            intColCnt = 2
            subDataItemSet( _
                intColCnt, RowCnt, "金額合計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
            subDataItemSet( _
                intColCnt, RowCnt + 1, "食数合計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
            subDataItemSet( _
                intColCnt, RowCnt + 2, "１食平均単価", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
            subDataItemSet( _
                intColCnt, RowCnt + 3, "１日単価", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
            subDataItemSet( _
                intColCnt, RowCnt + 4, strRate10, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)

            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                subDataItemSet( _
                    intColCnt, RowCnt + 5, "総合計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
                subCellAlignHzn(intColCnt, RowCnt, intColCnt, RowCnt + 5, e_alm_hzn.right)
            Else
                subDataItemSet( _
                    intColCnt, RowCnt + 5, strRate8, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)

                subDataItemSet( _
                    intColCnt, RowCnt + 6, "総合計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
                subCellAlignHzn(intColCnt, RowCnt, intColCnt, RowCnt + 6, e_alm_hzn.right)
            End If

            ' Category columns show "-" in every tax and grand-total row; tax figures appear only
            ' in the total column.
            For intNCount As Integer = 0 To pri_nyusyosya.Length - 1
                If Not TankaBeforeFlg And pri_nyusyosya(intNCount).flg Then
                    intColCnt = intCnt + 1
                    decKingaku = prm_decDayTotal(5)
                    subDataItemSet( _
                      intColCnt, RowCnt, System.Convert.ToDouble(decKingaku), CType(&H70000000, xlColor))
                    ' The subtotal column's head count is the running total of the categories to
                    ' its left.
                    decShokusu = decShokusuTot
                    subDataItemSet( _
                      intColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusu), CType(&H70000000, xlColor))
                    If Not decShokusu = 0 Then
                        decTanYAddr = decKingaku / decShokusu
                        decTanXAddr = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decTanYAddr, 0)
                    Else
                        decTanXAddr = 0
                    End If
                    subDataItemSet( _
                      intColCnt, RowCnt + 2, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                    ' The per-day unit price here is decTanNsTol, the sum of the category subtotal
                    ' unit prices, rather than the day amount divided by heads.
                    subDataItemSet( _
                      intColCnt, RowCnt + 3, System.Convert.ToDouble(decTanNsTol), CType(&H70000000, xlColor))
                    subDataItemSet( _
                  intColCnt, RowCnt + 4, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                    subDataItemSet( _
                  intColCnt, RowCnt + 5, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                    If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                        subDataItemSet( _
                            intColCnt, RowCnt + 6, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                    End If
                    TankaBeforeFlg = True
                    intCnt = intCnt + 2
                End If
                intColCnt = intCnt + 1
                decKingaku = prm_decDayTotal(intNCount)
                subDataItemSet( _
                  intColCnt, RowCnt, System.Convert.ToDouble(decKingaku), CType(&H70000000, xlColor))
                decShokusu = prm_decShsTot(intNCount)
                subDataItemSet( _
                  intColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusu), CType(&H70000000, xlColor))
                decShokusuTot = decShokusuTot + decShokusu
                If Not decShokusu = 0 Then
                    decTanYAddr = decKingaku / decShokusu
                    decTanXAddr = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decTanYAddr, 0)
                Else
                    decTanXAddr = 0
                End If
                subDataItemSet( _
                  intColCnt, RowCnt + 2, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                ' The row below shows the sum of this column's category unit prices, so it can
                ' differ from the day amount divided by day heads shown just above.
                decTanXAddr = prm_decTanTot(intNCount)
                subDataItemSet( _
                  intColCnt, RowCnt + 3, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))

                subDataItemSet( _
              intColCnt, RowCnt + 4, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subDataItemSet( _
              intColCnt, RowCnt + 5, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                    subDataItemSet( _
                        intColCnt, RowCnt + 6, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                End If

                intCnt = intCnt + 2
            Next intNCount

            If Not TankaBeforeFlg Then
                intColCnt = intCnt + 1
                decKingaku = prm_decDayTotal(5)
                subDataItemSet( _
                  intColCnt, RowCnt, System.Convert.ToDouble(decKingaku), CType(&H70000000, xlColor))
                decShokusu = decShokusuTot
                subDataItemSet( _
                  intColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusu), CType(&H70000000, xlColor))
                If Not decShokusu = 0 Then
                    decTanYAddr = decKingaku / decShokusu
                    decTanXAddr = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decTanYAddr, 0)
                Else
                    decTanXAddr = 0
                End If
                subDataItemSet( _
                  intColCnt, RowCnt + 2, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
                subDataItemSet( _
                  intColCnt, RowCnt + 3, System.Convert.ToDouble(decTanNsTol), CType(&H70000000, xlColor))
                subDataItemSet( _
              intColCnt, RowCnt + 4, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subDataItemSet( _
              intColCnt, RowCnt + 5, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                    subDataItemSet( _
                        intColCnt, RowCnt + 6, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                End If

                TankaBeforeFlg = True
                intCnt = intCnt + 2
            End If

            intColCnt = intCnt + 2
            decKingaku = prm_decDayTotal(6)
            subDataItemSet( _
              intColCnt, RowCnt, System.Convert.ToDouble(decKingaku), CType(&H70000000, xlColor))
            decShokusu = decShokusuTot
            subDataItemSet( _
              intColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusu), CType(&H70000000, xlColor))
            If decShokusu > 0 Then
                decTanYAddr = decKingaku / decShokusu
                decTanXAddr = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, decTanYAddr, 0)
            Else
                decTanXAddr = 0
            End If
            subDataItemSet( _
              intColCnt, RowCnt + 2, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
            subDataItemSet( _
              intColCnt, RowCnt + 3, System.Convert.ToDouble(decTanTol), CType(&H70000000, xlColor))

            '課税対象金額
            decKingakuTot = prm_decKazei(1, 0) + prm_decKazei(1, 1) + prm_decKazei(1, 2) + prm_decKazei(1, 3) + prm_decKazei(1, 4)
            ' The taxable base is tax kind 1 summed over the five category positions; when the
            ' rates match, kind 2 is added so that a single line covers both. Example: a base of
            ' 1234 at a rate of 10 gives 123.4, which is passed to fncHasuShori in kirisute mode.
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                decKingakuTot += prm_decKazei(2, 0) + prm_decKazei(2, 1) + prm_decKazei(2, 2) + prm_decKazei(2, 3) + prm_decKazei(2, 4)
            End If

            decTanYAddr = decKingakuTot * (pro_sys_inf.tax_rate(1) / 100)
            decKingaku10Tot = pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, decTanYAddr, 0)
            subDataItemSet( _
                intColCnt, RowCnt + 4, System.Convert.ToDouble(decKingaku10Tot), CType(&H70000000, xlColor))

            ' When the rates differ, kind 2 is taxed separately at tax_rate(2) on its own row.
            If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                decKingakuTot = prm_decKazei(2, 0) + prm_decKazei(2, 1) + prm_decKazei(2, 2) + prm_decKazei(2, 3) + prm_decKazei(2, 4)
                decTanYAddr = decKingakuTot * (pro_sys_inf.tax_rate(2) / 100)
                decKingaku8Tot = pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, decTanYAddr, 0)
                subDataItemSet( _
                    intColCnt, RowCnt + 5, System.Convert.ToDouble(decKingaku8Tot), CType(&H70000000, xlColor))
            End If

            ' The grand total is the day total plus both tax amounts; decKingaku8Tot stays 0 when
            ' the rates match.
            decTanXAddr = decKingaku + decKingaku10Tot + decKingaku8Tot         '金額合計と消費税

            RowCnt += IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 5, 6)

            subDataItemSet( _
                intColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))

            ' Raising the row to row_max keeps the footnote from sitting above row_max + 1 when
            ' the block ends high on the page.
            If RowCnt < c_list.row_max Then
                RowCnt = c_list.row_max
            End If

            subDataItemSet( _
            1, RowCnt + 1, pri_conZaidayRyoShokuComment, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Amount-only subtotal: a single row with the category amounts, the subtotal column and the
    ''' total amount in column 18. No head count or unit price is computed, so prm_decTan,
    ''' decTanNsTol and decTanTol stay as they were.
    ''' </summary>
    Protected Sub subOutputSubTotalRyoSsu( _
    ByVal prm_intRow As Integer, _
    ByVal prm_decSubTotal() As Decimal, _
    ByVal prm_decTan() As Decimal, _
    ByRef decTanNsTol As Decimal, ByRef decTanTol As Decimal)
        Dim ColCnt As Integer = 0
        Dim ColCTot As Integer
        Dim RowCnt As Integer = 0
        Dim decTanXAddr As Decimal = 0
        Dim TankaBeforeFlg As Boolean = False
        Dim decShokusu As Decimal = 0

        ColCTot = 0

        Try
            '集計開始行へ移動
            RowCnt = prm_intRow
            '列の初期化
            ColCTot = 4
            '金額小計処理

            ColCnt = 2
            subDataItemSet( _
          ColCnt, RowCnt, "金額小計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, 19, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)

            subCellAlignHzn(ColCnt, RowCnt, ColCnt, RowCnt, e_alm_hzn.right)

            For intNCount As Integer = 0 To pri_nyusyosya.Length - 1
                ' Same column rule as the head-count subtotal: the subtotal amount (slot 5) goes
                ' before the first staff entry, or after the fifth when there is none.
                If Not TankaBeforeFlg And pri_nyusyosya(intNCount).flg Then
                    ColCnt = ColCTot + 1
                    decTanXAddr = prm_decSubTotal(5)
                    subDataItemSet( _
                  ColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))

                    TankaBeforeFlg = True
                    ColCTot = ColCTot + 2
                End If

                ColCnt = ColCTot + 1
                decTanXAddr = prm_decSubTotal(intNCount)
                subDataItemSet( _
                  ColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))

                ColCTot = ColCTot + 2
            Next intNCount

            If Not TankaBeforeFlg Then
                ColCnt = ColCTot + 1
                decTanXAddr = prm_decSubTotal(5)
                subDataItemSet( _
              ColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))

                TankaBeforeFlg = True
                ColCTot = ColCTot + 2
            End If

            ColCnt = ColCTot + 2
            decTanXAddr = prm_decSubTotal(6)
            subDataItemSet( _
          ColCnt, RowCnt, System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))
            subDataItemSet( _
          ColCnt, RowCnt + 1, System.Convert.ToDouble(decShokusu), CType(&H70000000, xlColor))

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Amount-only day total: row 0 holds the amounts, row 1 the tax at tax_rate(1), and row 2
    ''' either the grand total or the second tax, in which case the grand total moves to row 3.
    ''' </summary>
    Protected Sub subOutputDayTotalRyoSsu( _
    ByVal prm_intRow As Integer, _
    ByVal prm_decDayTotal() As Decimal, _
    ByVal prm_decKazei(,) As Decimal, _
    ByVal prm_decShsTot() As Decimal, _
    ByVal prm_decTanTot() As Decimal, _
    ByVal prm_intCntTime As Integer, _
    ByRef decTanNsTol As Decimal, ByRef decTanTol As Decimal)
        Dim intColCnt As Integer = 0
        Dim RowCnt As Integer = 0
        Dim decTanXAddr As Decimal = 0
        Dim decTanYAddr As Decimal = 0
        Dim decKingaku10Tot As Decimal = 0
        Dim decKingaku8Tot As Decimal = 0
        Dim decKingaku As Decimal = 0
        Dim TankaBeforeFlg As Boolean = False
        Dim intCnt As Integer = 0
        Dim strRate10 As String = String.Format("消費税({0}%)", Int(pro_sys_inf.tax_rate(1)).ToString.PadLeft(2))
        Dim strRate8 As String = String.Format("消費税({0}%)", Int(pro_sys_inf.tax_rate(2)).ToString.PadLeft(2))
        Dim decKingakuTot As Decimal

        Try
            RowCnt = prm_intRow

            intCnt = 4

            subSetLineTop(1, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), False)

            ' The column-1 marks sit on the first two rows here, two rows higher than in the
            ' head-count layout.
            subDataItemSet( _
                1, RowCnt, "１", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subDataItemSet( _
                1, RowCnt + 1, "日", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))

            intColCnt = 2
            subDataItemSet( _
                intColCnt, RowCnt, "金額合計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
            subDataItemSet( _
                intColCnt, RowCnt + 1, strRate10, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)

            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                subDataItemSet( _
                    intColCnt, RowCnt + 2, "総合計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
                subCellAlignHzn(intColCnt, RowCnt, intColCnt, RowCnt + 4, e_alm_hzn.right)
            Else
                subDataItemSet( _
                    intColCnt, RowCnt + 2, strRate8, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)

                subDataItemSet( _
                    intColCnt, RowCnt + 3, "総合計", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subSetLineTop(2, c_list.col_max, RowCnt, CType(&H1000000, AdvanceSoftware.VBReport7.BorderStyle), CType(&H70000008, xlColor), True)
                subCellAlignHzn(intColCnt, RowCnt, intColCnt, RowCnt + 5, e_alm_hzn.right)
            End If

            ' Category columns get "-" in every tax and grand-total row, as in the head-count
            ' layout.
            For intNCount As Integer = 0 To pri_nyusyosya.Length - 1
                If Not TankaBeforeFlg And pri_nyusyosya(intNCount).flg Then
                    intColCnt = intCnt + 1
                    decKingaku = prm_decDayTotal(5)
                    subDataItemSet( _
                      intColCnt, RowCnt, System.Convert.ToDouble(decKingaku), CType(&H70000000, xlColor))
                    subDataItemSet( _
                  intColCnt, RowCnt + 1, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                    subDataItemSet( _
                  intColCnt, RowCnt + 2, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                    If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                        subDataItemSet( _
                            intColCnt, RowCnt + 3, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                    End If
                    TankaBeforeFlg = True
                    intCnt = intCnt + 2
                End If
                intColCnt = intCnt + 1
                decKingaku = prm_decDayTotal(intNCount)
                subDataItemSet( _
                  intColCnt, RowCnt, System.Convert.ToDouble(decKingaku), CType(&H70000000, xlColor))
                subDataItemSet( _
              intColCnt, RowCnt + 1, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subDataItemSet( _
              intColCnt, RowCnt + 2, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                    subDataItemSet( _
                        intColCnt, RowCnt + 3, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                End If
                intCnt = intCnt + 2
            Next intNCount

            If Not TankaBeforeFlg Then
                intColCnt = intCnt + 1
                decKingaku = prm_decDayTotal(5)
                subDataItemSet( _
              intColCnt, RowCnt, System.Convert.ToDouble(decKingaku), CType(&H70000000, xlColor))
                subDataItemSet( _
              intColCnt, RowCnt + 1, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                subDataItemSet( _
              intColCnt, RowCnt + 2, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                    subDataItemSet( _
                        intColCnt, RowCnt + 3, "-", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                End If

                TankaBeforeFlg = True
                intCnt = intCnt + 2
            End If

            intColCnt = intCnt + 2
            decKingaku = prm_decDayTotal(6)
            subDataItemSet( _
              intColCnt, RowCnt, System.Convert.ToDouble(decKingaku), CType(&H70000000, xlColor))

            '課税対象金額
            decKingakuTot = prm_decKazei(1, 0) + prm_decKazei(1, 1) + prm_decKazei(1, 2) + prm_decKazei(1, 3) + prm_decKazei(1, 4)
            ' The tax is computed exactly as in subOutputDayTotal; only the rows it is written to
            ' differ.
            If pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                decKingakuTot += prm_decKazei(2, 0) + prm_decKazei(2, 1) + prm_decKazei(2, 2) + prm_decKazei(2, 3) + prm_decKazei(2, 4)
            End If

            decTanYAddr = decKingakuTot * (pro_sys_inf.tax_rate(1) / 100)
            decKingaku10Tot = pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, decTanYAddr, 0)
            subDataItemSet( _
                intColCnt, RowCnt + 1, System.Convert.ToDouble(decKingaku10Tot), CType(&H70000000, xlColor))

            If Not pro_clsCom.fncTaxRateMatchChk(pro_sys_inf) Then
                decKingakuTot = prm_decKazei(2, 0) + prm_decKazei(2, 1) + prm_decKazei(2, 2) + prm_decKazei(2, 3) + prm_decKazei(2, 4)
                decTanYAddr = decKingakuTot * (pro_sys_inf.tax_rate(2) / 100)
                decKingaku8Tot = pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, decTanYAddr, 0)
                subDataItemSet( _
                    intColCnt, RowCnt + 2, System.Convert.ToDouble(decKingaku8Tot), CType(&H70000000, xlColor))
            End If

            decTanXAddr = decKingaku + decKingaku10Tot + decKingaku8Tot         '金額合計と消費税

            ' The grand-total row is at offset 2 when the rates match and 3 otherwise, matching
            ' the labels written above.
            subDataItemSet( _
                intColCnt, RowCnt + IIf(pro_clsCom.fncTaxRateMatchChk(pro_sys_inf), 2, 3), System.Convert.ToDouble(decTanXAddr), CType(&H70000000, xlColor))

        Catch ex As ThrowException
            ex.subAddKeiro( _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException( _
                ex.Message, ex, _
                Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Class
