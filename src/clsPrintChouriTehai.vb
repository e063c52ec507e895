' Builds a sheet per menu date for one facility and menu branch. Each dish is listed with its
' foods, showing per-person amount, use and order amounts, supplier, cut style and heat-loss mark,
' with wrapped cooking-instruction lines printed beside the dish. The caller stores the conditions
' with subSetCondition; the clsBasePrint hooks then set the first item row and load the kozuke
' numbers, build and run the query, write the fixed headings and pass the rows to subOvrDataSet.
' subOvrDataSet buffers one date at a time in three shared fields (the header structure, the
' ordered row list and the instruction table keyed by dish number) while counting the rows that
' date needs. On each date change, and once after the last row, it grows the sheet if needed,
' writes the header and list and draws the closing line; between dates it also starts a new page
' and clears the buffers. subClearBuf has to run before subGetShsInfo, because it allocates the
' grade array that subGetShsInfo fills.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports AdvanceSoftware.VBReport7

''' <summary>
''' Derived from clsBasePrint, whose members such as pro_intRowCnt, subDataItemSet, subNewPage and
''' subSetRowStart do the actual cell writing; the Protected and Overridable members let a subclass
''' change column positions and the output steps.
''' </summary>
Public Class clsPrintChouriTehai
    Inherits clsBasePrint

#Region "フィールド"

#Region "入力エリア用フィールド"

    ''' <summary>
    ''' Print conditions stored by subSetCondition and read by the query, the heading code and the
    ''' row builder; srtCdtn is a structure, so fncGetCondition hands out a copy and a caller cannot
    ''' change the stored conditions through it.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

#End Region

#Region "出力データ用フィールド"

    ''' <summary>
    ''' Header buffer for the menu date being collected: date, event memo, per-grade headcounts and
    ''' totals. subClearBuf resets it and allocates its grade array, subGetShsInfo fills the counts
    ''' and subOvrOutputListHeader prints it.
    ''' </summary>
    Private pri_ListPrintInfoHead As srtPrintInfoHead = Nothing                 '印刷情報ヘッダオブジェクト
    ''' <summary>
    ''' Entries for the current date in print order, each a srtPrintInfo of kind ryo, shn or spc;
    ''' subOvrOutputListData writes one sheet row per entry, so the order of Add calls is the
    ''' printed order.
    ''' </summary>
    Private pri_ListPrintInfo As New ArrayList()                                '印刷情報オブジェクトリスト
    ''' <summary>
    ''' Wrapped instruction lines per dish, keyed by dish number with an ArrayList of strings as
    ''' value; Hashtable.Add throws if the same dish number is added a second time before
    ''' subClearBuf empties the table.
    ''' </summary>
    Private pri_ListPrintInfo_Chouri As New Hashtable()                         '印刷情報オブジェクトリスト(調理分)
    ''' <summary>
    ''' Rows the current date needs: for each dish the larger of its list rows and its instruction
    ''' lines, summed by subAddMeisaiCnt; subPageFormat inserts extra rows when this exceeds
    ''' pro_intRowMax.
    ''' </summary>
    Private pri_intMeisaiCnt As Integer                                         '明細件数

#End Region

    ''' <summary>
    ''' Comma-separated kozuke numbers for the facility's class, e.g. "3,7", placed inside an IN
    ''' list by fncOvrGetDataTable; stays empty when no master row matches.
    ''' </summary>
    Private pri_strTargetKozukeNo As String 'この献立に関係する個付番号

#End Region

#Region "プロパティ"

    '通常印刷用縦・横
    Protected pro_intRowMax As Integer = 55
    ''' <summary>
    ''' Row that receives the allergy comment in subPageFormat; pro_intRowMax above is the number of
    ''' item rows the template holds before rows must be inserted.
    ''' </summary>
    Protected pro_intRowFooter As Integer = 64
    ''' <summary>
    ''' Template layout values; the code here reads only row_start_item, as the first item row, and
    ''' col_max, as the right edge of every drawn line.
    ''' </summary>
    Private Enum c_list


        row_start_header = 1
        row_start_header_m = 7
        row_start_nin = 5
        row_start_item = 9

        row_footer = 64
        row_cnt_footer = 1

        row_max = 55
        col_max = 49
    End Enum

    ''' <summary>
    ''' Kind of a buffered entry: ryo is a dish heading made from 料理名, shn a food row made by
    ''' subSetListData, spc an empty filler made by fncSetSpaceMeisai; subOvrOutputListData decides
    ''' what to print from this value.
    ''' </summary>
    Protected Enum c_data_kbn
        ryo = 1
        shn = 2
        spc = 3
    End Enum

    ''' <summary>
    ''' Only the value 2 makes fncSetSpaceMeisai add filler rows; with any other value it adds none
    ''' and returns 0, so dishes are not padded out to their 明細数.
    ''' </summary>
    Protected pro_intMeisaiType As Integer = 2  '明細行設定(1:献立数 2:献立数×300percent)
    ''' <summary>
    ''' 1 makes subSetListData read the order amount from 発注量; any other value reads 発注量＿表示用, both
    ''' for single rows and for merged kozuke rows.
    ''' </summary>
    Protected pro_intHRyouType As Integer = 1   '発注量タイプ(1:物理値 2:換算値)

    ''' <summary>
    ''' Default header columns, copied into the overridable pro_intCol_* fields below.
    ''' </summary>
    Private Enum c_header_col

        school = 41
        print_date = 49
        ouin_offset = 0
    End Enum

    '行グループ数
    Protected Enum c_list_com
        row_start_header = 1
        row_start_header_m = 7
        row_start_nin = 5
        row_start_item = 9

        row_footer = 64
        row_cnt_footer = 1

        row_max = 55
        col_max = 49
    End Enum

    '行グループの列数
    Private Enum c_list_nin_col
        gakunen_start = 4
        gakunen_span = 2
        gakunen_cnt = 13

        sum = 30
        kansannin = 32
        gyouji = 36
    End Enum

    '列番号定数
    Private Enum c_list_col
        kon_nm = 1
        naiyou = 13
        hitoribun = 16
        hitoribun_tani = 19
        s_ryou = 20
        s_ryou_tani = 24
        h_ryou = 25
        h_ryou_tani = 29
        gyousha = 30
        kirikata = 33
        netsu = 37
        chouri = 38
    End Enum

    ''' <summary>
    ''' subOvrHeadItemSet takes the first field of each pair when fncGetOuinPrint is True and the _2
    ''' field otherwise; with these defaults both pairs hold 41 and 49, so the choice only changes
    ''' output when a subclass sets different values.
    ''' </summary>
    Protected pro_intCol_school As Integer = c_header_col.school        '施設列位置
    Protected pro_intCol_school_2 As Integer = c_header_col.school      '施設列位置(御飯超過)
    Protected pro_intCol_print_date As Integer = c_header_col.print_date    '印刷日列位置
    Protected pro_intCol_print_date_2 As Integer = c_header_col.print_date  '印刷日列位置(御飯超過)
    ''' <summary>
    ''' Passed to subHeadItemSetOuin_S together with column 36 and row 1.
    ''' </summary>
    Protected pro_dblCol_ouin_offset As Double = 0                      '押印・日付列位置

    ''' <summary>
    ''' When False, foods without the kozuke flag get dblNRyou = -1, which subOvrOutputListData
    ''' reads as "leave the 内容量 column blank"; when True they show 一人分量換算.
    ''' </summary>
    Protected pro_blnNRyou As Boolean = False               'N量印刷有無フラグ
    ''' <summary>
    ''' When False, subOvrOutputListData draws bottom borders down the unused rows of a short page;
    ''' when True it draws only the closing top line.
    ''' </summary>
    Protected pro_blnPrintLine As Boolean = True

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' The form goes to clsBasePrint; subSetCondition must still be called before printing, because
    ''' the query and headings read pri_srtCdtn.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

