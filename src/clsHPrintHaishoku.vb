' Builds a paged spreadsheet report of meal counts for one facility and menu branch across a run
' of days, with a new sheet for each day and time division whose resident query returns rows, and
' another whenever eleven building/room columns are full. fncOvrGetDataTable supplies one row per
' day. subOvrDataSet walks those days and the selected time divisions, queries residents through
' subSetSqlString and fncGetSqlWhere, and writes each building/room as a column. subGetSyokusyuKbn
' lays out the rows (meal types, then six fixed items) and zeroes the shared counter arrays by
' re-dimensioning them. subSetSyokusyuSum counts the total column up front, subSetShnINfo adds to
' the column counts row by row, and subSetTotal writes the totals.
Imports ComCalLib.clsEnum
Imports AdvanceSoftware.VBReport7

''' <summary>
''' Sheet layout: rows 1 to 3 are the header, row 5 holds building names and row 6 room names. Items
''' start at row 7, with labels in column 1, totals in column 2 and one building/room per column
''' from 3 to 13.
''' </summary>
Public Class clsHPrintHaishoku
    Inherits clsBasePrint

    Protected pro_clsHPrintFunc As clsHPrintFunc                        '帳票用関数
    ''' <summary>
    ''' Labels of the six fixed rows. Indexes 0 to 3 are the stop kinds counted per person, 4 is the
    ''' delivered count derived as 5 minus the sum of 0 to 3, and 5 is the resident count. Its
    ''' length (6) also sizes the counter arrays and enters the item count in subGetSyokusyuKbn.
    ''' </summary>
    Private pri_strMongon() As String = {"食止め", "欠食", "外泊止め", "禁食", "配食数", "入所者数"}
    '
    Private pri_strMongon_pos(5) As String         '項目の固定の位置
    ''' <summary>
    ''' Per-column counts for the fixed items, indexed like pri_strMongon; zeroed on every room
    ''' change by subGetSyokusyuKbn mode 5, so each cell shows one room's count.
    ''' </summary>
    Private pri_intMongon() As Integer              '配食項目
    ''' <summary>
    ''' Fixed-item counts for the current sheet's columns; zeroed by mode 4 at each new sheet. The
    ''' written total column uses pri_intKoteiSum instead.
    ''' </summary>
    Private pri_intMongonSum() As Integer           '配食項目集計
    ''' <summary>
    ''' Fixed-item totals for the whole query, filled before any column by subSetSyokusyuSum and
    ''' written to column 2 by subSetTotal. Mode 6 zeroes them and mode 4 does not, so a sheet
    ''' opened for column overflow repeats the same totals.
    ''' </summary>
    Private pri_intKoteiSum() As Integer            '集計用
    ''' <summary>
    ''' Per-room count for each meal type, indexed by meal-type number rather than by row; zeroed by
    ''' mode 3 when the room changes.
    ''' </summary>
    Private pri_intSyokusyuKbn() As Integer         '食種区分
    ''' <summary>
    ''' Per-sheet count for each meal type, indexed by meal-type number; zeroed by modes 2 and 4.
    ''' </summary>
    Private pri_intSyokusyuKbnTotal() As Integer    '食種区分集計
    ''' <summary>
    ''' Whole-query totals per meal type, indexed by meal-type number; filled by subSetSyokusyuSum,
    ''' written to column 2 and zeroed by mode 6.
    ''' </summary>
    Private pri_intSyokusyuKbnSum() As Integer      '集計用
    ''' <summary>
    ''' Zero-based data column counter, where the sheet column is col_start_name (3) plus this
    ''' value. It starts at -1, so the first building/room change moves it to 0.
    ''' </summary>
    Private pri_col_offset As Integer = -1
    ''' <summary>
    ''' Sheet row of each meal type, indexed by meal-type number. Numbers missing from the
    ''' facility's list stay 0, and subSetTotal skips them.
    ''' </summary>
    Private pri_row_pos() As Integer                '食種区分の行位置
    ''' <summary>
    ''' Sized like pri_row_pos but indexed by list position, holding the meal-type number;
    ''' subSetTotal reads only its length, as the loop bound.
    ''' </summary>
    Private pri_row_pos_nm() As Integer             '集計用
    Private pri_KyusyokuFlg_Ari As Integer = 1
    ''' <summary>
    ''' 表示 flag per time division (index 0 to 7) from the facility's time master. When a selected
    ''' division's flag is False, subOvrDataSet prints that day only if a menu exists for it.
    ''' </summary>
    Private pri_ShisetuKyusyoku(7) As Boolean
    ''' <summary>処理種別（taisyo_ari, taisyo_nasi, spot_ari）と個人処理区分（その他）</summary>
    Private Enum e_syori_kbn
        ''' <summary>
        ''' Values 2 to 4 are matched against 処理種別 in fncGetSqlWhere. Values 2, 12, 20 and 31 to 33
        ''' are matched against each row's 個人処理区分, and only values below spot (20), that is 2 and
        ''' 12, are filtered by the resident's meal schedule. taisyo_nasi and taisyo share the value
        ''' 2.
        ''' </summary>
        taisyo_nasi = 2     '処理種別 退所
        taisyo_ari = 3      '処理種別 状況変更
        spot_ari = 4        '処理種別 スポット
        taisyo = 2          '給食継続
        tome = 12           '食止め
        spot = 20           'スポット
        kesyoku = 31        '欠食
        gaihaku = 32        '外泊止め
        kinsyoku = 33       '禁食
    End Enum
    '帳票列定義
    Protected Enum c_list
        ''' <summary>
        ''' Row 5 carries building names, merged across a building's columns, and row 6 carries room
        ''' names; item rows begin at row 7.
        ''' </summary>
        row_start_header = 1
        row_start_header_m = 5
        row_start_item = 7
        ''' <summary>
        ''' A sheet holds 49 item rows. Longer item lists get copied rows from subPageFormat and a
        ''' page break at row 56 (49 + 7).
        ''' </summary>
        row_max = 49
        ''' <summary>
        ''' At most 11 building/room columns per sheet (columns 3 to 13); the twelfth opens a new
        ''' sheet.
        ''' </summary>
        col_max = 11
        col_start_pos = 1
        col_start_name = 3
    End Enum
    '抽出条件構造体
    Protected Structure srtCdtn
        Public srtShisetsu As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public srtDate As CdtnSub_RangeDt
        ''' <summary>
        ''' Selected time divisions. subOvrDataSet runs once per element for each day, while the
        ''' header reads only element 0, so an empty array throws in subOvrHeadItemSet.
        ''' </summary>
        Public intTimeKbn() As Integer
        Public pri_printKind As Integer
    End Structure
    Protected pro_srtCdtn As srtCdtn
    '帳票項目カラム定義
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Some values coincide (title and selmenu are both 3; shisetsu and date_YM are both 1)
        ''' because those items sit on different header rows. shisetsu and timekbn are reused by
        ''' subOvrDataSet to rewrite row 3 for each sheet.
        ''' </summary>
        title = 3
        shisetsu = 1
        date_YM = 1
        selmenu = 3
        timekbn = 6
        print_date = 13
        ouin = 9
        ouin_offx = 10
    End Enum

    '　コンストラクタ
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

        'クラス生成

        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub
    '　条件設定処理   【モバイル配食数一覧】専用
    Public Overloads Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, _
                                         ByVal prm_strShisetsuNm As String, _
                                         ByVal prm_intSelNo As Integer, _
                                         ByVal prm_strSelNm As String, _
                                         ByVal prm_strDateS As String, _
                                         ByVal prm_strDateE As String, _
                                         ByVal prm_intTimeKbn() As Integer)
        '
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        ' The facility number enters every query's WHERE, and the branch number (srtEda) is used
        ' as 献立枝番.
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        ' Dates are yyyyMMdd strings: fncGetAddDays cuts them at fixed positions, and the start
        ' date is day 0 of the day loop.
        pro_srtCdtn.srtDate.strE = prm_strDateE
        '
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn
        '

    End Sub

    '
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            ' The row start has to be 7 before subPageFormat uses fncGetRowStart. Mode 0 then
            ' sizes every counter array to the facility's highest meal-type number, and the
            ' time-division flags are loaded once here for all days.
            Call subSetRowStart(c_list.row_start_item)
            Call subGetSyokusyuKbn()
            Call subGetShisetuKyusyokuInfo()
            Return True
        Catch ex As clsShard.ThrowException

            ' A ThrowException from a deeper call gets this class and method added to its route
            ' and is rethrown, while any other exception is wrapped in a new ThrowException, so
            ' callers only ever see ThrowException. Most methods in this class repeat this
            ' pattern.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Function

    '　帳票抽出Dtの定義
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            '
            Dim intDayCnt As Integer                '対象月の日数(28 or 29 or 30 or 31)
            Dim intDayCnt_Now As Integer            '日カウント
            Dim dt As DataTable

            '
            intDayCnt = pro_clsDate.fncGetDateDiff(pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, e_date_term.day)

            ' Only the row count matters to subOvrDataSet, which uses the row index as the number
            ' of days added to the start date. The loop includes intDayCnt, so a difference of 0
            ' still yields one row, for the start date.
            dt = New DataTable
            dt.Columns.Add("ID", GetType(System.Int32))


            '
            For intDayCnt_Now = 0 To intDayCnt
                dt.Rows.Add(intDayCnt_Now)
            Next

            fncOvrGetDataTable = dt
            dt.Dispose()
            Exit Function

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Function
    ''' <summary>
    ''' Returns two condition parts separated by a tab. The first filters on facility, menu branch,
    ''' the 処理種別 list and optionally history present. The second selects change records by facility,
    ''' date and time division.
    ''' </summary>
    Private Function fncGetSqlWhere(ByVal prm_sisetu As Integer, _
                                    ByVal prm_date As String, _
                                    ByVal prm_taisyo_komi As Boolean, _
                                    ByVal prm_spot_komi As Boolean, _
                                    ByVal prm_time_kbn As Integer, _
                                    ByVal prm_KonEda As Integer, _
                                    Optional ByVal prm_rireki_ari As Boolean = True) As String

        Dim pro_clsDbMain As clsDbMain = New clsDbMain
        Dim strDbTable As String

        Dim strWhere As String = String.Empty

        '施設番号のセット
        strWhere = String.Format("M_個人情報.施設番号 = {0} ", prm_sisetu)

        '献立枝番のセット
        strWhere &= String.Format(" AND M_個人履歴.献立枝番 = {0} ", prm_KonEda)

        '全て
        strDbTable = Integer.Parse(CStr(e_syori_kbn.taisyo_ari)).ToString

        '対象者含む
        If prm_taisyo_komi = True Then
            ' The list always holds taisyo_ari (3); with both flags set it reads 3,2,4. Each enum
            ' value becomes its number text through CStr and Integer.Parse.
            strDbTable &= "," & Integer.Parse(CStr(e_syori_kbn.taisyo_nasi)).ToString
        End If

        'スポットを含む
        If prm_spot_komi = True Then
            strDbTable &= "," & Integer.Parse(CStr(e_syori_kbn.spot_ari)).ToString
        End If

        'SQL文　処理区分
        strWhere &= String.Format(" AND M_個人処理区分.処理種別 IN ({0}) ", strDbTable)

        '履歴無し場合に施設番号がニアル
        If prm_rireki_ari = True Then
            ' With prm_rireki_ari True (the default), rows whose M_個人履歴.施設番号 is null are dropped.
            strWhere &= " AND M_個人履歴.施設番号 IS NOT NULL "
        End If

        ' The tab is the only separator between the first condition part and the second one built
        ' below; both leave in the single returned string.
        strWhere &= vbTab

        strWhere &= String.Format("施設番号={0} ", prm_sisetu) & Environment.NewLine
        strWhere &= "AND ("
        ' The change date and the one-character time division are joined, so one string comparison
        ' orders by date, then division. For division 2, a kind 2 or 3 record changed on an
        ' earlier day, or on the same day with division 1 or 2, passes.
        strWhere &= String.Format("(変更日+CAST(時間区分 AS NVARCHAR(1))<='{0}{1}' AND 処理種別 IN (2,3)) ", prm_date, prm_time_kbn)
        strWhere &= String.Format("OR (変更日='{0}'", prm_date)
        ' Same-day records of exactly this division pass with kinds 3,4 when spot is included,
        ' otherwise 2,3. subSetSqlString always includes spot, so this reads 3,4.
        strWhere &= String.Format(" AND 時間区分 IN ({0}) AND 処理種別 IN ({1}))", prm_time_kbn, If(prm_spot_komi = True, "3,4", "2,3"))
        strWhere &= ")"

        Return strWhere

    End Function

    Protected Overrides Sub subOvrHeadItemSet()
        '
        Dim intRow As Integer
        '
        Try

            ' Row 1 gets the title at column 3 and the seal at column 9 with offset 10, and row 2
            ' the facility name. Row 3 gets the start date with weekday, the branch name, the
            ' first selected division's name and the print date at column 13; subOvrDataSet later
            ' overwrites that date and division for each sheet.
            intRow = 1
            Call subHeadItemSetTitle(c_header_col.title, intRow, "")            '帳票タイトル出力(三行目)
            Call subHeadItemSetOuin_S(c_header_col.ouin, intRow, c_header_col.ouin_offx, 0)
            '
            intRow += 1
            '施設名(一行目)
            Call subHeadItemSetItem(c_header_col.shisetsu, intRow, pro_srtCdtn.srtShisetsu.strNm, False)
            '
            intRow += 1
            '給食年月（二行目）
            Call subHeadItemSetItem(c_header_col.date_YM, intRow, _
                                    String.Format("{0}{1}", _
                                                  pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, False, True), _
                                                  pro_clsDate.fncGetYoubiName(pro_srtCdtn.srtDate.strS, _
                                                                              e_week_fmt.kakko)), False)
            '献立枝番（二行目）
            Call subHeadItemSetItem(c_header_col.selmenu, intRow, pro_srtCdtn.srtEda.strNm, False)
            '食事時間（二行目）
            Call subHeadItemSetItem(c_header_col.timekbn, intRow, _
                                    subGetTimeKbn(pro_srtCdtn.intTimeKbn(0)), False)
            '
            '印刷日時　三行目 
            Call subHeadItemSetPrintDate(c_header_col.print_date, intRow)


            Exit Sub

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub

    '項目セット
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        '
        Try

            Dim intTan As Integer = 0                   '棟番号
            Dim intHeya As Integer = 0                  '部屋番号'
            Dim intShyokuCat As Integer = 0             '食種区分'
            Dim intShyokuCat_MAX As Integer = 0         '真大値
            Dim intMax As Integer = 0                   '現在の動作区分
            Dim intBefTan As Integer = -1               '前回の棟番号
            Dim intBefHeya As Integer = -1              '前回の部屋番号
            Dim blnRead As Boolean = False
            Dim intBefTimeKbn As Integer = 0            '前回の時間区分
            Dim intTimeKbnCnt As Integer = 0            '
            Dim Youbi As String = String.Empty          ' 上記の給食時間変数(1:06:00,2:10:00,3:15:00)   Y/n
            Dim KyusyokuWeek As String = String.Empty   ' 上記の給食曜日変数                              Y/n
            Dim SyokujiKaisuu As String = String.Empty  '給食回数(朝昼電話)
            Dim week As Integer = 0                     '対象日の曜日位置

            '
            Dim Syori_Kbn As Integer = 0                '個人別処理種別
            Dim day_tbl As clsDate.srtCalendarPosition

            Dim bln_Read2 As Boolean = True
            Dim query_first As Boolean = True
            Dim bef_time As Integer = 0

            Dim bef_row_add As Integer = 0
            Dim end_date_tim As Integer = 0

            Dim strAddDays As String
            Dim sqlWhere As String
            Dim dtKonHen As DataTable

            ' prm_dt comes from fncOvrGetDataTable, and only its row count is read, as the number
            ' of days. The While loop body runs at most once, since blnRead is cleared after the
            ' day loop; it gives a cancelled progress bar a way out through Exit While.
            If prm_dt.Rows.Count > 0 Then
                blnRead = True
            End If

            ' Becomes True only when some resident query returns rows.
            pro_blnDataExistsFlg = False

            While blnRead
            For rowcnt As Integer = 0 To prm_dt.Rows.Count - 1
              ' Day rowcnt of the range as yyyyMMdd; row 0 is the start date itself.
              strAddDays = fncGetAddDays(pro_srtCdtn.srtDate.strS, rowcnt)
                ' Each selected time division is one query and, when that query has rows, one
                ' sheet set.
                For intTimeKbnCnt = 0 To pro_srtCdtn.intTimeKbn.Length - 1
                    '献立変更がある日だけ処理する
                    '請求の時は献立変更の管理を行わないため必ずtrue
                    bln_Read2 = True

                    ' With the facility's flag for this division off, the day prints only if
                    ' k_kon1 has a menu for this facility, division, branch and day. With the flag
                    ' on, no menu check is made.
                    If Not pri_ShisetuKyusyoku(pro_srtCdtn.intTimeKbn(intTimeKbnCnt)) Then
                        sqlWhere = "施設番号={0} AND 時間区分={1} AND 献立枝番={2} AND 献立日='{3}'"
                        sqlWhere = String.Format(sqlWhere, pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.intTimeKbn(intTimeKbnCnt), pro_srtCdtn.srtEda.intNo, strAddDays)
                        dtKonHen = pro_clsDb.fncGetTblData(e_data_kind.k_kon1, "", sqlWhere, "", "", "")
                        If dtKonHen.Rows.Count = 0 Then
                            bln_Read2 = False
                        End If
                    End If
                    If bln_Read2 = True Then
                        Dim dtKojin As DataTable
                        ' The query is built from the day and the division index. Its ORDER BY
                        ' (building, room, meal type) is what lets the loop below start a column
                        ' whenever building or room changes.
                        dtKojin = pro_clsDb.fncGetQueryData(subSetSqlString(strAddDays, intTimeKbnCnt), "")
                        Using dtKojin
                            If 0 < dtKojin.Rows.Count Then
                                pro_blnDataExistsFlg = True
                                bln_Read2 = True
                                '献立日が変わったらシートを変える(ただし、初回は除く)
                                If query_first = False Then
                                    Call subGetSyokusyuKbn(6)
                                    Call subNewPage("Sheet1")
                                End If
                                query_first = False
                                '
                                end_date_tim = 0
                                ' Mode 2 returns the item-row count in end_date_tim (meal types +
                                ' 6 fixed + 1 blank; 12 meal types give 19) and zeroes the
                                ' meal-type counts. subPageFormat then adds rows if the count
                                ' passes 49, and mode 1 writes the row labels and fixes each
                                ' item's row.
                                Call subGetSyokusyuKbn(2, end_date_tim)
                                Call subPageFormat(end_date_tim)  '//行コピーの設定

                                Call subGetSyokusyuKbn(1)          '//食種名･施設名

                                ' The trackers are reset so the first resident counts as a
                                ' building and room change, moving pri_col_offset from -1 to 0
                                ' (column 3). bef_row_add holds the offset where the current
                                ' building's columns begin.
                                intBefTan = -1
                                intBefHeya = -1
                                '

                                pri_col_offset = -1
                                bef_row_add = 0
                                ' Mode 4 zeroes the sheet's meal-type totals and fixed-item
                                ' counters. subSetSyokusyuSum then counts the whole query for
                                ' column 2 before any column is written.
                                Call subGetSyokusyuKbn(4)          '//4行目項目
                                Call subSetSyokusyuSum(dtKojin, intTimeKbnCnt, strAddDays) '対象カラムの食種区分集計

                                For intRowCnt As Integer = 0 To dtKojin.Rows.Count - 1
                                    Dim row As DataRow = dtKojin.Rows(intRowCnt)

                                    intTan = row("棟番号")
                                    intHeya = row("部屋番号")
                                    Youbi = row("給食時間")
                                    intShyokuCat = row("時間区分")
                                    KyusyokuWeek = row("給食曜日")
                                    ' week is the position getWeekday gives for this day and
                                    ' indexes the 給食曜日 flag string. Rows with 個人処理区分 below 20 (2
                                    ' and 12) are kept only when that weekday character is 1 and
                                    ' the 給食時間 character at (division - 1) is 1. With division 3
                                    ' and 給食時間 '110', the third character is 0, so the row is
                                    ' skipped. Rows of kinds 20 and 31 to 33 are always kept, and
                                    ' subSetSyokusyuSum applies the same test so totals match the
                                    ' columns.
                                    week = day_tbl.getWeekday(pro_clsDate.fncSetYmdSlash(strAddDays, True))
                                    '
                                    Syori_Kbn = row("個人処理区分")
                                    '配食表の場合は献立のある日のみ配食表に表示します。
                                    If Not (Syori_Kbn < e_syori_kbn.spot AndAlso Not (KyusyokuWeek.Substring(week, 1) = 1 And Youbi.Substring(pro_srtCdtn.intTimeKbn(intTimeKbnCnt) - 1, 1) = 1)) Then

                                        ' A new column starts on any building or room change; rows
                                        ' of the same room accumulate in one column.
                                        If intBefTan <> intTan OrElse intBefHeya <> intHeya Then
                                            pri_col_offset += 1
                                        End If

                                        ' Offset 11 would be column 14, past col_max, so the full
                                        ' sheet is closed out. Row 3 gets this day and the last
                                        ' division, the open building's row-5 cells are merged and
                                        ' column 2 totals are written. A page break is added for
                                        ' long item lists, and then a fresh sheet is laid out.
                                        If pri_col_offset + 1 > c_list.col_max Then   '１枚目のｼｰﾄが最大列数を原いたら新規にシートを作る 
                                            Call subDataItemSet(c_header_col.shisetsu, 3, String.Format("{0}{1}", pro_clsDate.fncGetYmdJp(strAddDays, False, True), pro_clsDate.fncGetYoubiName(strAddDays, e_week_fmt.kakko)), False)
                                            Call subDataItemSet(c_header_col.timekbn, 3, subGetTimeKbn(intBefTimeKbn), False)
                                            If pri_col_offset > bef_row_add Then
                                                Call subMergeCells(c_list.col_start_name + bef_row_add, c_list.row_start_header_m, 3 + pri_col_offset - 1, c_list.row_start_header_m)
                                            End If
                                            Call subSetTotal()

                                            ' The item count divided by 49 goes through
                                            ' fncHasuShori, and one is taken off for an exact
                                            ' multiple of 49; only a result above zero puts a page
                                            ' break at row 56.
                                            intShyokuCat_MAX = System.Convert.ToInt32(pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, end_date_tim / c_list.row_max, 0))

                                            If end_date_tim Mod c_list.row_max = 0 Then
                                                intShyokuCat_MAX -= 1
                                            End If

                                            If intShyokuCat_MAX > 0 Then
                                                Call subPageBreak(c_list.row_max + c_list.row_start_item, True, True, True)
                                            End If
                                            Call subNewPage("Sheet1")
                                            Call subPageFormat(end_date_tim)  '//行コピーの設定
                                            Call subGetSyokusyuKbn(1)          '//食種名･施設名
                                            bef_time = intTimeKbnCnt
                                            intBefTan = -1
                                            '
                                            pri_col_offset = 0
                                            bef_row_add = 0
                                            Call subGetSyokusyuKbn(4)          '//４行目項目
                                        End If

                                        ' On a building change, the previous building's row-5
                                        ' cells are merged only if it spans two or more columns.
                                        ' With bef_row_add 2 and pri_col_offset 5, columns 5 to 7
                                        ' are merged. Clearing intBefHeya also forces the room
                                        ' branch.
                                        If intBefTan <> intTan Then     '棟が変わった時
                                            If pri_col_offset > bef_row_add + 1 Then
                                                Call subMergeCells(c_list.col_start_name + bef_row_add, c_list.row_start_header_m, 3 + pri_col_offset - 1, c_list.row_start_header_m)
                                            End If

                                            Call subDataItemSet(c_list.col_start_name + pri_col_offset, c_list.row_start_header_m, row("棟名").ToString, False)  'データセット棟名
                                            bef_row_add = pri_col_offset
                                            intBefHeya = -1
                                            '
                                            '部屋が変わったとき
                                            pri_intMongon(4) = 0                                                        '"院患"               
                                            pri_intMongon(5) = 0                                                        '"実入所者数"
                                        End If

                                        ' On a room change, mode 3 zeroes the per-room meal-type
                                        ' counts and mode 5 (passed as row_start_header_m, value
                                        ' 5) zeroes the fixed-item counters. The room name then
                                        ' goes to row 6 of the new column.
                                        If intBefHeya <> intHeya Then               '部屋が変わったとき
                                            '
                                            Call subGetSyokusyuKbn(3)                                                   '項目名セット
                                            Call subGetSyokusyuKbn(c_list.row_start_header_m)
                                            Call subDataItemSet(c_list.col_start_name + pri_col_offset, 6, _
                                                                row("部屋名").ToString, False)  'データセット棟名
                                            pri_intMongon(4) = 0                                                        '"院患"
                                            pri_intMongon(5) = 0                                                        '"実入所者数"
                                        End If
                                        ' Adds this person to the current column and rewrites that
                                        ' column's cells.
                                        Call subSetShnINfo(row, intTimeKbnCnt)
                                        intBefTan = intTan
                                        intBefHeya = intHeya
                                    End If
                                    ' Recorded for every row, kept or skipped; the division
                                    ' written to row 3 at close-out comes from here.
                                    intBefTimeKbn = pro_srtCdtn.intTimeKbn(intTimeKbnCnt)
                                Next
                            Else
                                ' No residents, so this division writes nothing, and the flag
                                ' makes the closing steps below skip.
                                bln_Read2 = False
                            End If
                        End Using


                        ' Closes out the query's last sheet. pri_col_offset is first moved past
                        ' the last column so the merge reaches the last used one: bef_row_add 8
                        ' with offset 10 becomes 11, and columns 11 to 13 are merged. A one-column
                        ' last building is not merged.
                        If bln_Read2 = True Then
                            Call subDataItemSet(c_header_col.shisetsu, 3, String.Format("{0}{1}", pro_clsDate.fncGetYmdJp(strAddDays, False, True), pro_clsDate.fncGetYoubiName(strAddDays, e_week_fmt.kakko)), False)
                            Call subDataItemSet(c_header_col.timekbn, 3, subGetTimeKbn(intBefTimeKbn), False)

                            If pri_col_offset > bef_row_add Then
                                pri_col_offset += 1
                                Call subMergeCells(c_list.col_start_name + bef_row_add, c_list.row_start_header_m, 3 + pri_col_offset - 1, c_list.row_start_header_m)
                            End If
                            Call subSetTotal()
                            '
                            intShyokuCat_MAX = System.Convert.ToInt32(pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, end_date_tim / c_list.row_max, 0))
                            If end_date_tim Mod c_list.row_max = 0 Then
                                intShyokuCat_MAX -= 1
                            End If
                            If intShyokuCat_MAX > 0 Then    '１枚目のｼｰﾄが最大行数を越えていればシートを追加する
                                Call subPageBreak(c_list.row_max + c_list.row_start_item, True, True, True)
                            End If
                        End If
                    End If
                Next
                ' After all divisions of the day, only the flag left by the last division is
                ' tested, so the day's close-out runs only if that division printed. The merge
                ' test adds 1 because the offset was already moved past the last column above.
                ' Mode 6 then zeroes the whole-query totals.
                If bln_Read2 = True Then 'データ対象がない場合に合計を表記しない。
                    Call subDataItemSet(c_header_col.shisetsu, 3, String.Format("{0}{1}", pro_clsDate.fncGetYmdJp(strAddDays, False, True), pro_clsDate.fncGetYoubiName(strAddDays, e_week_fmt.kakko)), False)
                    Call subDataItemSet(c_header_col.timekbn, 3, subGetTimeKbn(intBefTimeKbn), False)

                    If pri_col_offset > bef_row_add + 1 Then
                        Call subMergeCells(c_list.col_start_name + bef_row_add, c_list.row_start_header_m, 3 + pri_col_offset - 1, c_list.row_start_header_m)
                    End If
                    Call subSetTotal()
                    Call subGetSyokusyuKbn(6)
                    '
                    intShyokuCat_MAX = System.Convert.ToInt32(pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, end_date_tim / c_list.row_max, 0))
                    If end_date_tim Mod c_list.row_max = 0 Then
                        intShyokuCat_MAX -= 1
                    End If
                    If intShyokuCat_MAX > 0 Then    '１枚目のｼｰﾄが最大行数を越えていればシートを追加する
                        Call subPageBreak(c_list.row_max + c_list.row_start_item, True, True, True)
                    End If

                    bef_time = intTimeKbnCnt
                    intMax = rowcnt
                End If
                ' Called once per day; a False result skips the remaining days.
                If Not fncPrgrsBarCountUp() Then
                    Exit While
                End If
            Next
            blnRead = False
            End While
            Exit Sub
        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub
    '　ページフォーマット
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)

        Try

            ' For an item count above 49, one copied row is inserted below the row start (7, set
            ' in fncOvrInitBefore) for each extra item, so 55 items insert 6 rows. A count of 49
            ' or fewer leaves the template unchanged.
            If prm_RowCnt > c_list.row_max Then            '最大値(49)より大きい時はコピーした行を増やしていく
                For intLoop As Long = c_list.row_max + 1 To prm_RowCnt
                    Call subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If
            Exit Sub

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub
    ' SQL文の設定
    Private Function subSetSqlString(ByVal strDt As String, ByVal intTarget As Integer) As String

        Dim strSQL As String = String.Empty
        Try

            ' intTarget is an index into the selected time divisions, not the division itself. The
            ' WHERE text asks for 処理種別 3 and 4 and drops rows without history.
            Dim editpos As Integer
            '
            strSQL = fncGetSqlWhere(pro_srtCdtn.srtShisetsu.intNo, strDt, False, True, pro_srtCdtn.intTimeKbn(intTarget), pro_srtCdtn.srtEda.intNo, True)

            '
            Dim clsSqlKojin As New clsDbSqlKojin
            Dim sql As String = clsSqlKojin.fncGetSqlString(e_data_kind.j_kjn25, "", strSQL, "", "")
            ' ORDER BY の位置を探す
            editpos = sql.IndexOf("ORDER")
            ' The base query is cut at the first 'ORDER', dropping the character just before it,
            ' and its ordering is replaced by building, room, meal type and change date, which
            ' subOvrDataSet's column logic depends on. Text with no 'ORDER' makes IndexOf return
            ' -1, so Substring throws and the error surfaces as a ThrowException.
            Dim outsql As String = sql.Substring(0, editpos - 1)  'ORDER BY を削って親のソートを設定する
            outsql &= "ORDER BY JJ.施設番号, JR.棟番号, JR.部屋番号, JR.食種区分, JR.変更日"

            Return outsql


        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try


    End Function
    '各県の列の項目の合計
    Private Sub subSetTotal()
        Try

            ' Writes the column 2 totals. Each meal-type number from 1 to the array bound that has
            ' a non-zero row gets its whole-query count, and number 0 is never written.
            For intCnt As Integer = 1 To pri_row_pos_nm.Length - 1
                If 0 <> pri_row_pos(intCnt) Then
                    Call subDataItemSet(2, Integer.Parse(CStr(pri_row_pos(intCnt))), pri_intSyokusyuKbnSum(intCnt))
                End If
            Next
            '院患
            Call subDataItemSet(2, Integer.Parse(pri_strMongon_pos(0)), pri_intKoteiSum(0))
            Call subDataItemSet(2, Integer.Parse(pri_strMongon_pos(1)), pri_intKoteiSum(1))
            Call subDataItemSet(2, Integer.Parse(pri_strMongon_pos(2)), pri_intKoteiSum(2))
            Call subDataItemSet(2, Integer.Parse(pri_strMongon_pos(3)), pri_intKoteiSum(3))
            '外泊
            pri_intKoteiSum(4) = pri_intKoteiSum(5) - (pri_intKoteiSum(0) + pri_intKoteiSum(1) + pri_intKoteiSum(2) + pri_intKoteiSum(3))
            ' Row 4 is recomputed as residents minus the four stop kinds: 20 residents with 2, 1,
            ' 3 and 0 stops give 14.
            Call subDataItemSet(2, Integer.Parse(pri_strMongon_pos(4)), pri_intKoteiSum(4))
            '入所者数
            Call subDataItemSet(2, Integer.Parse(pri_strMongon_pos(5)), pri_intKoteiSum(5))
        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub
    ''' <summary>
    ''' Adds one resident row to the current column. Kinds 2 and 20 raise the room's count for their
    ''' meal type and write it at that type's row, while kinds 12, 31, 32 and 33 raise fixed
    ''' counters 0 to 3. Each of these six kinds adds one resident, and the delivered count (index
    ''' 4) is recomputed as residents minus stops and written along with the resident count. Any
    ''' other kind changes no column counter but still rewrites those two rows.
    ''' </summary>
    Private Sub subSetShnINfo(ByVal prm_dtRow As DataRow, ByVal prm_intTime As Integer)
        Try
            Select Case Integer.Parse(CStr(prm_dtRow("個人処理区分")))
                Case e_syori_kbn.taisyo
                    ' The counts are indexed by meal-type number, so the arrays sized from the
                    ' facility's highest number have to hold it.
                    pri_intSyokusyuKbnTotal(Integer.Parse(CStr(prm_dtRow("食種区分")))) += 1
                    pri_intSyokusyuKbn(Integer.Parse(CStr(prm_dtRow("食種区分")))) += 1
                    Call subDataItemSet(c_list.col_start_name + pri_col_offset, Integer.Parse(CStr(pri_row_pos(Integer.Parse(CStr(prm_dtRow("食種区分")))))), pri_intSyokusyuKbn(Integer.Parse(CStr(prm_dtRow("食種区分")))))
                    pro_intRowCnt += 1
                    '
                    pri_intMongon(5) += 1
                Case e_syori_kbn.spot
                    pri_intSyokusyuKbnTotal(Integer.Parse(CStr(prm_dtRow("食種区分")))) += 1
                    pri_intSyokusyuKbn(Integer.Parse(CStr(prm_dtRow("食種区分")))) += 1
                    Call subDataItemSet(c_list.col_start_name + pri_col_offset, Integer.Parse(CStr(pri_row_pos(Integer.Parse(CStr(prm_dtRow("食種区分")))))), pri_intSyokusyuKbn(Integer.Parse(CStr(prm_dtRow("食種区分")))))
                    pro_intRowCnt += 1
                    '
                    pri_intMongon(5) += 1
                Case e_syori_kbn.tome
                    pri_intMongon(0) += 1
                    pri_intMongonSum(0) += 1
                    pri_intMongon(5) += 1
                    Call subDataItemSet(c_list.col_start_name + pri_col_offset, Integer.Parse(pri_strMongon_pos(0)), pri_intMongon(0))
                Case e_syori_kbn.kesyoku
                    pri_intMongon(1) += 1
                    pri_intMongonSum(1) += 1
                    pri_intMongon(5) += 1
                    Call subDataItemSet(c_list.col_start_name + pri_col_offset, Integer.Parse(pri_strMongon_pos(1)), pri_intMongon(1))
                Case e_syori_kbn.gaihaku
                    pri_intMongon(2) += 1
                    pri_intMongonSum(2) += 1
                    pri_intMongon(5) += 1
                    Call subDataItemSet(c_list.col_start_name + pri_col_offset, Integer.Parse(pri_strMongon_pos(2)), pri_intMongon(2))
                Case e_syori_kbn.kinsyoku
                    pri_intMongon(3) += 1
                    pri_intMongonSum(3) += 1
                    pri_intMongon(5) += 1
                    Call subDataItemSet(c_list.col_start_name + pri_col_offset, Integer.Parse(pri_strMongon_pos(3)), pri_intMongon(3))
            End Select
            ' Counts every row passed in, whatever its kind.
            pri_intMongonSum(5) += 1
            pri_intMongon(4) = (pri_intMongon(5) - (pri_intMongon(0) + pri_intMongon(1) + pri_intMongon(2) + pri_intMongon(3)))
            Call subDataItemSet(c_list.col_start_name + pri_col_offset, Integer.Parse(pri_strMongon_pos(4)), pri_intMongon(4))
            Call subDataItemSet(c_list.col_start_name + pri_col_offset, Integer.Parse(pri_strMongon_pos(5)), pri_intMongon(5))
        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub
    '食種毎の集計
    Private Sub subSetSyokusyuSum(ByVal prm_dt As DataTable, ByVal prm_intTime As Integer, ByVal prm_strDate As String)
        Try

            Dim Syori_Kbn As Integer                    'processing kind
            Dim row As System.Data.DataRow
            Dim Youbi As String                         ' 上記の給食時間変数(1:06:00,2:10:00,3:15:00)   Y/n
            Dim KyusyokuWeek As String                  ' 上記の給食曜日変数                              Y/n
            Dim SyokujiKaisuu As Integer                ' 上記の時間区分(1:朝食,2:昼食,3:夕食)           
            Dim week As Integer                         ' position of target day


            ' Runs over the whole query before any column is written, so column 2 can show final
            ' totals. The skip test is the exact negation of the one in subOvrDataSet, keeping
            ' totals and columns in step. Kinds 2 and 20 count by meal type, 12 and 31 to 33 go
            ' into pri_intKoteiSum 0 to 3, and index 5 counts every kept row of any kind.
            For intCnt As Integer = 0 To prm_dt.Rows.Count - 1
                row = prm_dt.Rows(intCnt)

                Youbi = row("給食時間")
                SyokujiKaisuu = row("時間区分")
                Syori_Kbn = 0
                KyusyokuWeek = row("給食曜日")
                Dim day_tbl As clsDate.srtCalendarPosition          '　対象日の曜日位置
                week = 0
                '対象日の曜日位置
                week = day_tbl.getWeekday(pro_clsDate.fncSetYmdSlash(prm_strDate, True))
                Syori_Kbn = row("個人処理区分")
                '配食表の場合は献立のある日のみ配食表に表示します。
                If Syori_Kbn < e_syori_kbn.spot AndAlso Not (KyusyokuWeek.Substring(week, 1) = 1 And Youbi.Substring(pro_srtCdtn.intTimeKbn(prm_intTime) - 1, 1) = 1) Then
                    Continue For
                End If

                '
                Select Case Integer.Parse(CStr(row("個人処理区分")))
                    Case e_syori_kbn.taisyo
                        pri_intSyokusyuKbnSum(Integer.Parse(CStr(row("食種区分")))) += 1
                    Case e_syori_kbn.spot
                        pri_intSyokusyuKbnSum(Integer.Parse(CStr(row("食種区分")))) += 1
                    Case e_syori_kbn.tome
                        pri_intKoteiSum(0) += 1
                    Case e_syori_kbn.kesyoku
                        pri_intKoteiSum(1) += 1
                    Case e_syori_kbn.gaihaku
                        pri_intKoteiSum(2) += 1
                    Case e_syori_kbn.kinsyoku
                        pri_intKoteiSum(3) += 1
                End Select
                '
                pri_intKoteiSum(5) += 1
            Next

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub
    '　食事時間名称の取得
    Private Function subGetTimeKbn(ByVal intTarget As Integer) As String
        Try

            Dim strWhere As String = String.Empty

            ' The result stays empty when the master has no row for the division; with several
            ' rows, the last row's name is kept.
            subGetTimeKbn = String.Empty

            strWhere = String.Format("時間区分 = {0}", intTarget)

            Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_timekbn, "", strWhere, "", "", "")

                For intCnt As Integer = 0 To dt.Rows.Count - 1
                    subGetTimeKbn = CStr(dt.Rows(intCnt)("時間区分名"))

                Next
            End Using

            Exit Function

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Function
    '食種区分の取得
    Private Sub subGetSyokusyuKbn(Optional ByVal mode As Integer = 0, _
                                  Optional ByRef ItemCnt As Integer = 0)

        Try

            Dim intCnt As Integer               '検索ＭＡＸ　食種区分
            Dim intCnt2 As Integer              '検索ＭＡＸ　食種区分
            Dim Rowcnt As Integer               '行のカウント
            Dim strWhere As String              'Where句
            Dim orderby As String               'orderby
            Dim dr() As DataRow = Nothing


            ' Each call re-reads the facility's meal types ordered by number, and every mode
            ' re-dimensions without Preserve, so calling a mode is how those arrays are zeroed.
            ' intCnt becomes the highest meal-type number, or stays 0 when the facility has none.
            intCnt = 0

            strWhere = String.Format(" SSY.施設番号={0} ", pro_srtCdtn.srtShisetsu.intNo)
            orderby = " SSY.食種区分 "

            Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_sisetu_shokusyu, "", strWhere, "", orderby, "")

                If dt.Rows.Count > 0 Then
                    ' The MAX filter returns the rows carrying the highest number, and the first
                    ' of them is taken.
                    dr = dt.Select("食種区分 = MAX(食種区分) ", "")
                    intCnt = CInt(dr(0).Item("食種区分"))
                End If

                Select Case mode
                    ' Meal types take consecutive rows from 7 in number order, stored by number,
                    ' then one blank row, then the six fixed labels. Types 1, 2 and 5 take rows 7,
                    ' 8 and 9, row 10 stays empty and the fixed items take rows 11 to 16.
                    ' pri_strMongon_pos holds these rows as strings and is filled even when the
                    ' facility has no meal types.
                    Case 1                   '4行目の配食数～からの項目

                        Rowcnt = 0
                        If dt.Rows.Count > 0 Then
                            ReDim pri_row_pos(intCnt)
                            ReDim pri_row_pos_nm(intCnt)
                        End If
                        For ShokuKbnCnt As Integer = 0 To dt.Rows.Count - 1
                            pri_row_pos(Integer.Parse(CStr(dt.Rows(ShokuKbnCnt).Item("食種区分")))) = c_list.row_start_item + Rowcnt
                            pri_row_pos_nm(Integer.Parse(CStr(ShokuKbnCnt))) = Integer.Parse(CStr(dt.Rows(ShokuKbnCnt).Item("食種区分")))
                            Call subDataItemSet(c_list.col_start_pos, pri_row_pos(Integer.Parse(CStr(dt.Rows(ShokuKbnCnt).Item("食種区分")))), dt.Rows(ShokuKbnCnt).Item("食種名").ToString, False)
                            Rowcnt += 1
                        Next
                        Rowcnt += 1
                        For intCnt2 = 0 To pri_strMongon.Length - 1
                            pri_strMongon_pos(intCnt2) = CStr(c_list.row_start_item + Rowcnt)
                            Call subDataItemSet(c_list.col_start_pos, Integer.Parse(pri_strMongon_pos(intCnt2)), pri_strMongon(intCnt2), False)
                            Rowcnt += 1
                        Next

                    Case 2      '配食項目(項目数)
                        '食種(配食系)と項目の一覧表の合計が項目数となる
                        If dt.Rows.Count > 0 Then

                            ' Counts the rows mode 1 fills from row 7: 3 meal types give 10, rows
                            ' 7 to 16. The last row carries the highest number because the rows
                            ' are ordered by 食種区分.
                            ItemCnt = (dt.Rows.Count + pri_strMongon.Length + 1)
                            ReDim pri_intSyokusyuKbn(CInt(dt.Rows(dt.Rows.Count - 1).Item("食種区分")))
                            ReDim pri_intSyokusyuKbnTotal(CInt(dt.Rows(dt.Rows.Count - 1).Item("食種区分")))
                        End If

                    ' Called on each room change to zero the per-room meal-type counts.
                    Case 3      '食種(配食系)
                        If dt.Rows.Count > 0 Then
                            ItemCnt = dt.Rows.Count - 1
                            ReDim pri_intSyokusyuKbn(intCnt)
                        End If

                    Case 4       '食種(配食計)
                        If dt.Rows.Count > 0 Then

                            ItemCnt = dt.Rows.Count - 1
                            ReDim pri_intSyokusyuKbnTotal(intCnt)
                        End If
                        ' Runs even without meal types. The fixed counters get 7 slots (0 to 6),
                        ' because ReDim takes an upper bound.
                        ReDim pri_intMongon(pri_strMongon.Length)
                        ReDim pri_intMongonSum(pri_strMongon.Length)

                    ' Reached from subOvrDataSet through c_list.row_start_header_m, whose value is
                    ' 5.
                    Case 5                                                          '項目(集計)
                        ReDim pri_intMongon(pri_strMongon.Length)

                    Case 6                                                           '配食(集計用配列のサイズ指定)
                        ' Zeroes the whole-query totals between queries and at a day's close-out.
                        ReDim pri_intSyokusyuKbnSum(intCnt)
                        ReDim pri_intKoteiSum(pri_strMongon.Length)

                    Case Else
                        ' Mode 0, from fncOvrInitBefore; with no meal types the arrays stay
                        ' unsized.
                        If dt.Rows.Count > 0 Then
                            ReDim pri_intSyokusyuKbn(intCnt)
                            ReDim pri_intSyokusyuKbnTotal(intCnt)
                            ReDim pri_intSyokusyuKbnSum(intCnt)
                            ReDim pri_intKoteiSum(pri_strMongon.Length)
                        End If
                End Select
            End Using

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Takes a yyyyMMdd string, adds prm_Day days through Date.AddDays so month and year ends roll
    ''' over, and returns yyyyMMdd again. Input shorter than 8 characters makes Substring throw, and
    ''' nothing here catches it.
    ''' </summary>
    Private Function fncGetAddDays(ByVal prm_Date As String, ByVal prm_Day As Integer) As String
        fncGetAddDays = String.Empty
        Dim dtmDate As Date
        dtmDate = Date.Parse(String.Format("{0}/{1}/{2}", prm_Date.Substring(0, 4), prm_Date.Substring(4, 2), prm_Date.Substring(6, 2)))
        dtmDate = dtmDate.AddDays(prm_Day)
        fncGetAddDays = dtmDate.ToString("yyyyMMdd")
    End Function

    ''' <summary>
    ''' Loads 表示 for each 時間区分 of the facility into pri_ShisetuKyusyoku. Divisions absent from
    ''' m_sisetu_time2 stay False, so their days go through the menu check in subOvrDataSet.
    ''' </summary>
    Private Sub subGetShisetuKyusyokuInfo()
        Dim strWhere As String

        Try
            strWhere = "施設番号 ={0}"
            strWhere = String.Format(strWhere, pro_srtCdtn.srtShisetsu.intNo)

            Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_sisetu_time2, "", strWhere, "", "", "")
                For intCnt As Integer = 0 To dt.Rows.Count - 1
                    ' The time division is used directly as the index, so only divisions 0 to 7
                    ' fit.
                    pri_ShisetuKyusyoku(dt.Rows(intCnt)("時間区分")) = dt.Rows(intCnt)("表示")
                Next
            End Using
        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodInfo.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, "")

        End Try
    End Sub
End Class
