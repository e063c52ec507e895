' Turns planned menus into per-food usage quantities and per-menu-day meal counts by building SQL
' text and running it through clsDbMain. subInsUseRyoCalcRyoSsu empties the W_使用量計算 work table,
' then refills it in the same batch from planned menu foods and dishes, facility resident
' categories, the menu calendar, the food master and the W_料理調理日 work table. fncGetSsuDv has
' subSetBaseSsuWk prepare a W_基本食数 work table, reads base and planned counts per menu day from it,
' and drops it in Finally. Both methods put their arguments into the SQL with String.Format after
' doubling single quotes, and both raise errors as clsShard.ThrowException.
Imports FarPoint.Win.Spread.CellType
Imports System.Data.SqlClient
Partial Public Class clsCommon

    '================================================
    'クラス名       ：clsCommon
    ' 
    '機能           ：使用量計算データ作成
    '             
    '戻り値         ：なし
    '             
    '引数           ：なし
    ' 
    '作成日         ：
    '================================================
    Public Sub subInsUseRyoCalcRyoSsu(ByVal prm_hachu_grp_no As Integer _
                     , ByVal prm_term_from As String _
                     , ByVal prm_term_to As String _
                     , Optional ByVal prm_gyo_cd As String = "" _
                     , Optional ByVal prm_hachu_kbn As clsEnum.e_hacchu_kbn = clsEnum.e_hacchu_kbn.hacchu_null _
                     , Optional ByVal prm_sisetu_no_serch As Boolean = False)

        Dim objDB As New clsDbMain
        Dim ComReturn As New clsCommon

        ' Target work table; its name carries the clsShard.pub_strWkPlace prefix, and every run
        ' empties and refills it.
        Dim strWk_Shisetsu_info As String = clsShard.pub_strWkPlace & "W_使用量計算"                          '③W施設情報
        Dim strWk_Konpon_Menu As String = "T_献立予定食品"                          '①W献立
        ' W_料理調理日 is inner-joined below, so it must already hold rows for the requested menus; any
        ' dish without a matching row there produces no usage rows.
        Dim strWk_Ryori_tyoribi As String = clsShard.pub_strWkPlace & "W_料理調理日"                         '②料理調理日("料理"手入力分)
        ' Index of the last filled slot in ArrSql; starts at -1 so the first increment gives slot
        ' 0.
        Dim sip_cnt As Integer = -1
        Dim INSsql As String = ""
        Dim SQLstr As String = ""
        Dim ArrSql() As String = Nothing

        sip_cnt = -1

        'Wテーブルをdeleteするように変更
        'TRUNCATEを使用すると、Wテーブル再構築の不具合がある。
        sip_cnt = sip_cnt + 1
        ' ArrSql grows one slot per statement, and the clear statement sits in slot 0 so it runs
        ' before the INSERT in slot 1.
        ReDim Preserve ArrSql(sip_cnt)
        ' The statement that empties the work table depends on the configured database kind:
        ' TRUNCATE for sqlsvr, DELETE for every other kind.
        If clsShard.pub_DbKind = clsEnum.e_db_kind.sqlsvr Then
            ArrSql(sip_cnt) = String.Format("TRUNCATE TABLE [{0}]", strWk_Shisetsu_info)
        Else
            ArrSql(sip_cnt) = String.Format("DELETE FROM [{0}]", strWk_Shisetsu_info)
        End If

        Try


            '⑥文字列の作成
            'a)③W施設情報にINSERTする一覧を作成
            sip_cnt = sip_cnt + 1
            ' Slot 1 receives the INSERT … SELECT, built in three nested levels: A gathers one row
            ' per planned food, B adds per-category quantities, and the outer select totals them.
            ReDim Preserve ArrSql(sip_cnt)
            INSsql = String.Format("INSERT INTO [{0}] ", strWk_Shisetsu_info) & Environment.NewLine
            INSsql = INSsql & "SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番  " & Environment.NewLine
            INSsql = INSsql & vbTab & ",調理形態大分類, 調理形態小分類 " & Environment.NewLine
            INSsql = INSsql & ",料理番号 " & Environment.NewLine
            INSsql = INSsql & vbTab & ",料理名 " & Environment.NewLine
            INSsql = INSsql & vbTab & ",食品群, 食品コード, 食品枝番, 一人分量単位, 一人分量 , 一人分量g, 使用量単位 " & Environment.NewLine

            ' The total is taken from the gram columns divided by 1000 when the food has no master
            ' row or its unit is 0 or 1; otherwise it is the sum of the unit-based columns. Either
            ' way it is rounded to 2 places.
            INSsql = INSsql & vbTab & ",ROUND(CASE WHEN 食品マスタ存在フラグ=0 OR 一人分量単位=0 OR 一人分量単位=1 THEN (使用量g1+使用量g2+使用量g3+使用量g4+使用量g5)/1000 " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "        ELSE 使用量1+使用量2+使用量3+使用量4+使用量5 END,2) [合計使用量] " & Environment.NewLine
            INSsql = INSsql & vbTab & ",使用量g1+使用量g2+使用量g3+使用量g4+使用量g5 [合計使用量g]  " & Environment.NewLine
            INSsql = INSsql & vbTab & ",使用量g1,使用量g2,使用量g3,使用量g4,使用量g5  " & Environment.NewLine
            INSsql = INSsql & vbTab & ",人数1, 人数2, 人数3, 人数4 , 人数5 " & Environment.NewLine
            INSsql = INSsql & " ,0 [個人主食料理番号] ,料理内表示番号, 発注登録区分 " & Environment.NewLine
            INSsql = INSsql & " ,献立料理番号 , 調理日, 調理時間区分, 熱損耗フラグ, 切り方コード " & Environment.NewLine
            INSsql = INSsql & "FROM ( " & Environment.NewLine

            INSsql = INSsql & vbTab & "SELECT B.* " & Environment.NewLine
            ' For categories with a positive head count, unit 0 multiplies the waste-adjusted gram
            ' amount by the head count; other units multiply the amount by the head count and the
            ' conversion factor. Example: unit 2, 一人分量=3, 換算=50, 人数1=10 gives 使用量g1=1500.
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数1>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数1,2) ELSE ROUND(一人分量 * 人数1 * 換算,2) END ELSE 0 END [使用量g1] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数2>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数2,2) ELSE ROUND(一人分量 * 人数2 * 換算,2) END ELSE 0 END [使用量g2] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数3>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数3,2) ELSE ROUND(一人分量 * 人数3 * 換算,2) END ELSE 0 END [使用量g3] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数4>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数4,2) ELSE ROUND(一人分量 * 人数4 * 換算,2) END ELSE 0 END [使用量g4] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数5>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数5,2) ELSE ROUND(一人分量 * 人数5 * 換算,2) END ELSE 0 END [使用量g5] " & Environment.NewLine


            ' Same head counts, but without conversion: the example above gives 使用量1=30. This is
            ' also the 合計使用量 value when only category 1 is set.
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数1>0 THEN ROUND(一人分量 * 人数1,2) ELSE 0 END [使用量1]   " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数2>0 THEN ROUND(一人分量 * 人数2,2) ELSE 0 END [使用量2]   " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数3>0 THEN ROUND(一人分量 * 人数3,2) ELSE 0 END [使用量3]   " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数4>0 THEN ROUND(一人分量 * 人数4,2) ELSE 0 END [使用量4]   " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "   , CASE WHEN 人数5>0 THEN ROUND(一人分量 * 人数5,2) ELSE 0 END [使用量5]   " & Environment.NewLine

            INSsql = INSsql & vbTab & "FROM ( " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "SELECT A.*  " & Environment.NewLine

            '検索条件、指定日の場合と指定期間の場合の2通りあり
            INSsql = INSsql & vbTab & vbTab & "FROM ( "
            ' Level A: one row per food of a planned menu. The dish number shown is 調理日内料理番号 from
            ' W_料理調理日, and the menu's own dish number is kept as 献立料理番号.
            INSsql = INSsql & vbTab & vbTab & "   SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.連番 " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", KS.料理番号 [献立料理番号], RT.調理日内料理番号 [料理番号], KS.食品群, KS.食品コード, KS.食品枝番, KS.一人分量1 [一人分量], KS.一人分量g1 [一人分量g] " & Environment.NewLine
            ' A missing unit is treated as 0 (grams), so later CASE branches always get a value.
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN KS.一人分量単位 IS NULL THEN 0 ELSE KS.一人分量単位 END [一人分量単位]  " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", KS.使用量単位, KS.料理内表示番号, KS.発注登録区分 " & Environment.NewLine
            ' 食品マスタ存在フラグ is 1 when the food master matched, 0 otherwise. The outer total uses it
            ' to choose the gram path.
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN SH.食品群 IS NULL THEN 0 ELSE 1 END [食品マスタ存在フラグ] " & Environment.NewLine
            ' Without a master row, the gram amount is used as it is. With one, unit 0 divides by
            ' the edible share (100 minus 廃棄率, where a 廃棄率 of 100 counts as 0), and units 1–4
            ' multiply the amount by the matching 換算 column.
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN SH.食品群 IS NULL THEN KS.一人分量g1 ELSE CASE KS.一人分量単位 WHEN 0 THEN ROUND(KS.一人分量g1 / ((100-CASE WHEN SH.廃棄率=100 THEN 0 ELSE SH.廃棄率 END)/100),2) " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHEN 1 THEN KS.一人分量1*換算1 WHEN 2 THEN KS.一人分量1*換算2  WHEN 3 THEN KS.一人分量1*換算3  WHEN 4 THEN KS.一人分量1*換算4 END END [純一人分量g]  " & Environment.NewLine
            ' Conversion factor matching 純一人分量g: 1 when there is no master row or the unit is 0,
            ' otherwise 換算1–換算4 chosen by the unit.
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN SH.食品群 IS NULL THEN 1 ELSE CASE KS.一人分量単位 WHEN 0 THEN 1 WHEN 1 THEN 換算1 WHEN 2 THEN 換算2 WHEN 3 THEN 換算3 WHEN 4 THEN 換算4 END END [換算]  " & Environment.NewLine

            ' A head count is zeroed when the menu day has no calendar row marked for execution,
            ' or when the facility has no residents of that category. Otherwise it is the dish's
            ' 食数 for that category.
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN KC.施設番号 IS NULL OR SN.入所者1=0 THEN 0 ELSE KR.食数1 END [人数1] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN KC.施設番号 IS NULL OR SN.入所者2=0 THEN 0 ELSE KR.食数2 END [人数2] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN KC.施設番号 IS NULL OR SN.入所者3=0 THEN 0 ELSE KR.食数3 END [人数3] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN KC.施設番号 IS NULL OR SN.入所者4=0 THEN 0 ELSE KR.食数4 END [人数4] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", CASE WHEN KC.施設番号 IS NULL OR SN.入所者5=0 THEN 0 ELSE KR.食数5 END [人数5] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & vbTab & ", KR.調理形態大分類, KR.調理形態小分類 " & Environment.NewLine
            INSsql = INSsql & "             , RT.料理名 " & Environment.NewLine
            INSsql = INSsql & "             , RT.調理日, RT.調理時間区分, KS.熱損耗フラグ, KS.切り方コード " & Environment.NewLine
            INSsql = INSsql & String.Format("  FROM [{0}] KS ", strWk_Konpon_Menu) & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "  INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 " & Environment.NewLine
            ' SN collapses M_施設入所者 into one row per facility, with a 0/1 flag per resident
            ' category. Because it is grouped, this join cannot multiply the food rows.
            INSsql = INSsql & vbTab & vbTab & "  INNER JOIN (SELECT 施設番号, MAX(CASE WHEN 入所者区分=1 THEN 1 ELSE 0 END) [入所者1] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "                             , MAX(CASE WHEN 入所者区分=2 THEN 1 ELSE 0 END) [入所者2] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "                             , MAX(CASE WHEN 入所者区分=3 THEN 1 ELSE 0 END) [入所者3] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "                             , MAX(CASE WHEN 入所者区分=4 THEN 1 ELSE 0 END) [入所者4] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "                             , MAX(CASE WHEN 入所者区分=5 THEN 1 ELSE 0 END) [入所者5] " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "              FROM M_施設入所者 " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "              GROUP BY 施設番号 ) SN " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "              ON SI.施設番号=SN.施設番号 " & Environment.NewLine
            ' Joining the planned dish on all six key columns supplies the meal counts and
            ' cooking-style classes for each food.
            INSsql = INSsql & "       INNER JOIN T_献立予定料理 KR " & Environment.NewLine
            INSsql = INSsql & "       ON KR.施設番号 = KS.施設番号 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.時間区分 = KS.時間区分 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.食種区分 = KS.食種区分 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.献立枝番 = KS.献立枝番 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.献立日   = KS.献立日 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.料理番号 = KS.料理番号 " & Environment.NewLine

            INSsql = INSsql & String.Format("INNER JOIN [{0}] RT ", strWk_Ryori_tyoribi) & Environment.NewLine
            INSsql = INSsql & "       ON KR.施設番号 = RT.施設番号 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.時間区分 = RT.時間区分 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.食種区分 = RT.食種区分 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.献立枝番 = RT.献立枝番 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.献立日   = RT.献立日 " & Environment.NewLine
            INSsql = INSsql & "         AND KR.料理番号 = RT.料理番号 " & Environment.NewLine

            ' The calendar is matched on 時間区分 = 0 rather than on the menu's own 時間区分, and only
            ' rows with 実施フラグ=1 count. A miss leaves KC null, which zeroes all head counts instead
            ' of dropping the row.
            INSsql = INSsql & vbTab & vbTab & "  LEFT JOIN T_献立カレンダー KC " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & "  ON KC.施設番号 = KS.施設番号 " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & "AND KC.時間区分 = 0 " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & "AND KC.食種区分 = KS.食種区分 " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & "AND KC.献立枝番 = KS.献立枝番 " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & "AND KC.献立日   = KS.献立日 " & Environment.NewLine
            INSsql = INSsql & vbTab & vbTab & vbTab & "AND KC.実施フラグ=1 " & Environment.NewLine

            ' Left join, so foods absent from the master stay in the result and take the no-master
            ' branches above.
            INSsql = INSsql & vbTab & vbTab & "  LEFT JOIN M_食品 SH ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番=SH.食品枝番 " & Environment.NewLine

            ' The same {0} placeholder holds prm_hachu_grp_no in both branches; the flag decides
            ' whether it is compared with the order group or with the facility number. Only lot 0
            ' rows within the inclusive date range are taken.
            If prm_sisetu_no_serch = False Then
                '発注グループ番号検索の場合
                INSsql = INSsql & "       WHERE SI.発注グループ番号={0} AND KS.献立日 BETWEEN '{1}' AND '{2}' AND KS.ロット番号=0 " & Environment.NewLine
            Else
                '施設番号検索の場合
                INSsql = INSsql & "       WHERE SI.施設番号={0} AND KS.献立日 BETWEEN '{1}' AND '{2}' AND KS.ロット番号=0 " & Environment.NewLine
            End If


            'ステータス
            INSsql = INSsql & String.Format("  AND KS.ステータス IN({0},{1}) ", Integer.Parse(clsEnum.e_status.ST_KARI), Integer.Parse(clsEnum.e_status.ST_TYOUSEIZUMI))

            '追加処理 発注業者コード
            INSsql = INSsql & If(prm_gyo_cd.Length > 0, "  AND (KS.発注登録区分=0 OR KS.発注業者コード='" & prm_gyo_cd.Replace("'", "''").Replace("{", "{{").Replace("}", "}}") & "')", "") & Environment.NewLine

            ' A negative order-kind value means no filter. Any other value compares with SH, and
            ' because SH is left-joined, this also drops foods that have no master row.
            INSsql = INSsql & If(CInt(prm_hachu_kbn) < 0, "", "  AND SH.発注区分=" & CInt(prm_hachu_kbn))
            INSsql = INSsql & "      ) A"

            INSsql = INSsql & "    ) B" & Environment.NewLine
            INSsql = INSsql & ") C" & Environment.NewLine
            ' The text is formatted only once here, which is why the supplier code above had its
            ' braces doubled. The dates are embedded as quoted strings after doubling any single
            ' quotes.
            ArrSql(sip_cnt) = String.Format(INSsql, prm_hachu_grp_no, Replace(prm_term_from, "'", "''"), Replace(prm_term_to, "'", "''"))
            ' Both statements go to fncDbExec together in array order.
            objDB.fncDbExec(ArrSql, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

        Catch ex As clsShard.ThrowException
            ' A ThrowException from lower layers gets this type and method recorded through
            ' subAddKeiro and is rethrown unchanged.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException that keeps the original as the
            ' inner exception and names this method.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Returns one row per planned menu (facility, time, meal type, branch, date) for one facility
    ''' and an inclusive date range. Each row holds base counts 1–5 from the work table and planned
    ''' counts 1–5 from T_食数予定; prm_jissi_kami limits it to days the calendar marks for execution.
    ''' </summary>
    Public Function fncGetSsuDv(ByVal prm_sisetu_no As Integer, ByVal prm_term_from As String, ByVal prm_term_to As String _
    , Optional ByVal prm_jissi_kami As Boolean = False _
    ) As DataView

        Dim objDB As New clsDbMain
        Dim DsData As DataView
        Dim Sql As String = ""

        Dim strWk_basic_ssu As String = clsShard.pub_strWkPlace & "W_基本食数"

        Try
            ' Called with a one-element facility array and the same work-table name that the query
            ' reads as placeholder {3}.
            Call subSetBaseSsuWk(New Integer() {prm_sisetu_no}, prm_term_from, prm_term_to, strWk_basic_ssu)

            '③基本食数と、献立予定の人数を求める、
            Sql = Sql & "      SELECT KY.施設番号, KY.時間区分, KY.食種区分, KY.献立枝番, KY.献立日   " & Environment.NewLine
            ' M_施設入所者 is inner-joined without grouping, so each menu row repeats once per resident
            ' category of the facility. Each repeat feeds only its own category's column, and a
            ' missing SK match adds 0.
            Sql = Sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=1 THEN SK.人数 ELSE 0 END END) [基本食数1] " & Environment.NewLine
            Sql = Sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=2 THEN SK.人数 ELSE 0 END END) [基本食数2] " & Environment.NewLine
            Sql = Sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=3 THEN SK.人数 ELSE 0 END END) [基本食数3] " & Environment.NewLine
            Sql = Sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=4 THEN SK.人数 ELSE 0 END END) [基本食数4] " & Environment.NewLine
            Sql = Sql & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=5 THEN SK.人数 ELSE 0 END END) [基本食数5] " & Environment.NewLine

            ' Planned counts come from whole-facility rows only (学年番号=0, クラス番号=0), matched to the
            ' category through 設定区分.
            Sql = Sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=1 THEN SY.人数 ELSE 0 END END) [予定食数1] " & Environment.NewLine
            Sql = Sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=2 THEN SY.人数 ELSE 0 END END) [予定食数2] " & Environment.NewLine
            Sql = Sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=3 THEN SY.人数 ELSE 0 END END) [予定食数3] " & Environment.NewLine
            Sql = Sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=4 THEN SY.人数 ELSE 0 END END) [予定食数4] " & Environment.NewLine
            Sql = Sql & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=5 THEN SY.人数 ELSE 0 END END) [予定食数5] " & Environment.NewLine

            '③基本食数と行献立の人数を求める、
            Sql = Sql & "      FROM T_献立予定 KY " & Environment.NewLine
            Sql = Sql & "      INNER JOIN M_施設 SI ON KY.施設番号=SI.施設番号 " & Environment.NewLine
            ' A facility with no M_施設入所者 rows yields no result rows at all, because this join is
            ' an inner join.
            Sql = Sql & "      INNER JOIN M_施設入所者 SN ON KY.施設番号=SN.施設番号 " & Environment.NewLine

            Sql = Sql & "      LEFT JOIN T_食数予定 SY " & Environment.NewLine
            Sql = Sql & vbTab & vbTab & "    ON KY.施設番号=SY.施設番号 AND KY.時間区分=SY.時間区分 AND KY.食種区分=SY.食種区分 AND KY.献立枝番=SY.献立枝番 AND KY.献立日=SY.献立日 " & Environment.NewLine
            Sql = Sql & vbTab & "       AND SY.学年番号=0 AND SY.クラス番号=0 AND SN.入所者区分=SY.設定区分 " & Environment.NewLine
            ' This join only narrows the result: the WHERE clause later requires 実施フラグ=1, so menus
            ' without a matching calendar row drop out.
            If prm_jissi_kami = True Then
                Sql = Sql & "      LEFT JOIN T_献立カレンダー KC " & Environment.NewLine
                Sql = Sql & vbTab & vbTab & "    ON KY.献立日=KC.献立日 AND KY.施設番号=KC.施設番号 AND KC.時間区分=0 AND KY.食種区分=KC.食種区分 AND KY.献立枝番=KC.献立枝番 " & Environment.NewLine
            End If

            'DateNからDateNの間の（ `献立日以下で一番近い日、 ２つ取得してBaseSsuから求める `となる。
            Sql = Sql & "      LEFT JOIN (SELECT DISTINCT 適応開始日, 施設番号 FROM [{3}]) SKB " & Environment.NewLine
            Sql = Sql & vbTab & vbTab & "    ON KY.献立日>=SKB.適応開始日 " & Environment.NewLine
            Sql = Sql & vbTab & vbTab & "    AND KY.施設番号=SKB.施設番号 " & Environment.NewLine
            ' SKB and SKB2 together select the latest 適応開始日 on or before the menu date. For
            ' example, with start dates 04-01 and 10-01 and a menu on 11-15, the 04-01 row finds
            ' 10-01 as SKB2 and is discarded. Only 10-01 survives the SKB2 IS NULL test.
            Sql = Sql & "      LEFT JOIN (SELECT DISTINCT 適応開始日, 施設番号 FROM [{3}]) SKB2 " & Environment.NewLine
            Sql = Sql & vbTab & vbTab & "    ON KY.献立日>=SKB2.適応開始日 " & Environment.NewLine
            Sql = Sql & vbTab & "       AND SKB.適応開始日<SKB2.適応開始日 " & Environment.NewLine
            Sql = Sql & vbTab & vbTab & "   AND KY.施設番号=SKB2.施設番号 " & Environment.NewLine

            ' Base counts are read from the chosen start date for the same menu keys and resident
            ' category.
            Sql = Sql & "      LEFT JOIN [{3}] SK " & Environment.NewLine
            Sql = Sql & vbTab & vbTab & "    ON SKB.適応開始日=SK.適応開始日 AND KY.施設番号=SK.施設番号 AND KY.時間区分=SK.時間区分 AND KY.食種区分=SK.食種区分 AND KY.献立枝番=SK.献立枝番 " & Environment.NewLine
            ' The weekday is matched on DATEPART(DW), so 曜日区分 must follow that numbering, which
            ' depends on the server's DATEFIRST setting.
            Sql = Sql & vbTab & "       AND SN.入所者区分=SK.設定区分 AND DATEPART(DW, KY.献立日)= SK.曜日区分 " & Environment.NewLine

            Sql = Sql & "      WHERE SI.施設番号={0} AND KY.献立日 BETWEEN '{1}' AND '{2}' " & Environment.NewLine
            ' Keeps only the latest start date. When no start date precedes the menu date, SKB is
            ' null, so SKB2 is null too; the row survives with base counts of 0.
            Sql = Sql & "        AND SKB2.適応開始日 IS NULL " & Environment.NewLine

            If prm_jissi_kami = True Then
                Sql = Sql & "        AND KC.実施フラグ=1 " & Environment.NewLine
            End If

            Sql = Sql & "      GROUP BY KY.施設番号, KY.時間区分, KY.食種区分, KY.献立枝番, KY.献立日 " & Environment.NewLine

            ' Fills the placeholders: {0} facility, {1}/{2} the quote-doubled period bounds, {3}
            ' the work table name.
            Sql = String.Format(Sql, prm_sisetu_no, Replace(prm_term_from, "'", "''"), Replace(prm_term_to, "'", "''"), strWk_basic_ssu)

            ' Wraps the returned table in a DataView so callers can filter or sort it without a
            ' second query.
            DsData = New DataView(objDB.fncGetQueryData(Sql, "", clsEnum.e_db_kind.none))

            Return DsData


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Drops the work table on every exit, including errors. The query data has already
            ' been read by then, so the returned view does not depend on the table.
            subDropWkTable(strWk_basic_ssu, "", clsEnum.e_db_kind.none)
        End Try

    End Function

End Class