#End Region

#Region "サブルーチン"

    ''' <summary>印刷情報をセットする</summary>
    ''' <param name="prm_intSchoolNo">施設番号</param>
    ''' <param name="prm_strSchoolNm">施設名称</param>
    ''' <param name="prm_intEdaNo">献立枝番</param>
    ''' <param name="prm_strEdaNm">献立枝番名称</param>
    ''' <param name="prm_strDateS">対象献立日付(開始)</param>
    ''' <param name="prm_strDateE">対象献立日付(終了)</param>
    ''' <param name="prm_blnKozuke">個付内容量出力フラグ(True:出力 False:出力しない)</param>
    ''' <param name="prm_blnLinePrint">ライン印刷フラグ(True:印刷する False:印刷しない)</param>
    ''' <param name="prm_intOutputItem">0:初期値 1:純使用量出力 # 0-->初期値</param>
    ''' <remarks>印刷範囲指定情報をセットする</remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                                ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                                ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                                ByVal prm_blnKozuke As Boolean, ByVal prm_blnLinePrint As Boolean, _
                                ByVal prm_intOutputItem As Integer)
        ' Values are stored as given, without checks; the date strings reach the filter builder of
        ' pro_clsPrintFunc unchanged, and the flags are read later when data and headings are
        ' built.
        With pri_srtCdtn
            '施設設定
            .srtSchool.intNo = prm_intSchoolNo
            .srtSchool.strNm = prm_strSchoolNm

            '枝番設定
            .srtEda.intNo = prm_intEdaNo
            .srtEda.strNm = prm_strEdaNm

            '範囲設定
            .srtDate.strS = prm_strDateS
            .srtDate.strE = prm_strDateE

            '個付内容量出力
            .blnKozuke = prm_blnKozuke

            'ラインプリントフラグ
            .blnLinePrint = prm_blnLinePrint

            ' 1 selects net-use output (heading 純使用量 and a computed value for gram-based foods in
            ' subSetListData); any other value prints the stored 使用量.
            .intOutputItem = prm_intOutputItem
        End With
    End Sub

    ''' <summary>
    ''' Same as the nine-argument overload with intOutputItem set to 0, so the sheet shows the plain
    ''' 使用量 heading and values.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                                ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                                 ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                                  ByVal prm_blnKozuke As Boolean, ByVal prm_blnLinePrint As Boolean)

        subSetCondition(prm_intSchoolNo, prm_strSchoolNm, prm_intEdaNo, prm_strEdaNm, prm_strDateS, prm_strDateE, prm_blnKozuke, prm_blnLinePrint, 0)

    End Sub


    ''' <summary>入力条件返却</summary>
    ''' <returns>入力条件</returns>
    Protected Function fncGetCondition() As srtCdtn
        ' Returns a copy of the structure, so a subclass can read the conditions but its changes
        ' do not reach pri_srtCdtn.
        Return pri_srtCdtn
    End Function

    ''' <summary>オーバーライド前処理</summary>
    ''' <returns>戻り値(True:正常終了 False:異常終了)</returns>
    ''' <remarks>オーバーライド前処理を行う</remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        '例外処理開始
        Try

            '開始行番号を設定
            subSetRowStart(c_list.row_start_item)

            '対象個付番号取得処理
            subGetTargetKozukeNo()

            '戻り値にTrueを設定(正常終了)
            Return True

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>この献立に関係する個付番号を取得</summary>
    ''' <remarks>施設区分に該当する個付番号をカンマ区切りの文字列にする</remarks>
    Private Sub subGetTargetKozukeNo()

        ' Looks up the facility class of the chosen facility, then joins every 個付番号 of the kozuke
        ' master rows with that class into pri_strTargetKozukeNo in table order; fncOvrInitBefore
        ' runs this so the list exists before fncOvrGetDataTable builds its filter.
        Dim intSisetuKbn As Integer
        Dim strWhere As String
        Dim r As Integer

        '例外処理開始
        Try
            '施設区分取得
            intSisetuKbn = pro_clsPrintFunc.fncGetSstKbn(pri_srtCdtn.srtSchool.intNo)

            strWhere = ""

            strWhere = "施設区分 = " & intSisetuKbn
            ' Reset first so a second run does not append to the earlier list; with no matching
            ' rows it stays empty and the query keeps only non-kozuke foods.
            pri_strTargetKozukeNo = ""
            Using tblKozuke As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_koduke_set_base, "", strWhere)


                If tblKozuke.Rows.Count > 0 Then

                    For i As Integer = 0 To tblKozuke.Rows.Count - 1 Step 1
                        ' The value is parsed as an integer; a DBNull or non-numeric value throws
                        ' and is wrapped as ThrowException below.
                        r = Integer.Parse(tblKozuke.Rows(i)("個付番号"))

                        ' A comma goes before every entry but the first, e.g. rows 3, 7 and 12
                        ' give "3,7,12".
                        If i <> 0 Then pri_strTargetKozukeNo &= ","
                        pri_strTargetKozukeNo &= CStr(r)
                    Next
                End If
            End Using

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>オーバーライド用DataTable戻し関数</summary>
    ''' <returns>取得結果</returns>
    ''' <remarks>印刷用のデータを取得する</remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' Builds the filter from facility, branch and date range, adds the kozuke condition,
        ' optionally orders by 個付内容量, and runs the p_Print2_yti SQL with 明細数 added to its select
        ' list.
        Dim strWhere As String                  'Where句
        Dim strOrder As String                  'Order句
        Dim strSQL As String                    '取得用SQL
        Dim objSQl As clsDbSqlPri               'SQL組み立てオブジェクト

        Try

            strWhere = ""
            ' The shared helper produces the facility, branch and date-range conditions on
            ' T_献立予定食品.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品", _
                                                        pri_srtCdtn.srtSchool.intNo, _
                                                        pri_srtCdtn.srtEda.intNo, _
                                                        pri_srtCdtn.srtDate.strS, _
                                                        pri_srtCdtn.srtDate.strE)

            ' Keeps foods whose 個付フラグ is 0 plus kozuke foods whose 個付番号 is in the facility's list.
            ' With an empty list the parenthesis closes right after the first test, "AND
            ' (T_献立予定食品.個付フラグ = 0 )"; with "3,7" it becomes "AND (... = 0 OR (... = 1 AND ... IN
            ' (3,7)))".
            strWhere = strWhere & "AND (T_献立予定食品.個付フラグ = 0 " & _
                                  If(pri_strTargetKozukeNo = "", ")", _
                                  "OR (T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 IN (" & pri_strTargetKozukeNo & ")))") & Environment.NewLine

            strOrder = ""

            '個付チェックの状態によって並び順に個付内容量を追加
            If pri_srtCdtn.blnKozuke = True Then
                ' "order:" is a directive read by fncGetSqlString of clsDbSqlPri; subOvrDataSet
                ' merges kozuke rows only when they arrive one after another, so rows with equal
                ' 個付内容量 need to be adjacent.
                strOrder = "order:個付内容量"
            End If

            'データ取得用SQL文取得処理
            objSQl = New clsDbSqlPri()
            ' The same p_Print2_yti kind is queried again by fncGetShiyouRyou to total the amounts
            ' of merged kozuke rows.
            strSQL = objSQl.fncGetSqlString(e_data_kind.p_Print2_yti, _
                                            "", _
                                            strWhere, _
                                            "", _
                                            strOrder)

            ' String.Replace leaves the SQL unchanged when the text "SELECT KT.施設番号" is not
            ' present, and then the 明細数 column that subOvrDataSet reads from every row would not
            ' exist.
            strSQL = strSQL.Replace("SELECT KT.施設番号", "SELECT KT.施設番号, KR.明細数")

            '取得処理
            Return pro_clsDb.fncGetQueryData(strSQL, "")


            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>オーバーライド用ヘッダ項目セット関数</summary>
    ''' <remarks>印刷用のヘッダを設定する</remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        ' Writes the fixed page headings: an empty title at column 13 of row 1, then branch name,
        ' facility name, print date and page number on row 3, the seal area, and the use-amount
        ' heading on row 7.
        Dim c As Integer
        Dim r As Integer
        Dim strData As String

        Try

            '発注方法
            r = 1

            subHeadItemSetTitle(13, r, "")

            r = 3   '２段目
            subHeadItemSetItem(1, r, pri_srtCdtn.srtEda.strNm, False)
            ' IIf evaluates both arguments and returns Object, converted to Integer under Option
            ' Strict Off; the result chooses between the two column fields depending on
            ' fncGetOuinPrint.
            c = IIf(fncGetOuinPrint, pro_intCol_school, pro_intCol_school_2)
            subHeadItemSetItem(c, r, pri_srtCdtn.srtSchool.strNm, False)
            c = IIf(fncGetOuinPrint, pro_intCol_print_date, pro_intCol_print_date_2)
            subHeadItemSetPrintDate(c, r)
            subHeadItemSetPage(46, r)
            subHeadItemSetOuin_S(36, 1, pro_dblCol_ouin_offset)

            r = 7
            ' The heading follows intOutputItem so the label matches the value subSetListData puts
            ' in that column.
            If pri_srtCdtn.intOutputItem = 1 Then
                strData = "純使用量"
            Else
                strData = "使用量"
            End If
            subHeadItemSetItem(c_list_col.s_ryou, r, strData, False)
            If Not pro_sys_inf.netu Then
                ' The netsu column's heading is cleared when pro_sys_inf.netu is
                ' off, matching item rows that then print no mark.
                subHeadItemSetItem(c_list_col.netsu, r, "", False)
            End If

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw

            '例外発生
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>オーバーライドデータ出力用関数</summary>
    ''' <param name="prm_dt">印刷対象データ</param>
    ''' <remarks>データ出力を実行する</remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' Walks the rows, which must arrive grouped by 献立日 and then 料理番号. A new dish closes the
        ' previous one by padding it to its 明細数 and adding its size to pri_intMeisaiCnt, then
        ' buffers a heading and the dish's instruction lines. A new date first flushes and pages
        ' the previous date.
        Dim dtRow As DataRow
        Dim strKonDate As String
        Dim intRyoNo As Integer
        Dim intRenban As Integer
        Dim decKkUryo As Decimal
        Dim decHitoriBun As Decimal
        Dim blnKozuke As Boolean
        Dim intMeisaiSu As Integer
        Dim intK As Integer
        Dim strKonDateBef As String
        Dim intRyoNoBef As Integer
        Dim intRenbanBef As Integer
        Dim decKkUryoBef As Decimal
        Dim decHitoriBunBef As Decimal
        Dim intMeisaiSuBef As Integer
        Dim intKBef As Integer
        ' Slots used so far in the current dish, counted by changes of 料理内表示番号 and by filler rows;
        ' compared with 明細数 when the dish ends.
        Dim intKRow As Integer
        ' List rows buffered for the current dish, heading included; passed ByRef to
        ' subSetListData, which adds one for each food row.
        Dim intRyoMeisaiCnt As Integer
        ' Instruction lines of the current dish, from fncGetChouriShijiInfo; as a local it starts
        ' at 0 before the first dish.
        Dim intChoMeisaiCnt As Integer
        Dim intSpcKRow As Integer
        Dim srtWk As srtPrintInfo


        Try

            '印刷データ設定処理
            strKonDateBef = ""
            ' The previous-row keys start at values no real row has, so the first row always
            ' counts as a new date and a new dish.
            intRyoNoBef = -1
            intRenbanBef = -1
            decKkUryoBef = -1
            decHitoriBunBef = -1
            intMeisaiSuBef = 0
            intKBef = -1
            intRyoMeisaiCnt = 0
            srtWk = Nothing
            intSpcKRow = 0
            intKRow = 0

            For i As Integer = 0 To prm_dt.Rows.Count - 1 Step 1
                dtRow = prm_dt.Rows(i)

                ' Each column is parsed from the row; a DBNull or non-numeric value throws and is
                ' wrapped as ThrowException.
                strKonDate = dtRow.Item("献立日").ToString
                intRyoNo = Integer.Parse(dtRow.Item("料理番号"))
                intRenban = Integer.Parse(dtRow.Item("連番"))
                decKkUryo = Decimal.Parse(dtRow.Item("個付内容量"))
                decHitoriBun = Decimal.Parse(dtRow.Item("一人分量"))
                blnKozuke = Boolean.Parse(dtRow.Item("個付フラグ"))
                intMeisaiSu = Integer.Parse(dtRow.Item("明細数"))
                intK = Integer.Parse(dtRow.Item("料理内表示番号"))

                If strKonDate <> strKonDateBef Or intRyoNo <> intRyoNoBef Then
                    ' Pads the finished dish to its 明細数, e.g. 明細数 5 with 3 slots used adds 2 spc
                    ' rows; a zero or negative difference adds none. On the first row both values
                    ' are 0, so nothing is added and the next call adds 0.
                    intSpcKRow = fncSetSpaceMeisai(intMeisaiSuBef - intKRow)

                    '名称区分印刷包含行数
                    subAddMeisaiCnt(intRyoMeisaiCnt + intSpcKRow, intChoMeisaiCnt)
                    '献立日が変わった時の処理
                    If strKonDate <> strKonDateBef Then

                        '献立が変わった時とSheet1以外の時
                        If strKonDateBef <> "" Then
                            'ページ設定処理
                            subPageFormat()

                            'データ出力処理
                            subOutputData()

                            ' Runs while pri_intMeisaiCnt still holds the flushed date's count;
                            ' subClearBuf resets it only after the page break.
                            subNewPageLine(8, c_list.col_max, pro_intRowMax, pri_intMeisaiCnt, 0, False)

                            '改ページ処理
                            subNewPage("Sheet1")

                        End If
                        'バッファクリア
                        subClearBuf()

                        '一行目の処理
                        pri_ListPrintInfoHead.strKonDate = strKonDate
                        ' The event memo is taken from the first row of the date; later rows of
                        ' the same date are not consulted for it.
                        pri_ListPrintInfoHead.strGyouji = dtRow.Item("行事メモ").ToString
                        ' Needs the grade array that subClearBuf has just allocated. The date
                        ' string goes to an Integer parameter, so under Option Strict Off it must
                        ' convert to a number or the call throws.
                        subGetShsInfo(strKonDate)
                    End If
                    '料理行の処理
                    srtWk = fncCreatePrintInfo(dtRow.Item("料理名").ToString, c_data_kbn.ryo)
                    ' The dish number on the heading entry is the key subOvrOutputListData uses to
                    ' find this dish's instruction lines.
                    srtWk.intRyoNo = intRyoNo
                    pri_ListPrintInfo.Add(srtWk)
                    ' Starts at 1 for the heading row itself, and slot counting restarts for the
                    ' new dish.
                    intRyoMeisaiCnt = 1
                    intKRow = 0
                    ' Stores the wrapped instructions under the dish number and returns the line
                    ' count, 0 when the text is empty.
                    intChoMeisaiCnt = fncGetChouriShijiInfo(dtRow.Item("調理指示").ToString, intRyoNo)
                End If

                ' Each new 料理内表示番号 takes a slot, and a jump is filled with spc rows: after number
                ' 1 (intKRow 1), a row with number 4 makes intKRow 2, adds 2 filler rows and sets
                ' intKRow to 4.
                If strKonDate <> strKonDateBef Or intRyoNo <> intRyoNoBef Or intK <> intKBef Then
                    intKRow = intKRow + 1
                    '献立数の数だけの空白行を設定
                    If intK > intKRow Then
                        intSpcKRow = fncSetSpaceMeisai(intK - intKRow)
                        intRyoMeisaiCnt = intRyoMeisaiCnt + intSpcKRow
                        intKRow = intKRow + intSpcKRow
                    End If
                End If

                ' Non-kozuke rows, and every row when the kozuke option is off, print one by one.
                ' With the option on, a kozuke row prints only when date, dish, 連番, 個付内容量 or 一人分量
                ' differs from the previous row, and then shows amounts summed over all matching
                ' rows.
                If pri_srtCdtn.blnKozuke = False Or blnKozuke = False Then
                    subSetListData(dtRow, intRyoMeisaiCnt, False)
                Else
                    '個付チェックがONの場合新たなブロックを作る
                    If strKonDate <> strKonDateBef _
                        Or intRyoNo <> intRyoNoBef _
                        Or intRenban <> intRenbanBef _
                        Or decKkUryo <> decKkUryoBef _
                        Or decHitoriBun <> decHitoriBunBef Then

                        subSetListData(dtRow, intRyoMeisaiCnt, True)

                    End If
                End If

                ' Saved after every row, including kozuke rows that were merged away, so each
                ' comparison is against the row just read.
                strKonDateBef = strKonDate
                intRyoNoBef = intRyoNo
                intRenbanBef = intRenban
                decKkUryoBef = decKkUryo
                decHitoriBunBef = decHitoriBun
                intMeisaiSuBef = intMeisaiSu
                intKBef = intK

                ' A False result from the progress count stops the run at once, before the
                ' buffered date is written.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next

            ' Closes the last dish and flushes the last date the same way a date change does, but
            ' without a new page or clearing the buffers.
            intSpcKRow = fncSetSpaceMeisai(intMeisaiSuBef - intKRow)
            subAddMeisaiCnt(intRyoMeisaiCnt + intSpcKRow, intChoMeisaiCnt)


            'ページ書式設定
            subPageFormat()

            '最終データ出力
            subOutputData()
            subNewPageLine(8, c_list.col_max, pro_intRowMax, pri_intMeisaiCnt, 0, False)

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>バッファクリア</summary>
    ''' <remarks>印刷情報バッファを初期化する</remarks>
    Protected Overridable Sub subClearBuf()

        '例外処理開始
        Try

            '印刷情報ヘッダリスト生成
            pri_ListPrintInfoHead = Nothing
            ' Assigning Nothing to a structure resets all its fields to their defaults; the grade
            ' array is then allocated with indexes 0 to 13, so subGetShsInfo can add into it.
            pri_ListPrintInfoHead.srtShs = New srtShokusu(13) {}

            '印刷情報オブジェクトリストクリア
            pri_ListPrintInfo.Clear()

            ' The instruction table and row count are emptied together with the list, so the next
            ' date starts from zero and may reuse dish numbers as keys.
            pri_ListPrintInfo_Chouri.Clear()

            pri_intMeisaiCnt = 0

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "ファンクション"

    ''' <summary>印刷用オブジェクトの生成</summary>
    ''' <param name="prm_strKonNm">献立名称</param>
    ''' <param name="prm_intKbn">名称区分</param>
    ''' <returns>印刷用オブジェクト</returns>
    ''' <remarks>印刷用オブジェクトを返却する</remarks>
    Protected Function fncCreatePrintInfo(ByVal prm_strKonNm As String, ByVal prm_intKbn As c_data_kbn) As srtPrintInfo
        '例外処理開始
        Try

            'データオブジェクトは名称区分によって変わる
            Return New srtPrintInfo() With {.intKbn = prm_intKbn, _
                                            .strKonNm = prm_strKonNm}

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>不足明細の空行設定処理</summary>
    ''' <param name="prm_intSpcMeisaiCnt">空行数</param>
    ''' <returns>空行数</returns>
    ''' <remarks>空白行用の印刷オブジェクトを印刷オブジェクトリストに追加する</remarks>
    Protected Function fncSetSpaceMeisai(ByVal prm_intSpcMeisaiCnt As Integer) As Integer
        ' Appends prm_intSpcMeisaiCnt filler entries and returns how many were added; callers add
        ' the return value to their counters, so when pro_intMeisaiType is not 2 the counts stay
        ' in step by adding 0.
        Dim i As Integer
        Dim intSpcCnt As Integer
        Dim srtWk As srtPrintInfo

        '例外処理開始
        Try

            intSpcCnt = 0

            If pro_intMeisaiType = 2 Then

                For i = 1 To prm_intSpcMeisaiCnt Step 1

                    srtWk = fncCreatePrintInfo("", c_data_kbn.spc)
                    pri_ListPrintInfo.Add(srtWk)

                    intSpcCnt = intSpcCnt + 1
                Next

            End If

            'Spaceの行数を返す
            Return intSpcCnt

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>明細数加算処理()</summary>
    ''' <param name="prm_intRyoMeisaiCnt">料理明細数</param>
    ''' <param name="prm_intChoMeisaiCnt">調理指示明細数</param>
    ''' <remarks>明細数の加算を行う</remarks>
    Protected Sub subAddMeisaiCnt(ByVal prm_intRyoMeisaiCnt As Integer, ByVal prm_intChoMeisaiCnt As Integer)

        '例外処理開始
        Try
            ' A dish takes as many sheet rows as the longer of its list and its instruction text,
            ' because the instructions print beside the list; e.g. 4 list rows and 6 instruction
            ' lines add 6.
            Dim intSpcKRows As Integer
            '料理明細数を加算
            intSpcKRows = If(prm_intChoMeisaiCnt > prm_intRyoMeisaiCnt, prm_intChoMeisaiCnt, prm_intRyoMeisaiCnt)
            pri_intMeisaiCnt = pri_intMeisaiCnt + intSpcKRows

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>調理指示の取得と明細数</summary>
    ''' <param name="prm_strChouriShiji">調理指示文字列</param>
    ''' <param name="prm_intRyoNo">リストに追加するキー(料理番号)</param>
    ''' <returns>明細数</returns>
    ''' <remarks>調理指示を取得して明細数を返す</remarks>
    Protected Function fncGetChouriShijiInfo(ByVal prm_strChouriShiji As String, ByVal prm_intRyoNo As Integer)

        '例外処理開始
        Try
            ' Splits the instruction with fncGetNewLineText at a width of 32, stores the lines
            ' under the dish number and returns their count. The function has no As clause, so the
            ' Integer result comes back as Object.
            Dim strAry() As String
            Dim liShiji As ArrayList
            Dim i As Integer

            fncGetChouriShijiInfo = 0

            ' Returning early adds no table entry, so subOvrOutputListData finds no key and prints
            ' no instruction lines for that dish.
            If prm_strChouriShiji = "" Then

                Exit Function

            End If
            liShiji = New ArrayList

            '32文字を超えたとき次の行へ(手動)
            strAry = pro_clsCom.fncGetNewLineText(prm_strChouriShiji, 32)
            For i = 0 To strAry.Length - 1
                liShiji.Add(strAry(i))
            Next

            ' Throws if this dish number already has an entry for the current date.
            pri_ListPrintInfo_Chouri.Add(prm_intRyoNo, liShiji)
            fncGetChouriShijiInfo = liShiji.Count

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>詳細献立情報取得処理</summary>
    ''' <param name="prm_intKonDay">献立日</param>
    ''' <remarks>詳細献立情報を取得する</remarks>
    Protected Sub subGetShsInfo(ByVal prm_intKonDay As Integer)

        ' Fetches the planned detailed-menu entries for the date. Index 0 supplies the totals;
        ' entries from index 1 on are added into the slot of their grade number, so two entries
        ' for one grade sum, e.g. 30 and 28 give 58. A grade number outside 0 to 13 throws.
        Dim hsh_shs() As clsShard.srtShs
        Dim i As Integer
        Dim intGakunen_no As Integer

        '例外処理開始
        Try

            '詳細献立情報取得
            hsh_shs = pro_clsCom.fncGetShs(pri_srtCdtn.srtSchool.intNo, _
                                            pro_timeKbn, _
                                            pro_shokushuKbn, _
                                            pri_srtCdtn.srtEda.intNo, _
                                            prm_intKonDay, _
                                            e_kon_kind.yotei)

            '学年別実人数取得
            For i = 1 To hsh_shs.Length - 1
                intGakunen_no = hsh_shs(i).gakunen_no
                ' An empty grade name does not overwrite a name set by an earlier entry; only
                ' named slots are printed by subOvrOutputListHeader.
                If hsh_shs(i).gakunen_name <> "" Then
                    pri_ListPrintInfoHead.srtShs(intGakunen_no).strGakunen_nm = hsh_shs(i).gakunen_name
                End If
                pri_ListPrintInfoHead.srtShs(intGakunen_no).intJitu_nin += hsh_shs(i).jitu_nin


            Next

            '合計実人数取得
            pri_ListPrintInfoHead.intShsSum = hsh_shs(0).jitu_nin
            '合計換算人数取得()
            pri_ListPrintInfoHead.decShsKansan = hsh_shs(0).kan_nin
            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>データリストセット(通常)</summary>
    ''' <param name="prm_dtRow">取得データ行</param>
    ''' <param name="prm_intRyoMeisaiCnt">料理明細数</param>
    ''' <param name="prm_blnShuuyaku">集約指示</param>
    ''' <remarks>データリストに印刷用オブジェクトをセットする</remarks>
    Protected Sub subSetListData(ByVal prm_dtRow As DataRow, ByRef prm_intRyoMeisaiCnt As Integer, Optional ByVal prm_blnShuuyaku As Boolean = False)
        ' Turns one data row into a food entry, choosing which amount columns to read from the
        ' flags, appends it, and adds 1 to the caller's dish row count through the ByRef
        ' parameter.
        Dim srtWk As srtPrintInfo
        Dim strKey As String    '発注量の列名
        Dim blnFlg As Boolean   '一時的g変換を防ぐためのフラグ

        Dim dblsRyou As Double
        Dim decHalf As Decimal

        '例外処理開始
        Try

            '印刷用オブジェクトインスタンス生成
            srtWk = Nothing

            'データ設定
            '印刷用オブジェクトにデータ設定処理
            srtWk = fncCreatePrintInfo(prm_dtRow("呼び名").ToString, _
                                        c_data_kbn.shn)
            '再利用アレルギーフラグ
            srtWk.blnAlrFlg = False
            'アレルギーフラグ
            If Integer.Parse(prm_dtRow("アレルギーフラグ")) = 1 Or _
                    Integer.Parse(prm_dtRow("複合食品アレルギーフラグ")) = 1 Then
                ' Set when the food or a compound food carries an allergy flag; the list then
                ' prefixes the name with pub_strAryMark instead of ChrW(12288).
                srtWk.blnAlrFlg = True
            End If

            '個付内容量
            If Boolean.Parse(prm_dtRow("個付フラグ")) = False Then
                ' -1 marks "no content amount"; kozuke foods always show their 個付内容量 regardless of
                ' pro_blnNRyou.
                If pro_blnNRyou = False Then
                    srtWk.dblNRyou = -1
                Else
                    srtWk.dblNRyou = Double.Parse(prm_dtRow("一人分量換算"))
                End If
            Else
                srtWk.dblNRyou = Double.Parse(prm_dtRow("個付内容量"))
            End If

            '(一人分量単位1="g"の場合一人分量2(1は汎用予定)には汎用予定の分量が入る、処理を分ける) 
            If Integer.Parse(prm_dtRow("一人分量単位")) = 0 Then
                ' Unit code 0 means grams: the amount comes from 一人分量g and the unit prints as "g";
                ' other codes use 一人分量 and the unit name from the row.
                srtWk.dblHitoriBun = Double.Parse(prm_dtRow("一人分量g"))
                srtWk.strHitoriBunTani = "g"
            Else
                srtWk.dblHitoriBun = Double.Parse(prm_dtRow("一人分量"))
                srtWk.strHitoriBunTani = prm_dtRow("一人分量単位名").ToString
            End If

            '合計した値を使うかを判断
            If prm_blnShuuyaku = False Then

                blnFlg = False

                '純使用量の出力の場合
                If pri_srtCdtn.intOutputItem = 1 Then

                    '一人分量g単位の場合
                    If Integer.Parse(prm_dtRow("一人分量単位")) = 0 Then

                        ' Net use is computed only for gram-based foods when intOutputItem is 1;
                        ' every other single row prints 使用量 as stored.
                        blnFlg = True

                    End If

                End If

                If blnFlg = False Then

                    srtWk.dblSRyou = Double.Parse(prm_dtRow("使用量"))

                Else

                    ' Net use is per-person grams × converted headcount ÷ 使用量換算, rounded to 2
                    ' places in sisyagonyu mode; e.g. 10 × 100.5 ÷ 1200 gives 0.8375 before
                    ' rounding. The headcount comes from the header, which subGetShsInfo has
                    ' already filled for this date.
                    decHalf = Double.Parse(prm_dtRow("一人分量g")) * CDbl(pri_ListPrintInfoHead.decShsKansan)

                    dblsRyou = Double.Parse(prm_dtRow("使用量換算"))

                    ' A zero or negative 使用量換算 gives 0 instead of a division.
                    If dblsRyou > 0 Then

                        srtWk.dblSRyou = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, CDec(decHalf / dblsRyou), 2)

                    Else

                        srtWk.dblSRyou = 0

                    End If

                End If

            Else
                ' For a merged kozuke row the amount is the total of 使用量 over every row sharing
                ' this row's key, not this row's own value.
                srtWk.dblSRyou = fncGetShiyouRyou(prm_dtRow, "使用量")
            End If

            srtWk.strSRyouTani = prm_dtRow("使用量単位名").ToString

            srtWk.strKirikata = prm_dtRow("切り方名").ToString
            srtWk.blnNetsuFlg = Boolean.Parse(prm_dtRow("熱損耗フラグ"))

            '発注量が換算か物理値かで出力が変わる
            If pro_intHRyouType = 1 Then
                strKey = "発注量"
            Else
                strKey = "発注量＿表示用"
            End If

            ' The order amount follows the same single-or-merged rule as the use amount, from the
            ' column chosen by pro_intHRyouType.
            If prm_blnShuuyaku = False Then
                srtWk.dblHRyou = Double.Parse(prm_dtRow(strKey))
            Else
                srtWk.dblHRyou = fncGetShiyouRyou(prm_dtRow, strKey)
            End If

            srtWk.strHRyouTani = prm_dtRow("発注量単位名").ToString
            srtWk.strGyoNm = prm_dtRow("業者略称").ToString
            ' The gram value and unit code are kept with the entry but not printed by
            ' subOvrOutputListData; subclasses can reach them through fncGetListPrintInfo.
            srtWk.dblHitoriBunG = Double.Parse(prm_dtRow("一人分量g"))
            srtWk.intHitoriBunTaniCd = Integer.Parse(prm_dtRow("一人分量単位"))

            pri_ListPrintInfo.Add(srtWk)

            ' ByRef, so the caller's intRyoMeisaiCnt counts this food row.
            prm_intRyoMeisaiCnt = prm_intRyoMeisaiCnt + 1

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>集約データの使用量を取得する</summary>
    ''' <param name="prm_dtRow">集約用のキー行データ</param>
    ''' <param name="prm_strItemName">列名</param>
    ''' <returns>取得した使用量</returns>
    ''' <remarks>集約された使用量を取得する</remarks>
    Protected Function fncGetShiyouRyou(ByVal prm_dtRow As DataRow, ByVal prm_strItemName As String) As Double

        ' Sums one column over every p_Print2_yti row matching the key row's facility, time, meal
        ' kind, branch, date, 連番, 個付内容量 and 一人分量; e.g. three matching rows of 1.5 give 4.5, and no
        ' match gives 0.
        Dim strWhere As String
        Dim i As Integer
        Dim dtRow As DataRow                 '参照データロウ
        Dim dblShiyouRyou As Double         '使用量格納用

        '例外処理開始
        Try

            '戻り値初期化
            fncGetShiyouRyou = 0

            'Where句取得
            strWhere = fncGetSqlWhere(prm_dtRow, "T_献立予定食品", True)

            dblShiyouRyou = 0

            '集約データ取得
            Using dtData As DataTable = pro_clsDb.fncGetTblData(e_data_kind.p_Print2_yti, _
                                                        "", _
                                                        strWhere, _
                                                        "", _
                                                        "", _
                                                        "")

                For i = 0 To dtData.Rows.Count - 1 Step 1
                    dtRow = dtData.Rows(i)

                    dblShiyouRyou = dblShiyouRyou + Double.Parse(dtRow.Item(prm_strItemName))

                Next
            End Using

            fncGetShiyouRyou = dblShiyouRyou

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>キー用データ行からのWhere句設定</summary>
    ''' <param name="prm_dtRow">キーとなるデータ</param>
    ''' <param name="prm_strTblNm">テーブル名</param>
    ''' <param name="prm_blnShuuyaku">集約指示</param>
    ''' <returns>設定されたWhere文字列</returns>
    ''' <remarks>キーとなるデータからのWhere文字列を設定する</remarks>
    Private Function fncGetSqlWhere(ByVal prm_dtRow As DataRow, ByVal prm_strTblNm As String, ByVal prm_blnShuuyaku As Boolean) As String
        ' Builds the key filter with String.Format placeholders, {0} to {5} for the key values and
        ' {6} for the table name; numeric keys pass through Integer.Parse and the date has single
        ' quotes doubled before it is placed inside quotes.
        Dim strWhere As String              '汎用Where句格納用
        Dim strWhereWk As String            '追加Where作成用

        '例外処理開始
        Try

            strWhere = ""
            'Where句設定
            strWhere = "{6}.施設番号 = {0} " & Environment.NewLine
            strWhere = strWhere & "AND {6}.時間区分 = {1} " & Environment.NewLine
            strWhere = strWhere & "AND {6}.食種区分 = {2} " & Environment.NewLine
            strWhere = strWhere & "AND {6}.献立枝番 = {3} " & Environment.NewLine
            strWhere = strWhere & "AND {6}.献立日 = '{4}' " & Environment.NewLine
            strWhere = strWhere & "AND {6}.連番 = {5} " & Environment.NewLine

            strWhere = String.Format(strWhere, _
                                    Integer.Parse(prm_dtRow("施設番号")), _
                                    Integer.Parse(prm_dtRow("時間区分")), _
                                    Integer.Parse(prm_dtRow("食種区分")), _
                                    Integer.Parse(prm_dtRow("献立枝番")), _
                                    prm_dtRow("献立日").ToString.Replace("'", "''"), _
                                    Integer.Parse(prm_dtRow("連番")), _
                                    prm_strTblNm)

            strWhereWk = ""
            ' Without aggregation the filter pins one 個付番号; with it, rows match by 個付内容量 and 一人分量1
            ' instead, so kozuke sets with equal content and per-person amount are totalled
            ' together.
            If prm_blnShuuyaku = False Then
                strWhereWk = "AND {1}.個付番号 = {0} " & Environment.NewLine
                strWhereWk = String.Format(strWhereWk, _
                                        Integer.Parse(prm_dtRow("個付番号")), _
                                        prm_strTblNm)

            Else

                strWhereWk = "AND {1}.個付内容量 = {0} " & Environment.NewLine
                strWhereWk = String.Format(strWhereWk, _
                                        Double.Parse(prm_dtRow("個付内容量")), _
                                        prm_strTblNm)
                ' Appended after the first Format call, so {0} here is filled by the second Format
                ' with the key row's 一人分量.
                strWhereWk = strWhereWk & "AND T_献立予定食品.一人分量1 = {0} " & Environment.NewLine
                strWhereWk = String.Format(strWhereWk, _
                                        Double.Parse(prm_dtRow("一人分量")))


            End If

            Return strWhere & strWhereWk

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>ページ書式設定</summary>
    ''' <remarks>改ページを行い書式設定を行う</remarks>
    Private Sub subPageFormat()
        ' Writes the allergy comment in the footer row; when the date needs more than
        ' pro_intRowMax rows, calls subRowInsertCopied once per extra row, e.g. 60 rows with a
        ' maximum of 55 make 5 calls. It runs before subOutputData, so the rows exist when the
        ' list is written.
        Dim i As Integer
        '例外処理開始
        Try

            'アレルギーコメント
            subDataItemSet(c_list_col.kon_nm, pro_intRowFooter, pro_conAlrComment, False)

            '明細数が最大行数を超える場合は行を追加
            If pri_intMeisaiCnt > pro_intRowMax Then

                For i = pro_intRowMax + 1 To pri_intMeisaiCnt
                    subRowInsertCopied(1 + fncGetRowStart(), 2 + fncGetRowStart())
                Next
            End If

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>データ出力処理</summary>
    ''' <remarks>バッファの内容を吐き出す</remarks>
    Private Sub subOutputData()

        '例外処理開始
        Try

            'ヘッダ部の出力処理
            subOvrOutputListHeader()

            'リスト出力
            subOvrOutputListData()

            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>ヘッダリストデータ出力処理</summary>
    ''' <remarks>リストバッファの内容を吐き出す</remarks>
    Protected Overridable Sub subOvrOutputListHeader()

        ' Prints the date in Japanese form on row 2, then each named grade (name on row 5, count
        ' on row 6) from column 4 stepping by 2, and the totals and event memo on row 6. Unnamed
        ' slots are skipped without moving the column, so the printed grades stay packed to the
        ' left.
        Dim r As Integer
        Dim c As Integer
        Dim strWk As String
        '例外処理開始
        Try

            '印刷用文字列初期化
            strWk = ""

            '献立日印刷(Ｔ年Ｎ月Ｎ日（Ｍ）)
            r = 2
            strWk = pro_clsDate.fncGetYmdJp(pri_ListPrintInfoHead.strKonDate, True, True)
            subDataItemSet(c_list_col.kon_nm, r, strWk, False)

            '学年印刷
            c = 4
            ' Slot 0 of the grade array is never printed here.
            For i As Integer = 1 To pri_ListPrintInfoHead.srtShs.Length - 1
                If pri_ListPrintInfoHead.srtShs(i).strGakunen_nm = "" Then
                    Continue For
                End If
                r = 5
                subDataItemSet(c, r, pri_ListPrintInfoHead.srtShs(i).strGakunen_nm, False)

                r = 6
                subDataItemSet(c, r, pri_ListPrintInfoHead.srtShs(i).intJitu_nin)

                c = c + 2
            Next

            '人数印刷
            r = 6
            subDataItemSet(c_list_nin_col.sum, r, pri_ListPrintInfoHead.intShsSum)

            ' The Decimal converted headcount is turned into Double before it is written.
            subDataItemSet(c_list_nin_col.kansannin, r, CDbl(pri_ListPrintInfoHead.decShsKansan))


            r = 6

            subDataItemSet(c_list_nin_col.gyouji, r, pri_ListPrintInfoHead.strGyouji, False)


            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>リストデータ出力処理</summary>
    ''' <remarks>リストの出力を行う</remarks>
    Protected Overridable Sub subOvrOutputListData()

        ' Writes every buffered entry on its own sheet row from pro_intRowCnt. At each dish
        ' heading it first lets the previous dish end below its instruction lines if those were
        ' longer, draws a separator above the new dish, writes its instructions down from the
        ' heading row in column chouri, and restarts the per-dish counters.
        Dim r As Integer
        Dim c As Integer
        Dim srtWk As srtPrintInfo
        Dim strKonMei As String
        Dim blnGrouping As Boolean
        Dim strKeyword As String
        Dim i As Integer
        Dim intKRowSpc As Integer
        Dim intKRows As Integer
        Dim intKRowMaxC As Integer
        Dim hsh_Wk As ArrayList
        Dim intMeisaiSu As Integer
        '例外処理開始
        Try

            '印刷用文字列初期化
            strKonMei = ""
            blnGrouping = False

            For Each srtWk In pri_ListPrintInfo

                If srtWk.intKbn = c_data_kbn.ryo Then

                    ' The first dish on the page sits on the first item row and gets no separator
                    ' above it.
                    If pro_intRowCnt <> fncGetRowStart() Then
                        ' intKRows and intMeisaiSu still describe the previous dish here; with 6
                        ' instruction lines and 4 list rows, pro_intRowCnt moves down by 2.
                        subSetRowCnt(intKRows, intMeisaiSu)
                        subSetLineTop(c_list_col.kon_nm, c_list.col_max, pro_intRowCnt, 16777216, 1879048200, True)

                    End If

                    ' Instruction lines use their own counter r, so pro_intRowCnt still points at
                    ' the heading row for the list.
                    r = pro_intRowCnt
                    intKRows = 0
                    If pri_ListPrintInfo_Chouri.ContainsKey(srtWk.intRyoNo) Then
                        hsh_Wk = CType(pri_ListPrintInfo_Chouri(srtWk.intRyoNo), ArrayList)

                        For i = 0 To hsh_Wk.Count - 1
                            subDataItemSet(c_list_col.chouri, r, hsh_Wk(i).ToString, False)
                            r = r + 1
                        Next
                        intKRows = hsh_Wk.Count
                    End If

                    ' Reset here and incremented below for the heading row as well, so for each
                    ' dish it counts heading, food and filler rows.
                    intMeisaiSu = 0

                End If

                intMeisaiSu = intMeisaiSu + 1
                c = c_list_col.kon_nm
                Select Case (srtWk.intKbn)
                    Case c_data_kbn.ryo
                        ' Dish names are wrapped in 【】 and written with the grouping argument
                        ' True; food rows pass False.
                        strKonMei = "【" & srtWk.strKonNm & "】"
                        blnGrouping = True
                    Case c_data_kbn.shn
                        ' ChrW(12288) is the prefix when no allergy mark applies; flagged foods
                        ' get pub_strAryMark instead.
                        strKeyword = ChrW(12288)
                        If srtWk.blnAlrFlg = True Then
                            'アレルギーフラグON
                            strKeyword = pub_strAryMark
                        End If

                        strKonMei = strKeyword & srtWk.strKonNm
                        blnGrouping = False
                    Case c_data_kbn.spc
                        ' Filler rows write an empty name and keep the blnGrouping value of the
                        ' entry before them.
                        strKonMei = ""
                End Select

                subDataItemSet(c, pro_intRowCnt, strKonMei, blnGrouping)

                If srtWk.intKbn = c_data_kbn.shn Then
                    '内容量は設定されている場合のみ印字
                    If srtWk.dblNRyou <> -1 Then
                        ' -1 means no content amount, as set in subSetListData.
                        subDataItemSet(c_list_col.naiyou, pro_intRowCnt, srtWk.dblNRyou)
                    End If
                    subDataItemSet(c_list_col.hitoribun, pro_intRowCnt, srtWk.dblHitoriBun)
                    subDataItemSet(c_list_col.hitoribun_tani, pro_intRowCnt, srtWk.strHitoriBunTani, False)
                    subDataItemSet(c_list_col.s_ryou, pro_intRowCnt, srtWk.dblSRyou)
                    subDataItemSet(c_list_col.s_ryou_tani, pro_intRowCnt, srtWk.strSRyouTani, False)
                    subDataItemSet(c_list_col.h_ryou, pro_intRowCnt, srtWk.dblHRyou)
                    subDataItemSet(c_list_col.h_ryou_tani, pro_intRowCnt, srtWk.strHRyouTani, False)
                    subDataItemSet(c_list_col.gyousha, pro_intRowCnt, srtWk.strGyoNm, False)
                    subDataItemSet(c_list_col.kirikata, pro_intRowCnt, srtWk.strKirikata, False)
                    ' The mark prints only when pro_sys_inf.netu is on, in step with the heading
                    ' that subOvrHeadItemSet clears otherwise.
                    If pro_sys_inf.netu Then
                        If srtWk.blnNetsuFlg Then
                            '熱損耗フラグON
                            subDataItemSet(c_list_col.netsu, pro_intRowCnt, "*", False)
                        End If
                    End If

                End If

                pro_intRowCnt = pro_intRowCnt + 1
            Next

            ' Closes the last dish the same way a heading closes the one before it.
            subSetRowCnt(intKRows, intMeisaiSu)

            ' Only a page with fewer used rows than pro_intRowMax gets the closing line and, when
            ' pro_blnPrintLine is False, borders on the remaining rows.
            If pro_intRowCnt - fncGetRowStart() < pro_intRowMax Then

                subSetLineTop(c_list_col.kon_nm, c_list.col_max, pro_intRowCnt, 16777216, 1879048200, False)

                If Not pro_blnPrintLine Then
                    If Not pro_blnPrintLine Then
                        ' With 40 rows used and pro_intRowMax 55, the loop runs from 41 to 54,
                        ' drawing 14 bottom borders and advancing pro_intRowCnt by 14.
                        intKRowSpc = pro_intRowCnt - fncGetRowStart() + 1
                        For intKRowMaxC = intKRowSpc To pro_intRowMax - 1

                            subSetLineBottom(c_list_col.kon_nm, c_list.col_max, pro_intRowCnt, 0, 1879048200, True)
                            pro_intRowCnt += 1
                        Next
                    End If
                End If
            End If


            '例外補足処理
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception

            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Moves pro_intRowCnt down by the amount the instruction lines exceed the list rows of a dish,
    ''' e.g. 5 lines and 3 rows add 2; otherwise it leaves the counter unchanged.
    ''' </summary>
    Protected Sub subSetRowCnt(ByVal prm_intRowCnt_Shiji As Integer, ByVal prm_intRowCnt_Kon As Integer)
        Try

            If prm_intRowCnt_Shiji > prm_intRowCnt_Kon Then                                     '行数比較
                pro_intRowCnt += prm_intRowCnt_Shiji - prm_intRowCnt_Kon
            End If
        Catch ex As ThrowException

            '経路情報を追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
            '例外送出
            Throw
        Catch ex As Exception
            '例外オブジェクトをThrowExceptionでラップ
            Throw New ThrowException(ex.Message, ex, _
                                        System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                                        System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "構造体"

    ''' <summary>入力条件用構造体</summary>
    ''' <remarks>入力、印字条件をセットする構造体</remarks>
    Protected Structure srtCdtn
        Dim srtSchool As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        ''' <summary>
        ''' True makes subOvrDataSet merge kozuke rows and fncOvrGetDataTable order by 個付内容量.
        ''' </summary>
        Dim blnKozuke As Boolean
        Dim blnLinePrint As Boolean
        Dim intOutputItem As Integer
    End Structure

#End Region


#Region "構造体"

    ''' <summary>
    ''' One buffered sheet row. Dish headings set strKonNm and intRyoNo, fillers set only intKbn and
    ''' an empty name, and food rows set all the other fields.
    ''' </summary>
    Protected Structure srtPrintInfo

        Dim intKbn As c_data_kbn         '区分
        Dim strKonNm As String          '献立名
        Dim blnAlrFlg As Boolean        'アレルギーフラグ
        ''' <summary>
        ''' -1 means the content column is left blank.
        ''' </summary>
        Dim dblNRyou As Double          'N量
        Dim dblHitoriBun As Double      '一人分量
        Dim strHitoriBunTani As String      '一人分量単位
        Dim dblSRyou As Double          '使用量
        Dim strSRyouTani As String      '使用量単位
        Dim dblHRyou As Double          '発注量
        Dim strHRyouTani As String      '発注量単位
        Dim strKirikata As String       '切り方
        Dim strGyoNm As String          '業者名
        Dim blnNetsuFlg As Boolean      '熱損耗フラグ
        Dim intRyoNo As Integer         '料理番号(リストに追加するキー)
        Dim dblHitoriBunG As Double           '一人分量g値
        Dim intHitoriBunTaniCd As Integer     '一人分量単位コード

    End Structure

    ''' <summary>印刷用ヘッダーオブジェクト</summary>
    ''' <remarks>印刷用のヘッダーデータオブジェクト</remarks>
    Protected Structure srtPrintInfoHead
        ''' <summary>
        ''' srtShs is indexed by grade number, 0 to 13, once subClearBuf has allocated it; strWork
        ''' is set only through subSetPrintInfoHead_Work.
        ''' </summary>
        Dim strKonDate As String
        Dim srtShs() As srtShokusu
        Dim intShsSum As Integer
        Dim decShsKansan As Decimal
        Dim strGyouji As String
        Dim strWork As String
    End Structure

#End Region

#Region "ファンクション"

    ''' <summary>プリントバッファヘッダー情報を返却する</summary>
    ''' <returns>プリントバッファヘッダー情報</returns>
    Protected Function fncGetPrintInfoHead() As srtPrintInfoHead
        '返却処理
        Return pri_ListPrintInfoHead
    End Function

    ''' <summary>プリントバッファヘッダーの献立日情報をセットする</summary>
    ''' <param name="prm_strKonDate">献立日情報</param>
    Protected Sub subSetPrintInfoHead_KonDate(ByVal prm_strKonDate As String)
        ' fncGetPrintInfoHead returns a copy of the structure, but these setters change the
        ' buffered header itself, so subOvrOutputListHeader prints the new value.
        pri_ListPrintInfoHead.strKonDate = prm_strKonDate
    End Sub

    ''' <summary>プリントバッファヘッダーの行事メモ情報をセットする</summary>
    ''' <param name="prm_strGyouji">行事メモ情報</param>
    Protected Sub subSetPrintInfoHead_Gyouji(ByVal prm_strGyouji As String)
        pri_ListPrintInfoHead.strGyouji = prm_strGyouji
    End Sub

    ''' <summary>プリントバッファヘッダーの備考情報をセットする</summary>
    ''' <param name="prm_strWork">備考情報</param>
    Protected Sub subSetPrintInfoHead_Work(ByVal prm_strWork As String)
        pri_ListPrintInfoHead.strWork = prm_strWork
    End Sub

    ''' <summary>プリントバッファ情報を追加する</summary>
    ''' <param name="prm_srtPrintInfo">プリントバッファ情報</param>
    Protected Sub subAddPrintInfo(ByVal prm_srtPrintInfo As srtPrintInfo)
        ' Appends after the entries already buffered, so the entry prints in that position;
        ' pri_intMeisaiCnt is not changed by this call.
        pri_ListPrintInfo.Add(prm_srtPrintInfo)
    End Sub

    ''' <summary>プリントバッファ情報を返却する</summary>
    ''' <returns>プリントバッファ情報</returns>
    Protected Function fncGetListPrintInfo() As ArrayList
        '返却処理
        Return pri_ListPrintInfo
    End Function

    ''' <summary>
    ''' Returns the live instruction table, not a copy, so changes made through it affect what
    ''' subOvrOutputListData prints until subClearBuf empties it.
    ''' </summary>
    Protected Function fncGetListPrintInfoChouri() As Hashtable
        '返却処理
        Return pri_ListPrintInfo_Chouri
    End Function
#End Region

End Class
