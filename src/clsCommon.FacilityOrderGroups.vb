' Computes per-day meal counts for one facility or for every facility in an order group, and also
' provides order-group lookups and per-menu nutrient totals. fncGetSsuDvEx first fills a day work
' table through subSetDayWkTbl. It then builds a key work table covering each day × facility food
' type × time slot × menu branch, and fills a base-count work table through subSetBaseSsuWk.
' Finally it joins these against planned counts and returns a DataView. In group mode, the same
' integer argument is used as the order group number both in the key-table filter and in
' fncGetHattyuGrpSisetuNo. fncGetKonEiyokaSisetu sums nutrients, portion weight, unit price and
' per-category tax for matching menu rows, returning them through its result and ByRef arguments.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Partial Public Class clsCommon

    ''' <summary>
    ''' 施設検食の献立データを取得する
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_term_from">期間FROM</param>
    ''' <param name="prm_term_to">期間TO</param>
    ''' <param name="prm_time_kbn">時間区分(0:対象外、0以上：指定の時間区分)</param>
    ''' <param name="prm_shokusyu_kbn">食種区分(0:対象外、0以上：指定の食種区分)</param>
    ''' <param name="prm_sel_menu">選択献立枝番(-1:対象外、0以上：指定の献立枝番)</param>
    ''' <param name="prm_jissi_kami">実施上のみ取得(True:取得、False:未取得)</param>
    ''' <param name="prm_hachu_grp_serch">発注グループ検索(True:複数施設検索、False:単一施設検索)</param>
    ''' <returns>施設検食の献立データ</returns>
    ''' <remarks></remarks>
    Public Function fncGetSsuDvEx( _
            ByVal prm_sisetu_no As Integer _
            , ByVal prm_term_from As String _
            , ByVal prm_term_to As String _
            , Optional ByVal prm_time_kbn As Integer = 0 _
            , Optional ByVal prm_shokusyu_kbn As Integer = 0 _
            , Optional ByVal prm_sel_menu As Integer = -1 _
            , Optional ByVal prm_jissi_kami As Boolean = False _
            , Optional ByVal prm_hachu_grp_serch As Boolean = False _
            ) As DataView

        Dim sql() As String
        Dim dbm As New clsDbMain
        Dim iSql As Integer
        Dim dt_d As DataTable
        Dim [cDate] As New clsDate

        Dim dv As DataView
        Dim wtblNm_Day As String
        Dim wtbl_name As String
        Dim wtbl_name_m As String

        Dim sel_sql As String = ""

        ' Work table names share the pub_strWkPlace prefix, so the same names are reused on every
        ' call; the Finally block drops two of them.
        wtblNm_Day = clsShard.pub_strWkPlace & "W_日付"
        wtbl_name_m = clsShard.pub_strWkPlace & "W_基本献立日"
        wtbl_name = clsShard.pub_strWkPlace & "W_基本食数"

        Try

            '献立日条件の WK を作成する
            subSetDayWkTbl(prm_term_from, prm_term_to)

            '基本献立日Wテーブル作成
            iSql = -1
            ' Statements are collected in an array and run together by one fncDbExec call, in
            ' order: create, key, fill.
            iSql = iSql + 1
            ReDim Preserve sql(iSql)
            sql(iSql) = "CREATE TABLE [{0}]( "
            sql(iSql) += " [献立日] nvarchar(8) NOT NULL"
            sql(iSql) += ", [施設番号] smallint NOT NULL"
            sql(iSql) += ", [時間区分] smallint NOT NULL"
            sql(iSql) += ", [食種区分] smallint NOT NULL"
            sql(iSql) += ", [献立枝番] smallint NOT NULL"
            sql(iSql) += ") "
            sql(iSql) = String.Format(sql(iSql), wtbl_name_m)

            '基本献立日Wテーブル主キー追加
            iSql = iSql + 1
            ReDim Preserve sql(iSql)
            ' The primary key rejects a repeated day/facility/slot/type/branch combination, so
            ' each key row of the final result appears once before grouping.
            sql(iSql) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
            sql(iSql) += "PRIMARY KEY([献立日],[施設番号],[時間区分],[食種区分],[献立枝番])"
            sql(iSql) = String.Format(sql(iSql), wtbl_name_m)

            '基本献立日Wテーブル初期化
            '(献立データがある日を登録する)
            iSql = iSql + 1
            ReDim Preserve sql(iSql)
            ' Cross join of facility food types, every day from the day table, every time slot and
            ' every menu branch; only the optional filters below narrow it.
            sql(iSql) = "INSERT INTO [{0}] " & Environment.NewLine
            sql(iSql) += "SELECT D.年月日 [献立日] " & Environment.NewLine
            sql(iSql) += ",SS.施設番号 " & Environment.NewLine
            sql(iSql) += ",T.時間区分 " & Environment.NewLine
            sql(iSql) += ",SS.食種区分 " & Environment.NewLine
            sql(iSql) += ",E.献立枝番 " & Environment.NewLine
            sql(iSql) += "FROM M_施設食種 SS, [{1}] D,  M_時間区分 T, M_献立枝番 E " & Environment.NewLine
            ' In group mode, {2} is compared with 発注グループ番号, so prm_sisetu_no must hold a group
            ' number rather than a facility number.
            If prm_hachu_grp_serch = True Then
                sql(iSql) += "WHERE SS.施設番号 in ( select 施設番号 from M_施設 where 発注グループ番号={2}) " & Environment.NewLine
            Else
                sql(iSql) += "WHERE SS.施設番号={2} " & Environment.NewLine
            End If
            ' 0 or less for slot or food type, and below 0 for branch, means no filter, matching
            ' the documented parameter values.
            If prm_time_kbn > 0 Then
                sql(iSql) += String.Format("AND T.時間区分={0} ", prm_time_kbn) & Environment.NewLine
            End If
            If prm_shokusyu_kbn > 0 Then
                sql(iSql) += String.Format("AND SS.食種区分={0} ", prm_shokusyu_kbn) & Environment.NewLine
            End If
            If prm_sel_menu >= 0 Then
                sql(iSql) += String.Format("AND E.献立枝番={0} ", prm_sel_menu) & Environment.NewLine
            End If
            ' Placeholders are filled last so that the optional AND clauses, which were already
            ' formatted, stay intact.
            sql(iSql) = String.Format(sql(iSql), wtbl_name_m, wtblNm_Day, prm_sisetu_no)

            '基本献立日Wテーブルデータ作成
            dbm.fncDbExec(sql)

            '基本献立テーブル作成
            Dim dt_s() As Integer = Nothing
            ' The facility list drives which base-count rows are copied; in group mode it comes
            ' from M_施設 by group number, otherwise it is the single given facility.
            If prm_hachu_grp_serch = True Then
                dt_s = fncGetHattyuGrpSisetuNo(prm_sisetu_no)
            Else
                Dim wDt_S(0) As Integer
                wDt_S(0) = prm_sisetu_no
                dt_s = wDt_S
            End If

            ' Fills W_基本食数 with each facility's base counts from the period in force at
            ' prm_term_from through prm_term_to, so the effective-date join below can find a
            ' period for every day.
            subSetBaseSsuWk(dt_s, prm_term_from, prm_term_to, wtbl_name)

            sel_sql = "      SELECT A.* " & Environment.NewLine
            ' Each output count adds base and planned values per resident category; for example,
            ' 基本食数1=10 and 予定食数1=2 give 食数1=12, and 合計食数 is the sum of all five pairs.
            sel_sql = sel_sql & "     , 基本食数1+予定食数1 [食数1], 基本食数2+予定食数2 [食数2], 基本食数3+予定食数3 [食数3], 基本食数4+予定食数4 [食数4], 基本食数5+予定食数5 [食数5] " & Environment.NewLine
            sel_sql = sel_sql & "     , 基本食数1+予定食数1 + 基本食数2+予定食数2 + 基本食数3+予定食数3 + 基本食数4+予定食数4 + 基本食数5+予定食数5 [合計食数] " & Environment.NewLine
            sel_sql = sel_sql & "     FROM ( " & Environment.NewLine
            sel_sql = sel_sql & "      SELECT KY.施設番号, KY.時間区分, KY.食種区分, KY.献立枝番, KY.献立日   " & Environment.NewLine
            ' SUM over the resident-category join; a CASE picks the one category per column and
            ' treats a missing base row as 0.
            sel_sql = sel_sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=1 THEN SK.人数 ELSE 0 END END) [基本食数1] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=2 THEN SK.人数 ELSE 0 END END) [基本食数2] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=3 THEN SK.人数 ELSE 0 END END) [基本食数3] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=4 THEN SK.人数 ELSE 0 END END) [基本食数4] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=5 THEN SK.人数 ELSE 0 END END) [基本食数5] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=1 THEN SY.人数 ELSE 0 END END) [予定食数1] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=2 THEN SY.人数 ELSE 0 END END) [予定食数2] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=3 THEN SY.人数 ELSE 0 END END) [予定食数3] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=4 THEN SY.人数 ELSE 0 END END) [予定食数4] " & Environment.NewLine
            sel_sql = sel_sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=5 THEN SY.人数 ELSE 0 END END) [予定食数5] " & Environment.NewLine
            sel_sql = sel_sql & "      FROM [{0}] KY " & Environment.NewLine
            ' M_施設入所者 supplies one row per resident category, and each of those rows is matched to
            ' its own base and plan rows through 設定区分.
            sel_sql = sel_sql & "      INNER JOIN M_施設 SI ON KY.施設番号=SI.施設番号 " & Environment.NewLine
            sel_sql = sel_sql & "      INNER JOIN M_施設入所者 SN ON KY.施設番号=SN.施設番号 " & Environment.NewLine
            ' Planned counts are taken only at the facility level, where 学年番号 and クラス番号 are both
            ' 0.
            sel_sql = sel_sql & "      LEFT JOIN T_食数予定 SY " & Environment.NewLine
            sel_sql = sel_sql & vbTab & vbTab & "    ON KY.施設番号=SY.施設番号 AND KY.時間区分=SY.時間区分 AND KY.食種区分=SY.食種区分 AND KY.献立枝番=SY.献立枝番 AND KY.献立日=SY.献立日 " & Environment.NewLine
            sel_sql = sel_sql & vbTab & "       AND SY.学年番号=0 AND SY.クラス番号=0 AND SN.入所者区分=SY.設定区分 " & Environment.NewLine
            ' Menu calendar is joined only when only-implemented days are requested; the later
            ' KC.実施フラグ=1 test drops days with no calendar row or a flag other than 1.
            If prm_jissi_kami = True Then
                sel_sql = sel_sql & "      LEFT JOIN T_献立カレンダー KC " & Environment.NewLine
                sel_sql = sel_sql & vbTab & vbTab & "    ON KY.献立日=KC.献立日 AND KY.施設番号=KC.施設番号 AND KC.時間区分=0 AND KY.食種区分=KC.食種区分 AND KY.献立枝番=KC.献立枝番 " & Environment.NewLine
            End If
            ' SKB pairs each day with every effective start date of the facility on or before that
            ' day.
            sel_sql = sel_sql & "      LEFT JOIN (SELECT DISTINCT 適応開始日, 施設番号 FROM [{1}]) SKB " & Environment.NewLine
            sel_sql = sel_sql & vbTab & vbTab & "    ON KY.献立日>=SKB.適応開始日 " & Environment.NewLine
            sel_sql = sel_sql & vbTab & vbTab & "    AND KY.施設番号=SKB.施設番号 " & Environment.NewLine
            ' SKB2 looks for a start date that is later than SKB's yet still on or before the day;
            ' where none exists, SKB is the latest one in force. With starts S1 < S2 both on or
            ' before the day, the S1 row finds S2 and is dropped, while the S2 row keeps a null
            ' SKB2.
            sel_sql = sel_sql & "      LEFT JOIN (SELECT DISTINCT 適応開始日, 施設番号 FROM [{1}]) SKB2 " & Environment.NewLine
            sel_sql = sel_sql & vbTab & vbTab & "    ON KY.献立日>=SKB2.適応開始日 " & Environment.NewLine
            sel_sql = sel_sql & vbTab & "       AND SKB.適応開始日<SKB2.適応開始日 " & Environment.NewLine
            sel_sql = sel_sql & vbTab & vbTab & "   AND KY.施設番号=SKB2.施設番号 " & Environment.NewLine
            ' Base counts come from the chosen period and must match the weekday of the menu day
            ' through DATEPART(DW), so the stored 曜日区分 has to follow the server's weekday
            ' numbering.
            sel_sql = sel_sql & "      LEFT JOIN [{1}] SK " & Environment.NewLine
            sel_sql = sel_sql & vbTab & vbTab & "    ON SKB.適応開始日=SK.適応開始日 AND KY.施設番号=SK.施設番号 AND KY.時間区分=SK.時間区分 AND KY.食種区分=SK.食種区分 AND KY.献立枝番=SK.献立枝番 " & Environment.NewLine
            sel_sql = sel_sql & vbTab & "       AND SN.入所者区分=SK.設定区分 AND DATEPART(DW, KY.献立日)= SK.曜日区分 " & Environment.NewLine
            ' Keeps only the latest-period rows. A day with no start date at all has SKB null too,
            ' so it stays in the result with base counts of 0.
            sel_sql = sel_sql & "      WHERE SKB2.適応開始日 IS NULL " & Environment.NewLine
            If prm_jissi_kami = True Then
                sel_sql = sel_sql & "        AND KC.実施フラグ=1 " & Environment.NewLine
            End If
            sel_sql = sel_sql & "      GROUP BY KY.施設番号, KY.時間区分, KY.食種区分, KY.献立枝番, KY.献立日 " & Environment.NewLine
            sel_sql = sel_sql & ") a " & Environment.NewLine

            ' {0} is the key table and {1} is the base-count table; the day table was used only in
            ' the key fill.
            sel_sql = String.Format(sel_sql, wtbl_name_m, wtbl_name)

            dt_d = dbm.fncGetQueryData(sel_sql)
            dv = New DataView(dt_d)

        Catch ex As clsShard.ThrowException
            ' A ThrowException from a lower layer gets this method added to its path and is
            ' rethrown unchanged.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped into ThrowException with this class and method name.
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        Finally
            ' Both work tables built here are dropped whether the query succeeded or failed; the
            ' day table is left to its own routine.
            subDropWkTable(wtbl_name_m)
            subDropWkTable(wtbl_name)
        End Try

        fncGetSsuDvEx = dv

    End Function


    ''' <summary>
    ''' Creates the base-count work table and copies T_食数基本 rows for each facility from the period
    ''' in force at prm_term_from up to prm_term_to. When prm_sisetu_no is Nothing or empty, only
    ''' the create and key statements run, so the table is left empty.
    ''' </summary>
    Private Sub subSetBaseSsuWk(ByVal prm_sisetu_no() As Integer, ByVal prm_term_from As String, ByVal prm_term_to As String, ByVal prm_wtbl_name As String)

        Dim sql() As String
        Dim dbm As New clsDbMain
        Dim iSql As Integer = -1
        Dim yukoStart As String
        Dim sel_sql As String
        Dim dt_yuko As DataTable
        Dim ii As Integer

        iSql = iSql + 1
        ReDim Preserve sql(iSql)
        sql(iSql) = "CREATE TABLE [{0}]( "
        sql(iSql) += " [適応開始日] nvarchar(8) NOT NULL"
        sql(iSql) += ", [施設番号] smallint NOT NULL"
        sql(iSql) += ", [時間区分] smallint NOT NULL"
        sql(iSql) += ", [食種区分] smallint NOT NULL"
        sql(iSql) += ", [献立枝番] smallint NOT NULL"
        sql(iSql) += ", [設定区分] smallint NOT NULL"
        sql(iSql) += ", [曜日区分] smallint NOT NULL"
        sql(iSql) += ", [人数] smallint NOT NULL"
        sql(iSql) += ") "
        sql(iSql) = String.Format(sql(iSql), prm_wtbl_name)

        ' The key includes 曜日区分 and 設定区分, so one period holds one count per weekday and resident
        ' category.
        iSql = iSql + 1
        ReDim Preserve sql(iSql)
        sql(iSql) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
        sql(iSql) += "PRIMARY KEY([適応開始日],[施設番号],[時間区分],[食種区分],[献立枝番],[設定区分],[曜日区分])"
        sql(iSql) = String.Format(sql(iSql), prm_wtbl_name)

        yukoStart = ""
        sel_sql = ""
        'スタートの有効期間が先頭行以降の場合、スタート時点の有効期間がない問題に対応
        'スタートの有効期間で代用する


        For ii = 0 To If(prm_sisetu_no Is Nothing, 0, prm_sisetu_no.Length) - 1
            'スタート時点の有効期間
            sel_sql = String.Format("SELECT TOP (1) 適応開始日 FROM T_食数基本 WHERE 適応開始日<='{0}' AND 施設番号={1} ORDER BY 適応開始日 DESC ", Replace(prm_term_from, "'", "''"), prm_sisetu_no(ii))
            dt_yuko = dbm.fncGetQueryData(sel_sql)
            Try
                ' When no period starts on or before prm_term_from, "00000000" is used as the
                ' lower bound, so BETWEEN takes every row up to prm_term_to.
                yukoStart = "00000000"
                If dt_yuko.Rows.Count > 0 Then
                    yukoStart = dt_yuko.Rows(0).Item("適応開始日")
                End If
            Finally
                If Not dt_yuko Is Nothing Then
                    dt_yuko.Dispose()
                End If
            End Try

            iSql = iSql + 1
            ReDim Preserve sql(iSql)
            ' Rows start at the period found above, not at prm_term_from, so that the days at the
            ' start of the term still have a period in force.
            sql(iSql) = "INSERT INTO [{0}] " & Environment.NewLine
            sql(iSql) += "SELECT 適応開始日, 施設番号, 時間区分, 食種区分, 献立枝番, 設定区分, 曜日区分, 人数 " & Environment.NewLine
            sql(iSql) += "FROM T_食数基本 " & Environment.NewLine
            ' Quotes in the date strings are doubled before they are placed into the literals; the
            ' facility number is an Integer and is inserted directly.
            sql(iSql) += "WHERE 適応開始日 BETWEEN '{1}' AND '{2}' AND 施設番号={3}"
            sql(iSql) = String.Format(sql(iSql), prm_wtbl_name, Replace(yukoStart, "'", "''"), Replace(prm_term_to, "'", "''"), prm_sisetu_no(ii))

        Next

        ' All statements run in one call after the loop, which means every facility's period
        ' lookup happens before any insert.
        dbm.fncDbExec(sql)

    End Sub

    ''' <summary>
    ''' 発注グループから施設番号一覧を取得
    ''' </summary>
    ''' <param name="prm_hattyu_grp_no">発注グループ番号</param>
    ''' <returns>施設番号一覧</returns>
    Public Function fncGetHattyuGrpSisetuNo(ByVal prm_hattyu_grp_no As Integer) As Integer()
        ' Stays Nothing when the group has no facilities; subSetBaseSsuWk accepts Nothing and
        ' copies no rows.
        Dim wDt_S() As Integer = Nothing
        Dim db As New clsDbMain

        ' Read from GenbaDB; the Using block disposes the table after its numbers are copied out.
        Using sisetuTbl As DataTable = db.fncGetQueryData("SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号 =" & prm_hattyu_grp_no.ToString, , clsEnum.e_db_kind.GenbaDB)
            For ii As Integer = 0 To sisetuTbl.Rows.Count - 1
                ' The array grows by one element per row while keeping earlier values, so its
                ' length always equals the row count.
                ReDim Preserve wDt_S(ii)
                wDt_S(ii) = sisetuTbl.Rows(ii).Item("施設番号")
            Next
            fncGetHattyuGrpSisetuNo = wDt_S
        End Using

    End Function


    ''' <summary>
    ''' 発注グループから施設情報を取得
    ''' </summary>
    ''' <param name="prm_hattyu_grp_no">発注グループ番号</param>
    ''' <returns></returns>
    Public Function fncGetHattyuGrpSisetuInfo(ByVal prm_hattyu_grp_no As Integer) As DataTable
        ' Returns every M_施設 column for the group; the caller receives the DataTable and is
        ' responsible for disposing it.
        Dim db As New clsDbMain
        Dim dt_s As DataTable = db.fncGetQueryData("SELECT * FROM M_施設 WHERE 発注グループ番号 =" & prm_hattyu_grp_no.ToString, , clsEnum.e_db_kind.GenbaDB)
        fncGetHattyuGrpSisetuInfo = dt_s
    End Function

    ''' <summary>
    ''' 個人主食加味の取得
    ''' </summary>
    ''' <param name="prm_hattyu_grp_no">発注グループ番号</param>
    ''' <returns>個人主食加味(True/False)</returns>
    Public Function fncGetKojinSyusyokuKami(ByVal prm_hattyu_grp_no As Integer) As Boolean
        Dim ret As Boolean = False

        Dim db As New clsDbMain
        Using dtGrp As DataTable = db.fncGetQueryData("SELECT 個人主食加味 FROM M_発注グループ設定 WHERE 発注グループ番号 =" & prm_hattyu_grp_no.ToString, , clsEnum.e_db_kind.GenbaDB)
            ' Needs a settings row for the group, because Rows(0) is read without a count check. A
            ' stored 0 gives False, and any other value gives True through Option Strict Off
            ' conversion.
            ret = If(dtGrp.Rows(0).Item("個人主食加味") = 0, 0, 1)
        End Using

        Return ret
    End Function
    ''' <summary>
    ''' 発注グループ番号の取得
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <returns>発注グループ番号</returns>
    Public Function fncGetSisetuNoHattyuGrp(ByVal prm_sisetu_no As Integer) As Integer
        ' Returns 0 when the facility is not found in M_施設.
        Dim ret As Integer = 0

        Dim db As New clsDbMain
        Dim sisetuTbl As DataTable = db.fncGetQueryData("SELECT 発注グループ番号 FROM M_施設 WHERE 施設番号=" & prm_sisetu_no.ToString, , clsEnum.e_db_kind.GenbaDB)
        Try
            If sisetuTbl.Rows.Count > 0 Then
                ret = sisetuTbl.Rows(0).Item("発注グループ番号")
            End If
        Finally
            If Not sisetuTbl Is Nothing Then
                sisetuTbl.Dispose()
            End If
        End Try

        Return ret
    End Function

    ''' <summary>栄養価情報に合わせた栄養価データを返す</summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_eiyoka_inf">栄養価情報</param>
    ''' <param name="prm_hitoriBunG">一人分量[g]/分母</param>
    ''' <param name="prm_timeKbn">時間区分</param>
    ''' <param name="prm_shokushuKbn">食種区分</param>
    ''' <returns>データの取得結果</returns>
    ''' <remarks></remarks>
    Public Function fncGetKonEiyokaSisetu(ByVal prm_eiyoka_inf() As srtEiyoka, _
                                          ByVal prm_sisetu_no As Integer, _
                                          ByVal prm_timeKbn As Integer, _
                                          ByVal prm_shokushuKbn As Integer, _
                                          ByVal prm_edaNo As Integer, _
                                          ByVal prm_konday As String, _
                                          Optional ByVal prm_ryoriNo As Integer = -1, _
                                          Optional ByVal prm_sys_netu_umu As Boolean = False, _
                                          Optional ByRef prm_hitoriBunG As Double = 0, _
                                          Optional ByRef prm_konkind As e_kon_kind = e_kon_kind.yotei, _
                                          Optional ByVal prm_Zanshoku_flg As e_zanshoku = e_zanshoku.no, _
                                          Optional ByVal prm_strTblNm_Pre As String = "", _
                                          Optional ByVal prm_konday_to As String = "", _
                                          Optional ByRef prm_KonTankaSum As Double = 0, _
                                          Optional ByRef prm_KonTankaTax() As Double = Nothing, _
                                          Optional ByVal prm_tax_ritu() As Decimal = Nothing) As Double()
        Dim db As New clsDbMain
        Dim data_kind As clsEnum.e_data_kind
        Dim cnt As Integer = 0
        Dim array_eiyo() As Double
        Dim wSql_sel1 As String = ""
        Dim wSql_sel2 As String
        Dim wSql_Where As String = ""
        Dim sKomokuId As String = ""

        Dim dt_eiyo As DataTable
        Dim n_eiyo As Integer
        Dim i_eiyo As Integer
        Dim i As Integer

        Dim data As Decimal
        Dim keta As Integer
        Dim wstr2 As String
        Dim ii As Integer

        wSql_sel2 = ""
        wstr2 = ""

        '入力区分
        If prm_konkind = e_kon_kind.jisseki Then
            data_kind = clsEnum.e_data_kind.k_jsk22
            sKomokuId = "熱損耗フラグ"
            If prm_Zanshoku_flg = e_zanshoku.yes Then
                wSql_sel2 = "ROUND(一人分量g1 - (一人分量g1 * 残食率 * 0.01),2) "
            Else
                wSql_sel2 = "一人分量g1"
            End If
        Else
            data_kind = clsEnum.e_data_kind.k_kon22
            sKomokuId = "熱損耗フラグ"
            wSql_sel2 = "一人分量g1"
        End If

        'SELECT 項目追加
        If Not prm_eiyoka_inf Is Nothing Then
            cnt = prm_eiyoka_inf.Length
            wSql_sel1 = db.fncGetEiyokaSelectSql(prm_eiyoka_inf, wSql_sel2, sKomokuId, prm_sys_netu_umu, True)
        End If
        wSql_sel1 = wSql_sel1 & ",SUM(" & wSql_sel2 & ") [一人分量g] "
        ' With cnt = 0 this gives an empty array, and the empty array is what the function
        ' returns.
        ReDim array_eiyo(cnt - 1)

        ' A Double is never Nothing, so both totals are always reset to 0 and the later sums
        ' always run, which means the query result must provide 単価.
        If IsNothing(prm_hitoriBunG) = False Then
            prm_hitoriBunG = 0
        End If
        If IsNothing(prm_KonTankaSum) = False Then
            prm_KonTankaSum = 0
        End If
        ' Any array the caller passes is replaced by a three-element array: index 0 holds the
        ' overall total and indexes 1 and 2 hold the tax-category totals. Passing the array also
        ' adds M_食品.消費税率区分 to the fncGetTblData call.
        If IsNothing(prm_KonTankaTax) = False Then
            ReDim prm_KonTankaTax(2)
            prm_KonTankaTax(0) = 0
            prm_KonTankaTax(1) = 0
            prm_KonTankaTax(2) = 0
            wstr2 = "M_食品.消費税率区分"
        End If
        'Where区
        wSql_Where = "T_献立{4}料理.施設番号 = {0} " & Environment.NewLine
        wSql_Where = wSql_Where & "AND T_献立{4}料理.時間区分 " & If(prm_timeKbn = 0, ">0", "={1}") & Environment.NewLine
        wSql_Where = wSql_Where & "AND T_献立{4}料理.食種区分 " & If(prm_shokushuKbn = 0, ">0", "={2}") & Environment.NewLine
        wSql_Where = wSql_Where & "AND T_献立{4}料理.献立枝番 " & If(prm_edaNo = -1, ">-1", "={3}") & Environment.NewLine
        wSql_Where = wSql_Where & "AND T_献立{4}料理.献立日 "
        ' An empty prm_konday_to means a single day; otherwise, the inclusive range prm_konday
        ' through prm_konday_to is used.
        If prm_konday_to.Length = 0 Then
            wSql_Where = wSql_Where & String.Format("='{0}'", Replace(prm_konday, "'", "''")) & Environment.NewLine
        Else
            wSql_Where = wSql_Where & String.Format("BETWEEN '{0}' AND '{1}' ", Replace(prm_konday, "'", "''"), Replace(prm_konday_to, "'", "''")) & Environment.NewLine
        End If
        wSql_Where = String.Format(wSql_Where, prm_sisetu_no, prm_timeKbn, prm_shokushuKbn, prm_edaNo, pri_strKonKind(prm_konkind))

        ' The dish filter is formatted in a second pass over the already-filled string, reusing
        ' {0} and {1} for the dish number and the kind.
        If prm_ryoriNo > 0 Then
            wSql_Where = wSql_Where & "AND T_献立{1}料理.料理番号 = {0} " & Environment.NewLine
            wSql_Where = String.Format(wSql_Where, prm_ryoriNo, pri_strKonKind(prm_konkind))
        End If

        ' The two table names, each with the optional prefix, are passed as one tab-separated
        ' string.
        dt_eiyo = db.fncGetTblData(data_kind, wSql_sel1, wSql_Where, "[" & prm_strTblNm_Pre & "T_献立" & pri_strKonKind(prm_konkind) & "料理]" & vbTab & "[" & prm_strTblNm_Pre & "T_献立" & pri_strKonKind(prm_konkind) & "食品]", wstr2)

        Try

            n_eiyo = dt_eiyo.Rows.Count
            For i_eiyo = 0 To n_eiyo - 1
                If IsNothing(prm_hitoriBunG) = False Then
                    prm_hitoriBunG = prm_hitoriBunG + dt_eiyo.Rows(i_eiyo).Item("一人分量g")
                End If
                If IsNothing(prm_KonTankaSum) = False Then
                    prm_KonTankaSum = prm_KonTankaSum + dt_eiyo.Rows(i_eiyo).Item("単価")
                End If
                If IsNothing(prm_KonTankaTax) = False Then
                    ' 外税単価 is added both to the slot for its 消費税率区分 and to index 0, so index 0
                    ' ends up as the sum of all categories.
                    prm_KonTankaTax(dt_eiyo.Rows(i_eiyo).Item("消費税率区分")) = prm_KonTankaTax(dt_eiyo.Rows(i_eiyo).Item("消費税率区分")) + dt_eiyo.Rows(i_eiyo).Item("外税単価")
                    prm_KonTankaTax(0) = prm_KonTankaTax(0) + dt_eiyo.Rows(i_eiyo).Item("外税単価")
                End If

                For ii = 0 To cnt - 1
                    keta = prm_eiyoka_inf(ii).deci_keta
                    ' Each nutrient is rounded per row to its deci_keta digits in sisyagonyu mode
                    ' before it is added, so the total is a sum of rounded values.
                    data = dt_eiyo.Rows(i_eiyo).Item("栄養価" & prm_eiyoka_inf(ii).no.ToString())
                    array_eiyo(ii) = array_eiyo(ii) + Double.Parse(fncHasuShori(e_hasu_mode.sisyagonyu, data, keta))
                Next ii
            Next i_eiyo

            ' Turns the category totals into tax amounts truncated to 2 decimals. This requires
            ' prm_KonTankaTax to have been passed, and prm_tax_ritu to have no more than three
            ' elements.
            If Not IsNothing(prm_tax_ritu) Then
                Dim dTmp As Decimal = 0

                For i = 1 To prm_tax_ritu.Length - 1
                    dTmp = prm_KonTankaTax(i) * (prm_tax_ritu(i) / 100)
                    prm_KonTankaTax(i) = fncHasuShori(e_hasu_mode.kirisute, dTmp, 2)
                Next i
                ' The overall tax uses the rate at index 1. For example, totals of 500 in category
                ' 1 and 300 in category 2, at rates 8 and 10, give 40, 30 and 800 × 0.08 = 64.
                dTmp = prm_KonTankaTax(0) * (prm_tax_ritu(1) / 100)
                prm_KonTankaTax(0) = fncHasuShori(e_hasu_mode.kirisute, dTmp, 2)
            End If

            fncGetKonEiyokaSisetu = array_eiyo

        Finally

            ' The query table is disposed even when summing fails; the arrays and ByRef totals are
            ' the only results kept.
            If Not dt_eiyo Is Nothing Then
                dt_eiyo.Dispose()
            End If

        End Try

    End Function

End Class
