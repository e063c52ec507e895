' Builds the SQL that recalculates order quantities (使用量1, 使用量2) for menu food rows in T_献立予定食品,
' and checks which menus and order groups such a recalculation touches. subGetUseRyoUpdSql runs a
' SELECT that recomputes both quantities from a CASE template and adds one UPDATE per affected row
' to a caller-owned SQL array, plus an optional status UPDATE; it only adds the statements and
' does not run them. fncShowMsgHatyuRecalc uses a TOP(1) query to check whether any selected menu
' is in a given status, and asks the user to confirm if so. fncGetKonGrpDt widens a set of menus
' to every menu that shares their order groups. All three identify a menu by facility, time, meal
' type, branch number and date, and double single quotes in dates.
Option Strict Off
Option Explicit On
Imports FarPoint.Win.Spread
Imports System.Text
Imports System.Windows.Forms

Partial Public Class clsCommon

	''' <summary>
    ''' 発注量を再計算するSQL文を実行します
	''' </summary>
	''' <param name="prm_db_kind">ＳＱＬサーバー接続先区分</param>
    ''' <param name="prm_strSql">引数に設定されたSQL文</param>
    ''' <param name="prm_intSqlIdx">SQL文設定済み配列番号</param>
    ''' <param name="prm_sisetu_no">施設番号</param>
	''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
	''' <param name="prm_eda_no">献立枝番</param>
	''' <param name="prm_date">献立日</param>
    ''' <param name="prm_edit_flg">更新データ対象区分 0:本登録仮登録データ 1;本登録データ 2:発注済み本登録データ</param>
    ''' <param name="prm_set_edit_flg">献立の更新対象区分を更新SQLに追加しないはFalse</param>
    ''' <remarks>発注量を再計算するSQL文を実行します</remarks>
    Public Sub subGetUseRyoUpdSql( _
                    ByVal prm_db_kind As clsEnum.e_db_kind _
    , ByRef prm_strSql() As String _
    , ByRef prm_intSqlIdx As Integer _
    , ByVal prm_sisetu_no As Integer _
    , ByVal prm_time_kbn As Integer _
    , ByVal prm_ssyu_kbn As Integer _
    , ByVal prm_eda_no As Integer _
    , ByVal prm_date As String _
    , ByVal prm_edit_flg As clsEnum.e_konshn_sts _
    , Optional ByVal prm_set_edit_flg As Boolean = True _
    , Optional ByVal prm_renban_where As String = "" _
    )
		Try
            Dim w_shsArray() As clsShard.srtShs = Nothing
            Dim w_koduke() As clsShard.srtShsKoduke = Nothing
            Dim w_clsCom As New clsCommon
            Dim w_i As Integer
            ' Fills w_shsArray and w_koduke for this menu. Only element 0 of w_shsArray is used
            ' below: kan_nin for gram-based rows and jitu_nin for rows kept in their own unit.
            ' w_koduke is read from index 1 on.
            Call w_clsCom.subGetShsKbn(prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_date, w_shsArray, w_koduke, clsEnum.e_kon_kind.yotei)

            Dim w_clsDbMain As clsDbMain = New clsDbMain
            Dim w_sb As New StringBuilder
            Dim w_changeStr As String = ""
            Dim w_updStr As String = ""
            Dim w_caseStr As String = ""
            Dim w_sel As String = ""
            Dim w_updWhere As String = ""
            Dim w_where As String = ""
            Const updTableName As String = "T_献立予定食品 "
            Dim w_unitJdg As Boolean = False    '更新データの単位チェック用（牛乳）

            ' Row UPDATE template: {0} and {1} take one row's recomputed 使用量1 and 使用量2, and each
            ' rewritten row is also set to Henkou.
            w_changeStr = "UPDATE " & updTableName
            w_changeStr = w_changeStr & "SET 使用量1 = {0}, 使用量2 = {1} "
            w_changeStr = w_changeStr & String.Format("     ,ステータス = {0} ", Integer.Parse(clsEnum.e_Oisn_Status.Henkou))

            ' CASE template for one quantity column: {0} is the suffix 1 or 2, {1} is kan_nin and
            ' {2} is jitu_nin. A 廃棄率 of 100 skips the waste division, which would otherwise divide
            ' by zero. Example for the next branch: 一人分量g 50, 廃棄率 20, kan_nin 10 and 換算 1000 give
            ' 50/0.8=62.5, times 10 is 625, and divided by 1000 and rounded this is 0.63.
            w_updStr = "   , CASE WHEN 個付フラグ=0 AND 一人分量単位=0 AND 廃棄率 = 100 THEN ROUND(ROUND(ROUND(一人分量g{0} ,2) * {1},2)/換算,2) " & vbCrLf
            w_updStr = w_updStr & "         WHEN 個付フラグ=0 AND 一人分量単位=0 THEN ROUND(ROUND(ROUND(一人分量g{0} / ((100-CASE WHEN 廃棄率 IS NULL THEN 0 ELSE 廃棄率 END)/100),2) * {1},2)/換算,2) " & vbCrLf
            ' When the per-person unit equals the usage unit, the amount is multiplied by jitu_nin
            ' with no rounding or conversion. Other unit rows go through the gram amount and 換算.
            w_updStr = w_updStr & "         WHEN 個付フラグ=0 AND 一人分量単位>0 AND 一人分量単位 =  使用量単位 THEN 一人分量{0} * {2}  " & vbCrLf
            w_updStr = w_updStr & "         WHEN 個付フラグ=0 AND 一人分量単位>0 AND 一人分量単位 <> 使用量単位 THEN ROUND(ROUND(一人分量g{0} * {2},2)/換算,2) " & vbCrLf

            ' Each individually assigned entry adds a WHEN on its 個付番号 that uses its own jitu_nin.
            ' A literal {0} is passed back in so the column suffix stays open for the later
            ' format.
            If Not IsNothing(w_koduke) Then
                w_updStr = w_updStr & "      "
                For w_i = 1 To w_koduke.Length - 1
                    w_caseStr = "WHEN 個付番号={0} THEN 一人分量{1} * {2} "

                    w_updStr = w_updStr & String.Format(w_caseStr, w_koduke(w_i).koduke_no, "{0}", w_koduke(w_i).jitu_nin)
                Next
            End If
            ' Rows that match no branch get 0. The alias keeps {0}, so formatting with 1 and 2
            ' gives columns 使用量1 and 使用量2.
            w_updStr = w_updStr & "      ELSE 0 END [使用量{0}] " & vbCrLf

            ' Fills in the head counts while putting {0} back, so the template can still be
            ' formatted once per column.
            w_updStr = String.Format(w_updStr, "{0}", w_shsArray(0).kan_nin, w_shsArray(0).jitu_nin)


            w_where = "WHERE 施設番号={0} AND 時間区分={1} AND 食種区分={2} AND 献立枝番={3} AND 献立日='{4}' "
            ' Key filter for this single menu. Single quotes in the date are doubled so the SQL
            ' literal stays closed.
            w_where = String.Format(w_where, prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, Replace(prm_date, "'", "''"))

            Dim w_renban_where As String = ""

            ' A caller condition, if given, is ANDed unchanged into both the row SELECT and the
            ' status UPDATE.
            If prm_renban_where <> "" Then
                w_renban_where = String.Format(" AND {0}", prm_renban_where)
            End If

            ' The outer query turns NULL recomputed quantities into 0, so those rows compare and
            ' update as zero. Old values pass through unchanged as 旧使用量1/2.
            w_sel = " SELECT 連番, 個付番号, 個付フラグ, 廃棄率, 一人分量単位, 使用量単位, 一人分量g1, 一人分量g2, 換算, 旧使用量1, 旧使用量2, 牛乳フラグ " & vbCrLf
            w_sel = w_sel & ", CASE WHEN 使用量1 IS NULL THEN 0 ELSE 使用量1 END [使用量1] " & vbCrLf
            w_sel = w_sel & ", CASE WHEN 使用量2 IS NULL THEN 0 ELSE 使用量2 END [使用量2] " & vbCrLf
            ' Rows with 食品群 13 and 食品コード 3 get 牛乳フラグ 1, which the change check below relies on.
            w_sel = w_sel & " " & _
                        "FROM (" & _
                        "SELECT 連番, 個付番号, 個付フラグ, 廃棄率, 一人分量単位, 使用量単位, 一人分量g1, 一人分量g2, 換算, 旧使用量1, 旧使用量2 " & vbCrLf & _
                        "            , CASE WHEN 食品群=13 AND 食品コード=3 THEN 1 ELSE 0 END [牛乳フラグ] " & vbCrLf
            w_sel = w_sel & String.Format(w_updStr, 1)
            w_sel = w_sel & String.Format(w_updStr, 2)
            w_sel = w_sel & " " & _
                           "FROM ( SELECT KS.連番, KS.個付番号 , KS.個付フラグ, KS.食品群, KS.食品コード, KS.食品枝番, SH.廃棄率 , KS.一人分量単位, KS.使用量単位, KS.一人分量1, KS.一人分量g1, KS.一人分量2, KS.一人分量g2 " & vbCrLf
            w_sel = w_sel & "      , 使用量1 [旧使用量1], 使用量2 [旧使用量2] " & vbCrLf
            ' 換算 comes from the M_食品 column that matches 使用量単位 1 to 4. Any other unit, or a food
            ' row missing from the LEFT JOIN, leaves it NULL, so the branches that divide by it
            ' end as 0 in the outer query.
            w_sel = w_sel & "      , CASE 使用量単位 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 END [換算] " & vbCrLf
            w_sel = w_sel & "        FROM " & updTableName & "KS " & vbCrLf
            w_sel = w_sel & "        LEFT JOIN M_食品 SH ON SH.食品群=KS.食品群 AND SH.食品コード=KS.食品コード AND SH.食品枝番=KS.食品枝番" & vbCrLf
            w_sel = w_sel & "        {0} ) A ) B " & vbCrLf

            ' Only rows with status Touroku or Henkou, 料理番号 below 99 and 料理内表示番号 above 0 are
            ' recalculated.
            w_sel = String.Format(w_sel, w_where & w_renban_where & String.Format(" AND ステータス IN ({0},{1}) AND 料理番号<99 AND 料理内表示番号>0 ", Integer.Parse(clsEnum.e_Oisn_Status.Touroku), Integer.Parse(clsEnum.e_Oisn_Status.Henkou)))

            ' Each row UPDATE is keyed by the menu key plus 連番 and 個付番号.
            w_updWhere = w_where & " AND 連番={0} AND 個付番号={1} "

            '単位が変わった可能性がある場合は、牛乳かどうかの判定を行って再計算する。
            If prm_db_kind = clsEnum.e_db_kind.sqlcpt Then  '牛乳更新第一回目のタイミングでのみ判断を行う

                ' Row updates are built only when prm_db_kind is sqlcpt, yet the SELECT itself
                ' runs on sqlsrv. For any other kind no row UPDATE is added, but the status UPDATE
                ' below may still be.
                Using w_Data As DataTable = w_clsDbMain.fncGetQueryData(w_sel, "", clsEnum.e_db_kind.sqlsrv)
                    For w_i = 0 To w_Data.Rows.Count - 1
                        w_unitJdg = True
                        With w_Data.Rows(w_i)
                            '行が牛乳で、かつ旧量と新量が異なる場合は、牛乳単位の変更があった場合ということなので、Trueの状態を残す。
                            '（比較する量が違えばセルの値が更新中ではなく新規セット値になるので。）

                            If (.Item("牛乳フラグ") = 0 AndAlso Not IsDBNull(.Item("旧使用量1")) AndAlso .Item("旧使用量1") = .Item("使用量1") AndAlso Not IsDBNull(.Item("旧使用量2")) AndAlso .Item("旧使用量2") = .Item("使用量2")) Then
                                '単位が変わっていないので、再計算しない
                                w_unitJdg = False
                            End If
                            ' A row is rewritten unless it is non-milk and both old quantities are
                            ' non-NULL and equal to the recomputed ones. So milk rows, and rows
                            ' with a NULL old value, are always rewritten here.
                            If w_unitJdg = True Then
                                '単位が変わっている可能性がある場合は、再計算する
                                w_sb.Length = 0
                                w_sb.Clear()

                                ' prm_intSqlIdx holds the index of the last filled slot. It is
                                ' advanced before ReDim Preserve, so the array grows by one and
                                ' keeps the caller's earlier statements.
                                prm_intSqlIdx = prm_intSqlIdx + 1
                                ReDim Preserve prm_strSql(prm_intSqlIdx)

                                w_sb.Append(String.Format(w_changeStr, .Item("使用量1"), .Item("使用量2")))
                                w_sb.Append(String.Format(w_updWhere, .Item("連番"), .Item("個付番号")))

                                prm_strSql(prm_intSqlIdx) = w_sb.ToString
                            End If
                        End With
                    Next
                End Using
            Else
                '未特定（想定外）
            End If

            '更新処理用------------------------------------

            If prm_set_edit_flg = True Then
                ' Added after the row updates. If the statements run in array order, rows
                ' rewritten above are already Henkou. This statement then moves the menu's
                ' remaining Touroku rows to Henkou, including rows left out by the 料理番号 and
                ' 料理内表示番号 filter.
                prm_intSqlIdx = prm_intSqlIdx + 1
                ReDim Preserve prm_strSql(prm_intSqlIdx)

                w_changeStr = "UPDATE " & updTableName

                w_changeStr = w_changeStr & String.Format("SET ステータス={0} ", Integer.Parse(clsEnum.e_Oisn_Status.Henkou))

                prm_strSql(prm_intSqlIdx) = w_changeStr & w_where & w_renban_where & String.Format(" AND ステータス={0} ", Integer.Parse(clsEnum.e_Oisn_Status.Touroku))
            End If

		Catch ex As clsShard.ThrowException
			' An application exception gets this method added to its call path and is rethrown.
			' Any other exception is wrapped in one that carries this location.
			Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
			Throw
		Catch ex As System.Exception
			Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
		End Try
	End Sub

    ''' <summary>
    ''' 発注量再計算のメッセージを表示する
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn"> 時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
    ''' <param name="prm_eda_no">献立枝番</param>
    ''' <param name="prm_date">献立日</param>
    ''' <param name="prm_msg_dtl">発注量再計算の確認?→Y,ステータスが本登録でない献立が有りますが発注量を再計算しますか？→N</param>
    ''' <returns>メッセージ結果 Yes → 続行 Ignore → 処理スルー Cancel → 中止</returns>
    ''' <remarks>発注量再計算のメッセージを表示する</remarks>
    Public Function fncShowMsgHatyuRecalc(ByVal prm_sisetu_no As Integer, ByVal prm_time_kbn As Integer, ByVal prm_ssyu_kbn As Integer, ByVal prm_eda_no() As Integer, ByVal prm_date() As String, Optional ByVal prm_msg_dtl As Boolean = False) As DialogResult
        Dim w_Msg As DialogResult = DialogResult.Yes
        Try

            Dim w_clsDbMain As clsDbMain
            Dim w_sb As New StringBuilder
            Dim w_colKoshnKey As String
            Dim w_where As String
            Dim w_status As String
            Dim w_i As Integer

            w_colKoshnKey = "{0}施設番号, {0}時間区分, {0}食種区分, {0}献立枝番, {0}献立日"

            w_where = "WHERE {0}施設番号={1} AND {0}時間区分={2} AND {0}食種区分={3} "
            w_where = String.Format(w_where, "{0}", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn)
            ' prm_eda_no and prm_date are paired by index, so prm_eda_no needs at least as many
            ' entries as prm_date. Each pair becomes one ORed condition inside a single
            ' parenthesised group.
            For w_i = 0 To prm_date.Length - 1
                w_where = w_where & _
                    If(w_i = 0, "AND (", " OR ") & _
                    String.Format("({0}献立枝番={1} AND {0}献立日='{2}')", "{0}", prm_eda_no(w_i), Replace(prm_date(w_i), "'", "''"))
            Next
            w_where = w_where & ")"
            ' Each pair added its own {0}, so the KS. alias is filled in only after the loop.
            w_where = String.Format(w_where, "KS.")

            '発注登録区分も含める条件
            w_where = w_where & String.Format("AND KS.発注登録区分={0} ", Integer.Parse(clsEnum.e_hac_tourok_kbn.Hat))

            'ステータスが本登録でない献立が有りますが発注量を再計算しますか？→N
            w_status = ""

            w_clsDbMain = New clsDbMain

            ' With prm_msg_dtl True, the check looks for any row not yet Hac_Hontouroku. Otherwise
            ' it looks for any row in Hontouroku or Hac_Sumi. Both checks apply only to rows with
            ' 発注登録区分 Hat.
            If prm_msg_dtl = True Then
                w_status = String.Format("AND ステータス NOT IN ({0}) ", Integer.Parse(clsEnum.e_Konshn_Sts.Hac_Hontouroku))
            Else
                w_status = String.Format("AND ステータス IN ({0},{1}) ", Integer.Parse(clsEnum.e_Konshn_Sts.Hontouroku), Integer.Parse(clsEnum.e_Konshn_Sts.Hac_Sumi))
            End If

            w_sb.Length = 0
            w_sb.Clear()
            ' Only whether a matching row exists matters, so one row is enough.
            w_sb.Append("SELECT TOP(1) KS.* ")
            w_sb.Append("FROM T_献立予定食品 KS ")
            w_sb.Append(w_where).Append(w_status)
            Using Data As DataTable = w_clsDbMain.fncGetQueryData(w_sb.ToString, "", clsEnum.e_db_kind.sqlsrv)

                ' A match shows a Yes/No question, with a message number chosen by prm_msg_dtl,
                ' and its answer is returned. With no match the result is Ignore and no dialog is
                ' shown.
                If Data.Rows.Count > 0 Then
                    If prm_msg_dtl = True Then
                        'ステータスが本登録でない献立が有りますが発注量を再計算しますか？
                        w_Msg = clsShard.fncShowMessage(clsEnum.e_msg_no.q_hac_difference2, "発注量再計算の確認", "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)
                    Else
                        w_Msg = clsShard.fncShowMessage(clsEnum.e_msg_no.q_hac_difference, "発注量再計算の確認", "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)
                    End If
                Else
                    w_Msg = DialogResult.Ignore
                End If
            End Using
        Catch ex As clsShard.ThrowException
            ' Adds this method to the exception's call path, as in subGetUseRyoUpdSql.
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

        Return w_Msg
    End Function

    ''' <summary>
    ''' 発注グループ番号をすべて含むデータテーブルを返します
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
    ''' <param name="prm_eda_no">献立枝番</param>
    ''' <param name="prm_date">献立日</param>
    ''' <param name="prm_sts_non_chk">シートの未チェック時は、指定したステータスのリストもとってくる</param>
    ''' <remarks>発注グループ番号をすべて含むデータテーブルを返します</remarks>
    Public Function fncGetKonGrpDt(ByVal prm_sisetu_no As Integer, ByVal prm_time_kbn As Integer, ByVal prm_ssyu_kbn As Integer, ByVal prm_eda_no() As Integer, ByVal prm_date() As String, Optional ByVal prm_sts_non_chk As Boolean = False) As DataTable
        Dim w_KonGrp As DataTable

        Dim w_clsDbMain As New clsDbMain

        Dim w_Sql As String = ""

        Dim w_where As String
        Dim w_status As String
        Dim w_i As Integer

        ' Uses the same index pairing of branch numbers and dates as fncShowMsgHatyuRecalc. Here
        ' the placeholder is later filled with an empty string, because the inner query uses no
        ' alias.
        w_where = "WHERE {0}施設番号={1} AND {0}時間区分={2} AND {0}食種区分={3} "
        w_where = String.Format(w_where, "{0}", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn)
        For w_i = 0 To prm_date.Length - 1
            w_where = w_where & _
                If(w_i = 0, "AND (", " OR ") & _
                String.Format("({0}献立枝番={1} AND {0}献立日='{2}')", "{0}", prm_eda_no(w_i), Replace(prm_date(w_i), "'", "''"))
        Next
        w_where = w_where & ")"

        w_status = String.Format(w_where, "")
        ' Kari menus count only when prm_sts_non_chk is True; otherwise only Hontouroku and
        ' Hac_Sumi do.
        If prm_sts_non_chk = True Then
            w_status = w_status & String.Format("AND ステータス IN ({0},{1},{2}) ", Integer.Parse(clsEnum.e_Konshn_Sts.Kari), Integer.Parse(clsEnum.e_Konshn_Sts.Hontouroku), Integer.Parse(clsEnum.e_Konshn_Sts.Hac_Sumi))
        Else
            w_status = w_status & String.Format("AND ステータス IN ({0},{1}) ", Integer.Parse(clsEnum.e_Konshn_Sts.Hontouroku), Integer.Parse(clsEnum.e_Konshn_Sts.Hac_Sumi))
        End If

        ' Rows whose order group number is 0 or below are left out, so ungrouped menus add no
        ' groups.
        w_status = w_status & "AND 発注グループ番号>0 "

        ' The subquery collects the order group year and number pairs used by the given menus.
        ' Joining back returns each distinct menu key that shares one of those groups, with no
        ' status filter on the outer side. For example, if the given menu is in group 5 and a menu
        ' on another date is also in group 5, both keys are returned.
        w_Sql = "SELECT DISTINCT A.施設番号, A.時間区分, A.食種区分, A.献立枝番, A.献立日, A.発注グループ年, A.発注グループ番号 " & vbCrLf
        w_Sql = w_Sql & "FROM T_献立予定食品 A INNER JOIN (" & vbCrLf
        w_Sql = w_Sql & "SELECT DISTINCT 発注グループ年, 発注グループ番号 FROM T_献立予定食品 " & vbCrLf
        w_Sql = w_Sql & w_status & vbCrLf
        w_Sql = w_Sql & ") B ON A.発注グループ年=B.発注グループ年 AND A.発注グループ番号=B.発注グループ番号 " & vbCrLf
        ' There is no Try here, so query errors reach the caller unwrapped, and the caller
        ' receives the DataTable without it being disposed here.
        w_KonGrp = w_clsDbMain.fncGetQueryData(w_Sql, "", clsEnum.e_db_kind.sqlsrv)

        Return w_KonGrp
    End Function

End Class
