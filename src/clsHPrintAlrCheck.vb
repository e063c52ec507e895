' Builds an allergy check sheet in which each page covers one resident and one menu date, listing
' the time slots, dishes and foods with per-person amounts and a mark on foods with an allergy
' flag. subSetCondition stores the filters in pro_srtCdtn, and fncOvrInitBefore then reads the
' length of the time-slot array, so the conditions must be set first. fncOvrGetDataTable selects
' the residents and subOvrHeadItemSet writes the fixed header. subOvrDataSet then loads each
' resident's menu rows, collects display entries in pri_ListPrintInfo and, at every date break,
' calls subPageFormat to size the template and subOutputData to fill it. The shared state in
' pri_TimeKbnNm, pri_OutTimeKbnAll, pri_ListPrintInfo and pro_intRowCnt ties these steps together.
Option Explicit On

Imports ComCalLib.clsEnum
Imports ComCalLib.clsBasePrint
Imports ComCalLib.clsShard
Imports ComCalLib.clsHPrintAlrCheck

''' <summary>
'''　アレルギーチェック表クラス
''' </summary>
''' <remarks></remarks>
Public Class clsHPrintAlrCheck
    Inherits clsBasePrint

    '============================================================================================
    '    定数定義
    '============================================================================================
    #Region "印刷情報構造体"
    ''' <summary>印刷項目種別</summary>
    Private Enum c_data_kbn
        ''' <summary>
        ''' Values 1 to 4 are relied on by the Select Case CInt(intKbn) branches in
        ''' subOutputListData, so renumbering changes how each entry is printed.
        ''' </summary>
        tmk = 1         '時間区分明細項目
        ''' <summary>
        ''' Extra entry made only for slots 6 and 7, holding just the slot's formal name and printed
        ''' as ＜name＞.
        ''' </summary>
        tmk_kei_other   '時間帯その他項目
        ryo             '料理明細項目
        shn             '食品明細項目
    End Enum

    ''' <summary>印刷情報格納用</summary>
    Private Structure srtPrintInfo
        ''' <summary>
        ''' One entry per printed line; subOutputListData writes the entries in list order.
        ''' </summary>
        Dim intKbn As c_data_kbn     '印刷項目種別
        Dim strKonNm As String      '献立名
        ''' <summary>
        ''' True when any of the six allergy flags of the food row equals pri_Allergy_Ari.
        ''' </summary>
        Dim blnAlrFlg As Boolean
        Dim dblHitoriBunG As Double
        ''' <summary>
        ''' Amount text followed by the unit name; it stays Nothing when the unit code is 0, and the
        ''' unit column is then left unwritten.
        ''' </summary>
        Dim strHitoriBun As String
        Dim intTaniCd As Integer
        ''' <summary>
        ''' Always set to an empty string before the entry is added.
        ''' </summary>
        Dim strBiko As String
        Dim shnKey As srtShnKey
        ''' <summary>
        ''' Set only on slot-heading and dish entries; food entries keep 0.
        ''' </summary>
        Dim intTimeKbn As Integer
        Dim intRyoNo As Integer
    End Structure
    #End Region

    #Region "帳票設定"
    ''' <summary>ヘッダー項目位置</summary>
    Private Enum c_header_col
        ''' <summary>
        ''' Columns for header cells; the row is passed by each caller (row 2 for the name; row 4
        ''' for the date, building and room).
        ''' </summary>
        title = 4
        shimei = 1
        shisetsu = 1
        date_YM = 1
        tou = 3
        heya = 5
        print_date = 14
        ouin = 12
    End Enum

    ''' <summary>明細項目位置 共通</summary>
    Protected Enum c_list
        ''' <summary>
        ''' row_start_header + row_max gives 5, the heading row of the upper band; row_start_item
        ''' (8) is the first detail row and matches subSetRowStart(8).
        ''' </summary>
        row_start_header = 2
        row_start_header_m = 7
        row_start_item = 8
        row_max = 3
        col_max = 16
        section_span = 6
    End Enum

    ''' <summary>
    ''' Each slot pair occupies a section time_interval (5) columns wide, so the dish-name column is
    ''' 1, 6 or 11 for span 0, 1 or 2.
    ''' </summary>
    Private Enum c_list_col
        time_syokusyu_selmenu = 1
        ryo_nm = 1
        tani = 2
        hitorig = 3
        biko = 4
        ''' <summary>
        ''' Also sizes the per-slot row counters: time_interval + 2 is 7, the highest slot code, so
        ''' slots 6 and 7 are indexed as time_interval + 1 and + 2.
        ''' </summary>
        time_interval = 5
    End Enum

    ''' <summary>一人分量等非表示区分</summary>
    Private Const pri_KyusyokuFlg_Ari As Integer = 1                    '給食有り
    Private Const pri_KyusyokuFlg_Nashi As Integer = 0                  '給食無し


    ''' <summary>アレルギー持ちフラグ 有り</summary>
    Private Const pri_Allergy_Ari As Integer = 1                        'アレルギー有り

    ''' <summary>空白行数</summary>
    Private Const pri_TopBottom_interval As Integer = 3                 '空白行数

    ''' <summary>料理項目:料理名が表示最大バイト数を越えた場合に下線を表示</summary>
    Private Const pri_RyoNmDispLenMax As Integer = 28

    #End Region

    ''' <summary>
    ''' Only the first element of intKojinCd and the length of intTimeKbn are read by this class.
    ''' </summary>
    Protected Structure srtCdtn
        Dim srtShisetsu As clsBasePrint.CdtnSub_No
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt
        Dim intTouNo As Integer
        Dim intHeyaNo As Integer
        Dim intAlrCd As Integer
        Dim intKojinCd() As Integer
        Dim intTimeKbn() As Integer
    End Structure
    Protected pro_srtCdtn As srtCdtn
    Protected pro_clsHPrintFunc As clsHPrintFunc

#Region " 変数宣言 "

    ''' <summary>クラス内変数 印刷情報リスト</summary>
    ''' <remarks></remarks>
    Private pri_ListPrintInfo As New ArrayList

    ''' <summary>クラス内変数 時間区分名称</summary>
    ''' <remarks></remarks>
    Private pri_TimeKbnNm() As String

    ''' <summary>クラス内変数 全時間区分を出力するか否かフラグ</summary>
    ''' <remarks></remarks>
    Private pri_OutTimeKbnAll As Boolean

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">呼び出し元フォーム</param>
    ''' <remarks></remarks>
    Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' プロパティをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String,
                               ByVal prm_intTouNo As Integer, ByVal prm_intHeyaNo As Integer, ByVal prm_intAlrCd As Integer, ByVal prm_intKojinCd() As Integer,
                               ByVal prm_intTimeKbn() As Integer)
        ' The arrays are kept as references, so later changes by the caller to those arrays show
        ' through here.
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.intTouNo = prm_intTouNo
        pro_srtCdtn.intHeyaNo = prm_intHeyaNo
        pro_srtCdtn.intAlrCd = prm_intAlrCd
        pro_srtCdtn.intKojinCd = prm_intKojinCd
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn
    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' Row 8 matches c_list.row_start_item, the first detail row that subPageFormat inserts
            ' around.
            Me.subSetRowStart(8)
            ' Slot names must be loaded before any page is built, because subOvrDataSet and
            ' subOutputListData index pri_TimeKbnNm.
            Call subSetTimeKbnNm()

            '全時間区分を出力するか否かフラグを設定
            pri_OutTimeKbnAll = True
            ' Exactly three selected slots switches the report to slots 1, 3 and 5 only: the menu
            ' query filters to them, subPageFormat drops the lower band, and the even-slot
            ' headings are blanked. A Nothing array throws here, and the handler wraps the
            ' exception.
            If pro_srtCdtn.intTimeKbn.Length = 3 Then
                pri_OutTimeKbnAll = False
            End If

            Return True
        Catch ex As ThrowException
            ' ThrowException instances get this method appended to their route and are rethrown;
            ' any other exception is wrapped in a new ThrowException. The same pattern repeats in
            ' every method.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim intShisetuHattyuNo As Integer
        Dim dtOutput As New DataTable

        Try
            ' The ordering-group number derived from the facility, not the facility number itself,
            ' is what the day work table is built from.
            intShisetuHattyuNo = Me.pro_clsCom.fncGetSisetuNoHattyuGrp(pro_srtCdtn.srtShisetsu.intNo)

            Call pro_clsCom.subSetDayWkKojinTbl(intShisetuHattyuNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, False, True, False)

            Dim strToday = Now.ToString("yyyyMMdd")
            ' Today's date, not the report range, feeds the history comparison, and only the first
            ' personal code is used; an empty code array fails on index 0.
            Dim strWhere = fncGetSqlWhere(pro_srtCdtn.srtShisetsu.intNo, strToday, False, True, pro_srtCdtn.intAlrCd, pro_srtCdtn.intTouNo, pro_srtCdtn.intHeyaNo, pro_srtCdtn.intKojinCd(0), True)

            'データ抽出
            Dim clsDb As New clsDbSqlKojin()
            ' The condition text is inserted into the j_kjn25 template and run against the master
            ' database.
            Dim strSql = clsDb.fncGetSqlString(e_data_kind.j_kjn25, "", strWhere, "", "")
            dtOutput = pro_clsDb.fncGetQueryData(strSql, "", e_db_kind.mst)

            Return dtOutput

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' WHERE句の作成
    ''' </summary>
    ''' <param name="prm_sisetu"></param>
    ''' <param name="prm_date"></param>
    ''' <param name="prm_taisyo_komi">食種:対象者込み対象の表示有無フラグ</param>
    ''' <param name="prm_spot_komi">食種:スポット込み対象の表示有無フラグ</param>
    ''' <param name="prm_alr_cd"></param>
    ''' <param name="prm_tou"></param>
    ''' <param name="prm_heya"></param>
    ''' <param name="prm_KojinCd"></param>
    ''' <param name="prm_rireki_ari">個人履歴のある者に限定する</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetSqlWhere(ByVal prm_sisetu As Integer, ByVal prm_date As String, ByVal prm_taisyo_komi As Boolean, ByVal prm_spot_komi As Boolean, ByVal prm_alr_cd As Integer _
                                    , Optional ByVal prm_tou As Integer = 0, Optional ByVal prm_heya As Integer = 0 _
                                    , Optional ByVal prm_KojinCd As Integer = 0, Optional ByVal prm_rireki_ari As Boolean = True) As String
        Dim clsDM As New clsDbMain

        ' Numbers are formatted straight into the SQL text; only integers reach this method.
        Dim strWhere As String = String.Format("M_個人情報.施設番号 = {0} ", prm_sisetu)

        ' A personal code above 0 replaces the building, room and allergy filters entirely.
        If prm_KojinCd > 0 Then
            '個人コードが指定されている場合
            strWhere += String.Format(" AND M_個人情報.個人コード= {0} ", prm_KojinCd)
        Else
            '棟番号
            If prm_tou > 0 Then
                strWhere += String.Format(" AND M_個人履歴.棟番号 = {0} ", prm_tou)
            End If
            '部屋番号
            If prm_heya > 0 Then
                strWhere += String.Format(" AND M_個人履歴.部屋番号 = {0} ", prm_heya)
            End If

            '該当アレルギー
            strWhere += " AND (M_個人履歴.アレルギー項目コード1{0} "
            strWhere += " OR M_個人履歴.アレルギー項目コード2{0} "
            strWhere += " OR M_個人履歴.アレルギー項目コード3{0} "
            strWhere += " OR M_個人履歴.アレルギー項目コード4{0} "
            strWhere += " OR M_個人履歴.アレルギー項目コード5{0} "
            strWhere += " OR M_個人履歴.アレルギー項目コード6{0}) "
            ' One substitution fills all six placeholders: an allergy code of 0 matches anyone
            ' with any allergy item above 0, while 12 would give "アレルギー項目コード1 = 12 OR … コード6 =
            ' 12".
            strWhere = String.Format(strWhere, If(prm_alr_cd = 0, " > 0 ", " = " + prm_alr_cd.ToString))

        End If

        '食種　対象者込み / スポット込み
        Dim strShokushu As String = 3.ToString
        ' The list always starts with 3 and gains 2 and/or 4; with the flags passed by
        ' fncOvrGetDataTable it becomes "3,4".
        If prm_taisyo_komi Then
            strShokushu += "," & 2.ToString
        End If
        If prm_spot_komi Then
            strShokushu += "," & 4.ToString
        End If
        strWhere += String.Format(" AND M_個人処理区分.処理種別 IN ({0}) ", strShokushu)

        If prm_rireki_ari Then
            ' Residents with no history row (NULL facility number after the join) are excluded
            ' when the flag is set.
            strWhere += " AND M_個人履歴.施設番号 IS NOT NULL "
        End If

        ' A tab is the only separator between the qualified conditions and the second block that
        ' follows, which uses unqualified column names.
        strWhere += vbTab
        strWhere += String.Format("施設番号={0} ", prm_sisetu) & Environment.NewLine
        strWhere += "AND ("
        ' Change date and one-digit slot are concatenated and compared as strings: an earlier
        ' change date passes for any slot, but on the same date only slot 1 passes this branch,
        ' because "…3" sorts after "…1234567" while "…1" sorts before it.
        strWhere += String.Format("(変更日+CAST(時間区分 AS NVARCHAR(1))<='{0}1234567' AND 処理種別 IN (2,3)) ", prm_date)
        strWhere += String.Format("OR (変更日='{0}'", prm_date)
        ' The same-date branch accepts slots 1 to 7; its process types are 3,4 with the spot flag
        ' and 2,3 without it.
        strWhere += String.Format(" AND 時間区分 IN (1,2,3,4,5,6,7) AND 処理種別 IN ({0}))", If(prm_spot_komi, "3,4", "2,3"))
        strWhere += ")"

        Return strWhere
    End Function


    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer = 2

            ' Only page-independent items go here; name, date, building and room are written per
            ' page by subOutputData.
            subHeadItemSetTitle(c_header_col.title, intRow - 1, "")                                                             '帳票名
            subHeadItemSetOuin_S(c_header_col.ouin, intRow - 1, 0.0, 0.0)
            intRow += 1
            subHeadItemSetItem(c_header_col.shisetsu, intRow, pro_srtCdtn.srtShisetsu.strNm, False)                             '施設名
            intRow += 1
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)                                                            '印刷日時

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rows of prm_dt are residents. For each resident, the menu rows come sorted by date, slot,
    ''' dish and display order, and a control break on date, slot or dish decides which heading
    ''' entries to add. Every date becomes one page, flushed either when the date changes or after
    ''' the resident's last row.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim strDataDate As String = ""
            Dim intOldTimeKbn As Integer = -1
            Dim intOldRyoNo As Integer = -1
            Dim strName As String = ""
            Dim strTou As String = ""
            Dim strHeya As String = ""
            Dim printInfo As srtPrintInfo = Nothing
            ' Bounds 0 to 7, indexed by slot code; each counts the rows a slot needs (dish, food
            ' and ＜other＞ rows, not slot headings).
            Dim lngPageMaisuCnt(c_list_col.time_interval + 2) As Long
            Dim lngPageMeisaiUpCnt As Long = 0
            Dim strTimeKbnNmSeishiki As String = String.Empty
            Dim strTimeKbnToriatsukai As String = String.Empty
            Dim strSyokushuName As String = String.Empty                 '時間 食種名
            Dim strKakkoStart As String = String.Empty                   '開始括弧
            Dim strKakkoEnd As String = String.Empty                     '終了括弧
            ' Incremented once per page written, not once per resident; it drives the page break
            ' between residents and the no-data flag.
            Dim intKojinCnt As Integer = 0                               '個人件数ADD 2014.1.22

            '------------------------------------------------------------------------------------------------------------- '時間 食種名 2015.6.26
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                ' Default slot 6 text used by a slot 7 heading until a slot 6 row is seen. It is
                ' reset per resident and again per date.
                strTimeKbnNmSeishiki = pri_TimeKbnNm(6) + "(なし)"
                ' Holds the slot 7 heading only while the combined heading is being built.
                strTimeKbnToriatsukai = ""
                Dim drKojin As DataRow = prm_dt.Rows(i)
                strName = drKojin("氏名").ToString
                strTou = drKojin("棟名").ToString
                strHeya = drKojin("部屋名").ToString

                Dim dtKojinKondateData As New DataTable
                ' Facility and personal code come from the resident row; the date range comes from
                ' the stored conditions.
                dtKojinKondateData = fncGetKojinKondateData(CType(drKojin("施設番号"), Integer), CType(drKojin("個人情報_個人コード"), Integer), pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)

                '個人の献立明細項目を取得する()
                For j As Integer = 0 To dtKojinKondateData.Rows.Count - 1
                    ' Starts a fresh sheet when a new resident begins after at least one page has
                    ' already been written, so the pages don't overlap.
                    If intKojinCnt > 0 And j = 0 Then               'シート切替 インデックスは必要 ADD 2014.1.22
                        Call subNewPage("Sheet1")
                    End If

                    Dim drKondate As DataRow = dtKojinKondateData.Rows(j)
                    Dim strSetsubiDate As String = drKondate("献立日").ToString
                    ' A null in these columns makes CStr or Parse throw, and the handler wraps the
                    ' exception.
                    Dim intTimeKbn As Integer = Integer.Parse(CStr(drKondate("時間区分")))
                    Dim intRyoNo As Integer = Integer.Parse(CStr(drKondate("献立料理番号")))


                    ' The first row always enters, because strDataDate starts empty.
                    If strSetsubiDate <> strDataDate Or intTimeKbn <> intOldTimeKbn Or intRyoNo <> intOldRyoNo Then
                        '献立日または時間区分または料理番号が変わった場合の処理

                        If strSetsubiDate <> strDataDate Then
                            '献立日が変わった場合の処理

                            If strDataDate <> "" Then
                                '初回以外

                                'ページフォーマット
                                Call subPageFormat(lngPageMaisuCnt, lngPageMeisaiUpCnt)

                                'ページデータ出力
                                Dim blnKeiSonotaFlg As Boolean = False
                                ' Both slot 6 and slot 7 having rows means slot 7 continues in
                                ' slot 6's column instead of restarting the band.
                                If lngPageMaisuCnt(c_list_col.time_interval + 1) > 0 And lngPageMaisuCnt(c_list_col.time_interval + 2) > 0 Then
                                    blnKeiSonotaFlg = True
                                End If
                                ' strDataDate still holds the previous date here, so the finished
                                ' page gets its own date; it is updated only after this row is
                                ' processed.
                                Call subOutputData(strName, strTou, strHeya, strDataDate, lngPageMeisaiUpCnt, blnKeiSonotaFlg)
                                intKojinCnt += 1
                                ' The new sheet is opened before the next date's entries are
                                ' written.
                                Call subNewPage("Sheet1")
                            End If

                            'シート変数初期化
                            intOldTimeKbn = -1
                            intOldRyoNo = -1
                            lngPageMeisaiUpCnt = 0
                            ReDim lngPageMaisuCnt(c_list_col.time_interval + 2)
                            ' Slot 6 default text is reset so a slot 7 heading never borrows slot
                            ' 6 text from another date.
                            strTimeKbnNmSeishiki = pri_TimeKbnNm(6) + "(なし)"
                            'フラグ初期化
                            pri_ListPrintInfo.Clear()
                        End If

                        If strSetsubiDate <> strDataDate Or intTimeKbn <> intOldTimeKbn Then
                            '献立日または時間区分が変わった場合の処理

                            '-------------------------------------------------------- '時間 食種名 2015.6.26
                            Select Case intTimeKbn
                                Case 6, 7

                                    strKakkoStart = "("
                                    strKakkoEnd = ")"

                                Case Else

                                    strKakkoStart = "　"
                                    strKakkoEnd = ""

                            End Select

                            strSyokushuName = drKondate("時間区分名正式").ToString + strKakkoStart + drKondate("食種区分").ToString + "："
                            strSyokushuName += drKondate("食種名").ToString + "　" + drKondate("献立枝番").ToString + "："
                            strSyokushuName += drKondate("献立枝番名").ToString + strKakkoEnd
                            '-------------------------------------------------------- '時間 食種名 2015.6.26

                            If intTimeKbn = 6 Then
                                ' The slot 6 heading is remembered and first shown as "…・<slot 7
                                ' name>(なし)"; a later slot 7 row on the same date replaces it with
                                ' slot 6 text "・" slot 7 text, or with the "(なし)" default if no
                                ' slot 6 row came first.
                                strTimeKbnNmSeishiki = strSyokushuName
                                strSyokushuName += "・" + pri_TimeKbnNm(7) + "(なし)"
                            ElseIf intTimeKbn = 7 Then
                                strTimeKbnToriatsukai = strSyokushuName
                                strSyokushuName = strTimeKbnNmSeishiki + "・" + strTimeKbnToriatsukai
                            End If

                            '時間区分名称行の明細追加
                            printInfo = fncCreatePrintInfo(strSyokushuName, c_data_kbn.tmk)
                            printInfo.intTimeKbn = intTimeKbn
                            pri_ListPrintInfo.Add(printInfo)

                            Select Case intTimeKbn
                                Case 6, 7

                                    strSyokushuName = drKondate("時間区分名正式").ToString
                                    ' The extra entry gives slots 6 and 7 a ＜name＞ row inside the
                                    ' shared column, and that row is counted toward the slot's
                                    ' height.
                                    printInfo = fncCreatePrintInfo(strSyokushuName, c_data_kbn.tmk_kei_other)
                                    pri_ListPrintInfo.Add(printInfo)
                                    lngPageMaisuCnt(intTimeKbn) += 1

                            End Select
                        End If

                        '料理名行の明細追加
                        printInfo = fncCreatePrintInfo(drKondate("料理名").ToString, c_data_kbn.ryo)
                        printInfo.intTimeKbn = intTimeKbn
                        printInfo.intRyoNo = intRyoNo
                        pri_ListPrintInfo.Add(printInfo)
                        ' Each dish header takes one row of its slot.
                        lngPageMaisuCnt(intTimeKbn) += 1

                    End If

                    '食品名行の明細追加
                    printInfo = fncCreatePrintInfo(drKondate("呼び名").ToString, c_data_kbn.shn)
                    ' Per-person grams are always shown; a non-numeric or null value throws.
                    printInfo.dblHitoriBunG = Double.Parse(CStr(drKondate("一人分量g")))
                    ' The unit column is compared as an object under late binding. Amount text is
                    ' re-parsed as Double, so "1.50" becomes "1.5" before the unit name is
                    ' appended.
                    If drKondate("一人分量単位") > 0 Then
                        printInfo.strHitoriBun = CStr(Double.Parse(CStr(drKondate("一人分量")))) & drKondate("一人分量単位名").ToString
                        printInfo.intTaniCd = Integer.Parse(CStr(drKondate("一人分量単位")))
                    End If
                    printInfo.strBiko = ""
                    printInfo.shnKey = fncCreateShnKey(drKondate)
                    printInfo.blnAlrFlg = False
                    ' A flag equal to 1 in any of the six allergy columns marks the food.
                    If Integer.Parse(CStr(drKondate("アレルギー有無1"))) = pri_Allergy_Ari _
                    OrElse Integer.Parse(CStr(drKondate("アレルギー有無2"))) = pri_Allergy_Ari _
                    OrElse Integer.Parse(CStr(drKondate("アレルギー有無3"))) = pri_Allergy_Ari _
                    OrElse Integer.Parse(CStr(drKondate("アレルギー有無4"))) = pri_Allergy_Ari _
                    OrElse Integer.Parse(CStr(drKondate("アレルギー有無5"))) = pri_Allergy_Ari _
                    OrElse Integer.Parse(CStr(drKondate("アレルギー有無6"))) = pri_Allergy_Ari Then
                        printInfo.blnAlrFlg = True
                    End If
                    pri_ListPrintInfo.Add(printInfo)
                    lngPageMaisuCnt(intTimeKbn) += 1

                    ' These keys drive the control break for the next row.
                    strDataDate = strSetsubiDate
                    intOldTimeKbn = intTimeKbn
                    intOldRyoNo = intRyoNo

                Next j

                ' A resident without menu rows produces no page and does not advance intKojinCnt.
                If dtKojinKondateData.Rows.Count > 0 Then

                    'ページフォーマット
                    Call subPageFormat(lngPageMaisuCnt, lngPageMeisaiUpCnt)

                    'ページデータ出力
                    Dim blnKeiSonotaFlg As Boolean = False
                    If lngPageMaisuCnt(c_list_col.time_interval + 1) > 0 And lngPageMaisuCnt(c_list_col.time_interval + 2) > 0 Then
                        blnKeiSonotaFlg = True
                    End If

                    Call subOutputData(strName, strTou, strHeya, strDataDate, lngPageMeisaiUpCnt, blnKeiSonotaFlg)
                    intKojinCnt += 1
                    'シート変数初期化
                    intOldTimeKbn = -1
                    intOldRyoNo = -1
                    ' Clearing the date makes the next resident's first row take the date-change
                    ' branch without flushing again, because that flush requires a non-empty date.
                    strDataDate = ""
                    lngPageMeisaiUpCnt = 0
                    ReDim lngPageMaisuCnt(c_list_col.time_interval + 2)
                    'フラグ初期化
                    pri_ListPrintInfo.Clear()
                End If

                'プログレスバー更新
                If Me.fncPrgrsBarCountUp() = False Then Return
            Next i

            ' Reached only when the loop completes; a False from the progress-bar count-up returns
            ' before this line.
            If intKojinCnt = 0 Then Me.pro_blnDataExistsFlg = False

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' 個人の献立明細項目を取得する()
    ''' </summary>
    ''' <param name="prm_intShisetuNo"></param>
    ''' <param name="prm_intKojinCode"></param>
    ''' <param name="prm_strDateS"></param>
    ''' <param name="prm_strDateE"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetKojinKondateData(ByVal prm_intShisetuNo As Integer, ByVal prm_intKojinCode As Integer, ByVal prm_strDateS As String, ByVal prm_strDateE As String) As DataTable
        Dim dtOutput As New DataTable

        Try
            '2015.03.05
            Dim strWhere As String = String.Empty
            Dim strSql As String = String.Empty
            Dim clsDb As clsDbSqlPri
            'WHERE条件設定
            strWhere = String.Format("KR.施設番号 = {0} ", prm_intShisetuNo.ToString)
            ' Quotes in the date strings are doubled before being placed inside the SQL literals.
            strWhere += String.Format(" AND KR.献立日 BETWEEN '{0}' AND '{1}' ", Replace(prm_strDateS, "'", "''"), Replace(prm_strDateE, "'", "''"))

            '時間区分 指定あり
            If pri_OutTimeKbnAll = False Then
                ' Indices 1 to 3 hold slots 1, 3 and 5; index 0 is never read.
                Dim ary(3) As Integer
                ary(1) = 1
                ary(2) = 3
                ary(3) = 5
                strWhere += String.Format(" AND WK.時間区分 IN({0},{1},{2}) ", ary(1).ToString, ary(2).ToString, ary(3).ToString)
            End If

            strWhere += String.Format(" AND WK.個人コード = {0} ", prm_intKojinCode.ToString)

            'データ抽出
            clsDb = New clsDbSqlPri
            ' The template's ORDER clause is cut at the first "ORDER", together with the character
            ' before it, and replaced by date, slot, dish number and in-dish display order; the
            ' control break in subOvrDataSet depends on that order. If the text lacks "ORDER",
            ' IndexOf returns -1 and Substring throws.
            strSql = clsDb.fncGetSqlString(e_data_kind.p_Print137, "", strWhere, "", "")

            '"ORDER"を探す
            Dim lngCnt As Integer = strSql.IndexOf("ORDER")
            '"ORDER"句を除く
            strSql = strSql.Substring(0, lngCnt - 1)
            '"ORDER"句結合(時間区分を追加)
            strSql += "ORDER BY WK.献立日, WK.時間区分, KR.料理番号, KS.料理内表示番号"

            dtOutput = pro_clsDb.fncGetQueryData(strSql, "", e_db_kind.mst)
            '-----------------------------------------------------------------------
            '終了処理
            '-----------------------------------------------------------------------
            Return dtOutput

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 印刷情報の生成
    ''' </summary>
    ''' <param name="prm_strKonNm">献立名</param>
    ''' <param name="prm_intKbn">データ種別</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 献立名とデータ種別を設定し、印刷情報を返す。
    ''' </remarks>
    Private Function fncCreatePrintInfo(ByVal prm_strKonNm As String, ByVal prm_intKbn As c_data_kbn) As srtPrintInfo
        Try
            ' Fields other than kind and name start at their defaults: 0, Nothing and False.
            Dim printInfo_wk As New srtPrintInfo

            With printInfo_wk
                .intKbn = prm_intKbn
                .strKonNm = prm_strKonNm
            End With

            Return printInfo_wk

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' ページフォーマット
    ''' </summary>
    ''' <param name="prm_RowCnt">印刷情報配列</param>
    ''' <param name="prm_RowCntUp">明細数更新用</param>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt() As Long, ByRef prm_RowCntUp As Long)
        Try

            Dim i, j, k, l As Long

            '給食のない時間区分の場合、印字行の削除を行う要設計
            If pri_OutTimeKbnAll = False Then
                ' With only slots 1, 3 and 5, 12 and 16 are passed to subRowDelete before any rows
                ' are inserted.
                Call subRowDelete(12, 16)
            End If

            ' j is the tallest of slots 1, 3 and 5, the upper band; for counts 5, 2 and 4 it is 5.
            j = IIf(prm_RowCnt(1) > prm_RowCnt(3), prm_RowCnt(1), prm_RowCnt(3))
            j = IIf(j > prm_RowCnt(5), j, prm_RowCnt(5))

            i = IIf(prm_RowCnt(2) > prm_RowCnt(4), prm_RowCnt(2), prm_RowCnt(4))
            ' i is the taller of slots 2 and 4 and of slot 6 plus slot 7, where slot 7 adds one
            ' more row for the gap left when it follows slot 6; for example, 3 and 2 give 3 + 2 +
            ' 1 = 6.
            i = IIf(i > (IIf(prm_RowCnt(c_list_col.time_interval + 1) > 0, prm_RowCnt(c_list_col.time_interval + 1), 0) +
                IIf(prm_RowCnt(c_list_col.time_interval + 2) > 0, prm_RowCnt(c_list_col.time_interval + 2) + 1, 0)),
                i, (IIf(prm_RowCnt(c_list_col.time_interval + 1) > 0, prm_RowCnt(c_list_col.time_interval + 1), 0) +
                IIf(prm_RowCnt(c_list_col.time_interval + 2) > 0, prm_RowCnt(c_list_col.time_interval + 2) + 1, 0)))

            If pri_OutTimeKbnAll = True Then
                '朝昼夕食が有る場合

                If i > 3 Then
                    'i,sの最大行数分ライン挿入処理
                    For k = 4 To i
                        ' The template holds three rows per band, so each row past the third
                        ' copies a row. The lower band is grown before the upper one, so the fixed
                        ' offset of 6 from the start row still lands in the lower band.
                        Call subRowInsertCopied(6 + fncGetRowStart() + 1, 6 + fncGetRowStart() + 2)
                    Next k
                End If
            End If
            If j > 3 Then
                'i,sの最大行数分ライン挿入処理
                For l = 4 To j
                    Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next l
            End If

            ' The upper-band height, at least row_max (3), is returned; subOutputListData places
            ' the lower band at row 8 + this + 3, e.g. 14 when it is 3, with its heading at 12.
            prm_RowCntUp = IIf(j > 3, j, c_list.row_max)


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' ページへのデータ出力
    ''' </summary>
    ''' <param name="prm_Name"></param>
    ''' <param name="prm_TouNm"></param>
    ''' <param name="prm_HeyaNm"></param>
    ''' <param name="prm_KonDate"></param>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <remarks></remarks>
    Private Sub subOutputData(ByVal prm_Name As String, ByVal prm_TouNm As String, ByVal prm_HeyaNm As String, ByVal prm_KonDate As String, ByVal prm_lngMeisaiCnt As Long, ByVal prm_blnKeiSonotaFlg As Boolean)

        Try
            '帳票項目部分出力
            'フォームに出力するデータをセットする
            Call subDataItemSet(c_header_col.shimei, 2, "氏名　" & prm_Name, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            ' The date cell combines the Japanese-style date with the weekday in brackets.
            Call subDataItemSet(c_header_col.date_YM, 4, _
            String.Format("{0}{1}", pro_clsDate.fncGetYmdJp(prm_KonDate, False, True), pro_clsDate.fncGetYoubiName(prm_KonDate, e_week_fmt.kakko)), False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            Call subDataItemSet(c_header_col.tou, 4, prm_TouNm, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            Call subDataItemSet(c_header_col.heya, 4, prm_HeyaNm, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            ' Header cells are filled first, then the detail list from pri_ListPrintInfo using the
            ' band height from subPageFormat.
            Call subOutputListData(prm_lngMeisaiCnt, prm_blnKeiSonotaFlg)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' ページへのリストデータ出力
    ''' </summary>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <remarks></remarks>
    Private Sub subOutputListData(ByVal prm_lngMeisaiCnt As Long, ByVal prm_blnKeiSonotaFlg As Boolean)
        Dim intSpanNo As Integer
        Dim intOldTimeKbn As Integer
        Dim intOldRyoNo As Integer
        Dim intSpanOffset As Integer
        Dim intCopyDai As Integer
        Dim intCopyAto As Integer
        Dim strDispLine As String
        Dim strAlrMark As String
        Dim printInfo As srtPrintInfo

        Try
            strDispLine = ""

            '入力エリア設定
            intOldTimeKbn = -1
            intOldRyoNo = -1
            intSpanNo = 0
            intSpanOffset = 0
            intCopyDai = 0
            intCopyAto = 0

            '-----------------------------------------------------------------------
            '項目配置
            '-----------------------------------------------------------------------

            For intTukiColof As Integer = 1 To 6
                ' Slots 1 and 2 share span 0, 3 and 4 span 1, and 5 and 6 span 2; odd slots use
                ' the upper band, even slots the lower.
                Select Case intTukiColof
                    Case 1, 2
                        intSpanNo = 0
                    Case 3, 4
                        intSpanNo = 1
                    Case Else
                        intSpanNo = 2
                End Select

                'ADD 2014.2.28 Start
                '一人g表示分
                Select Case intTukiColof
                    Case 1, 3, 5
                        '一人g表示
                        intCopyDai = c_list.row_start_header + c_list.row_max
                    Case 2, 4, 6, 7 '明細3行目
                        ' Even-slot headings sit two rows above the lower band's first row, e.g. 8
                        ' + 3 + 3 - 2 = 12. Case 7 is never reached, because this loop stops at 6.
                        intCopyAto = CInt(c_list.row_start_item + prm_lngMeisaiCnt + 3)
                        intCopyDai = intCopyAto - 2
                End Select

                'ADD 2014.2.28 End

                '項目配置　時間区分名称区分

                strDispLine = pri_TimeKbnNm(intTukiColof) & IIf(intTukiColof = 6, "・" & pri_TimeKbnNm(7), "")

                ' Default slot names are written first so empty slots still show a heading; slot
                ' entries later overwrite the same cell.
                If pri_OutTimeKbnAll = False Then
                    '指定時間区分以外の時間帯は印字しない
                    Select Case intTukiColof
                        Case 2, 4, 6, 7
                            strDispLine = ""

                    End Select
                End If

                Call subDataItemSet(c_list_col.ryo_nm + (intSpanNo * c_list_col.time_interval), intCopyDai, strDispLine, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

            Next intTukiColof

            For Each printInfo In pri_ListPrintInfo

                If printInfo.intKbn = c_data_kbn.tmk Then
                    '時間区分名称列出力

                    '最初の明細でない場合、前の区分最後に下線処理追加(料理名列を下線とする)　VBUP-3360　Ver.3.2.9.2(A) Start
                    If intOldTimeKbn = 6 And intOldTimeKbn <> -1 Then

                        ' When a new heading follows slot 6 content, a top line closes slot 6 at
                        ' the current row across the previous span's columns.
                        Call subSetLineTop(c_list_col.ryo_nm + intSpanOffset, intSpanOffset + c_list_col.time_interval - 1, pro_intRowCnt, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, AdvanceSoftware.VBReport7.xlColor), False)

                    End If
                    '最初の明細でない場合、前の区分最後に下線処理追加(料理名列を下線とする)　VBUP-3360　Ver.3.2.9.2(A) End

                    Select Case printInfo.intTimeKbn
                        Case 1, 2
                            intSpanNo = 0
                        Case 3, 4
                            intSpanNo = 1
                        Case Else
                            intSpanNo = 2
                    End Select

                    ' Headings normally move pro_intRowCnt to their band start; a slot 7 heading
                    ' after slot 6 instead skips one row and keeps slot 6's heading cell, so its
                    ' combined text overwrites that cell.
                    If prm_blnKeiSonotaFlg = False Or printInfo.intTimeKbn <> 7 Then
                        pro_intRowCnt = c_list.row_start_item

                        Select Case printInfo.intTimeKbn
                            Case 1, 3, 5
                                intCopyDai = c_list.row_start_header + c_list.row_max
                            Case 2, 4, 6, 7
                                pro_intRowCnt += prm_lngMeisaiCnt + 3
                                intCopyDai = pro_intRowCnt - 2
                        End Select

                    Else
                        pro_intRowCnt += 1
                    End If
                    ' Resetting the dish number suppresses the separator above the first dish of
                    ' each slot.
                    intOldRyoNo = -1
                    strDispLine = printInfo.strKonNm

                    Call subDataItemSet(c_list_col.ryo_nm + (intSpanNo * c_list_col.time_interval), intCopyDai, strDispLine, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                    '-------------------------------------------------------------------------------------------------------- '時間 食種名 2015.6.26
                End If

                ' The offset stays fixed for all entries until the next heading.
                intSpanOffset = (intSpanNo * c_list_col.time_interval)

                'データ区間上部線描画 時間区分セパレータ時も描画 VBUP-3262(A)
                If (printInfo.intKbn = c_data_kbn.ryo And intOldRyoNo <> -1) Then
                    ' A top border goes above every dish except the first in its slot.
                    Call subSetLineTop(c_list_col.ryo_nm + intSpanOffset, intSpanOffset + c_list_col.time_interval - 1, pro_intRowCnt, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, AdvanceSoftware.VBReport7.xlColor), True)
                End If
                'データ区間上部線描画 時間区分セパレータ時も描画 VBUP-3262(A)

                Select Case CInt(printInfo.intKbn)
                    ' Formats by kind: headings get a trailing space, ＜other＞ rows angle brackets,
                    ' dishes 【】, and foods an allergy mark or two full-width spaces in front.
                    Case 1
                        strDispLine = printInfo.strKonNm & "　"
                    Case 2
                        strDispLine = "＜" & printInfo.strKonNm & "＞"
                    Case 3
                        strDispLine = "【" & printInfo.strKonNm & "】"
                    Case 4
                        strAlrMark = "　　"
                        If printInfo.blnAlrFlg Then
                            strAlrMark = "　" + clsShard.pub_strAryMark
                        End If
                        strDispLine = strAlrMark & printInfo.strKonNm
                End Select

                If printInfo.intKbn <> c_data_kbn.tmk Then
                    'データ名出力

                    Call subDataItemSet(c_list_col.ryo_nm + intSpanOffset, pro_intRowCnt, strDispLine, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                    '料理名が給食名表示MAX値を超えた場合、下線処理追加
                    If printInfo.intKbn = c_data_kbn.ryo And pro_clsCom.fncGetLenB(strDispLine) > pri_RyoNmDispLenMax Then
                        ' Dish text longer than pri_RyoNmDispLenMax (28) bytes gets
                        ' subSetLineRight on that cell.
                        Call subSetLineRight(c_list_col.ryo_nm + intSpanOffset, pro_intRowCnt, pro_intRowCnt, CType(0, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, AdvanceSoftware.VBReport7.xlColor))
                    End If

                End If

                If printInfo.intKbn = c_data_kbn.shn Then
                    '食品情報出力

                    Call subDataItemSet(c_list_col.hitorig + intSpanOffset, pro_intRowCnt, printInfo.dblHitoriBunG, CType(1879048192, AdvanceSoftware.VBReport7.xlColor))

                    ' The unit text is written only when a unit code was set on the food row.
                    If printInfo.intTaniCd > 0 Then
                        Call subDataItemSet(c_list_col.tani + intSpanOffset, pro_intRowCnt, printInfo.strHitoriBun, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                    End If
                    Call subDataItemSet(c_list_col.biko + intSpanOffset, pro_intRowCnt, printInfo.strBiko, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
                End If

                Select Case CInt(printInfo.intKbn)
                    Case 1
                        ' The last slot is tracked for the slot 6 closing line, and the last dish
                        ' number for the dish separators.
                        intOldTimeKbn = printInfo.intTimeKbn
                    Case 3
                        intOldRyoNo = printInfo.intRyoNo
                End Select

                ' Heading entries write to their own cells and use no detail row; all other
                ' entries advance one row.
                If printInfo.intKbn <> c_data_kbn.tmk Then
                    pro_intRowCnt += 1
                End If

            Next printInfo

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 給食時間区分名称を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetTimeKbnNm()
        Try
            ' Indices 0 to 7 are indexed by slot code; a code above 7 in the table throws, and any
            ' slot missing from the table stays Nothing, which concatenates as an empty string.
            ReDim pri_TimeKbnNm(7)

            Using dtTimeKbn As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_timekbn, "", "", "", "", "", e_db_kind.mst)

                For i As Integer = 0 To dtTimeKbn.Rows.Count - 1
                    pri_TimeKbnNm(CType(dtTimeKbn.Rows(i)("時間区分"), Integer)) = dtTimeKbn.Rows(i)("時間区分名正式").ToString.Trim
                Next i

            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

End Class
