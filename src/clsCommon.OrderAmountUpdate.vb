Option Strict Off
Option Explicit On

Imports System.Text


Partial Public Class clsCommon

    ''' <summary>
    ''' 食材発注数のUPDATE文を作成します
    ''' </summary>
    ''' <param name="prm_db_kind">データアクセス区分</param>
    ''' <param name="prm_strSql">作成するSQL文(配列)の変数</param>
    ''' <param name="prm_intSqlIdx">SQL文(配列)のインデックス</param>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
    ''' <param name="prm_eda_no">献立枝番</param>
    ''' <param name="prm_date">献立日</param>
    ''' <param name="prm_Key">更新キー(施設番号 ~ ユーザー名)</param>
    ''' <param name="prm_recalc">再計算フラグ</param>
    ''' <param name="prm_grp_nen">グループ年</param>
    ''' <param name="prm_grp_no">グループ番号</param>
    Public Sub subGetHatyuRyoUpdSql(ByVal prm_db_kind As clsEnum.e_db_kind, _
                                     ByRef prm_strSql() As String, _
                                     ByRef prm_intSqlIdx As Integer, _
                                     ByVal prm_sisetu_no As Integer, _
                                     ByVal prm_time_kbn As Integer, _
                                     ByVal prm_ssyu_kbn As Integer, _
                                     ByVal prm_eda_no As Integer, _
                                     ByVal prm_date As String, _
                                     ByVal prm_Key As clsShard.srtPrmKey, _
                                     Optional ByVal prm_recalc As Boolean = True, _
                                     Optional ByVal prm_grp_nen As String = "", _
                                     Optional ByVal prm_grp_no As Integer = 0, _
                                     Optional ByVal prm_dt_gyo As DataTable = Nothing, _
                                     Optional ByVal prm_dt_holi As DataTable = Nothing)

        Try

            Dim db As New clsDbMain
            Dim strSqlBase As New StringBuilder
            ' Template for the five key columns. {0} is a table prefix, given as "" for the plain
            ' DELETE and as "KS." where the joined SELECT needs qualified names. {1}–{5} are the
            ' key values, and the date is wrapped in quotes.
            Dim strSqlSub As String = "WHERE {0}施設番号={1} AND {0}時間区分={2} AND {0}食種区分={3} AND {0}献立枝番={4} AND {0}献立日='{5}' "
            Dim strSqlKS As String = ""
            Dim strSqlWhere As String = ""
            Dim strSqlMain As String = ""
            Dim strSqlJZK As String = ""
            ' Set to True once subGetShsKbn has filled shs for this call. Later rows in the loop
            ' then reuse the same shs instead of querying again.
            Dim jzkFlg As Boolean = False

            Dim shs_kei As clsShard.srtShsKoduke() = Nothing
            Dim shs() As clsShard.srtShs = Nothing
            Dim clsCom As New clsCommon
            ' Net count added to a milk row's order amount. It is taken as shs(0).milk_only minus
            ' shs(0).milk_not, and it stays 0 unless a milk row is found with no other food in its
            ' dish.
            Dim milk_only As Integer '牛乳のみの食数（学校用）
            milk_only = 0

            '=========================
            ' UPDATE文の作成
            '=========================
            Dim strUpdTime As String = String.Format(",更新ユーザー名='{0}',更新日付='{1}' ", prm_Key.user_nm, db.fncGetUpdTime)

            ''物理削除の場合
            If prm_recalc = True Then
                ' Only when recalculating, the rows of this menu that carry the delete status are
                ' physically removed. The statement is appended to the batch, not executed here.
                Dim strHyotei As String = "DELETE FROM T_献立予定食品 " & Environment.NewLine
                strHyotei &= String.Format(strSqlSub, "", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_date)
                strHyotei &= String.Format("AND ステータス IN ({0}) ", CInt(clsEnum.e_konyotei_status.delete))

                ' Append pattern used throughout: prm_intSqlIdx holds the index of the last filled
                ' slot. It is incremented first, the array is grown to that index with ReDim
                ' Preserve, and then the new slot is written, so earlier statements are kept.
                prm_intSqlIdx += 1
                ReDim Preserve prm_strSql(prm_intSqlIdx)
                prm_strSql(prm_intSqlIdx) = strHyotei
            End If

            '論理削除しかされていない場合(発注関連の登録・更新しか行われない場合)
            strSqlJZK = "UPDATE T_献立予定食品 SET 発注量={0}, 発注量単位={1}, 発注量単価={2}, 編集発注量={3}, ステータス=CASE WHEN ステータス=4 THEN ステータス ELSE {4} END , 納品日={5}, 産地コード={6} , 一括合算=0 , 発注グループ年='' , 発注グループ番号=0, 発注登録区分=0 " & strUpdTime

            ' The UPDATE filter reuses the key template with the "KS." prefix, because the same
            ' text is later embedded in the joined SELECT and, with the prefix stripped, in each
            ' per-row UPDATE.
            strSqlWhere = String.Format(strSqlSub, "KS.", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_date)

            '再計算しない場合、UPDATEは発注登録区分=0 で抽出する
            If prm_recalc = False Then
                ' Without recalculation, only rows whose 発注登録区分 is 0 are selected, so rows with
                ' any other 発注登録区分 value are left out of the SELECT and get no UPDATE.
                strSqlWhere &= "AND 発注登録区分=0 "
            End If

            '発注グループ指定の場合はそのグループで抽出する
            If prm_grp_no > 0 Then
                ' With a group number above 0, only that group's rows are picked. Otherwise only
                ' ungrouped rows with the konyuryo_sansyutu status are picked. No trailing space
                ' is added here, but the text appended after it begins with one.
                strSqlWhere &= String.Format("AND 発注グループ年='{0}' AND 発注グループ番号={1}", prm_grp_nen, prm_grp_no)
            Else
                strSqlWhere &= "AND 発注グループ番号=0 " & String.Format("AND ステータス IN ({0}) ", CInt(clsEnum.e_konyotei_status.konyuryo_sansyutu))
            End If


            '20130225 発注量を再確認
            strSqlBase.Length = 0
            ' Length = 0 and Clear both empty the builder, so the same StringBuilder can be reused
            ' for each statement.
            strSqlBase.Clear()
            ' Both CASE branches apply ROUND(編集前発注量,2,1). In T-SQL a nonzero third argument
            ' truncates instead of rounding, so 1.239 becomes 1.23.
            strSqlBase.Append(" SELECT * , CASE WHEN 発注量単位=1 AND 個付番号=0 THEN ROUND(編集前発注量,2,1) ELSE ROUND(編集前発注量,2,1) END [発注量] ")
            strSqlBase.Append(" FROM ( ")
            strSqlBase.Append("  SELECT 連番, 個付番号, 個付フラグ, 料理番号 ")
            ' For non-individual rows whose menu unit differs from the order unit, the amount is
            ' converted through the unit factors. For example, 使用量1=500, 換算=1 and 発注量換算=1000 give
            ' ROUND(500*1/1000,2)=0.5. Individual rows (個付番号 not 0) keep 使用量1 and their own unit
            ' and price.
            strSqlBase.Append(" , CASE WHEN 個付番号=0 AND 献立使用量単位<>発注単位 THEN ROUND((使用量1 * 換算) / 発注量換算,2) ELSE 使用量1 END [編集前発注量] ")
            strSqlBase.Append(" , CASE WHEN 個付番号=0 THEN 発注単位 ELSE 献立使用量単位 END [発注量単位] ")
            strSqlBase.Append(" , CASE WHEN 個付番号=0 THEN 発注単価 ELSE 献立発注単価 END [発注量単価] ")
            ' 牛乳フラグ is 1 only for this exact food key and cooking-form pair on a non-individual
            ' row. The loop below uses it to apply the milk count adjustment.
            strSqlBase.Append(" , CASE WHEN 食品群=13 AND 食品コード=3 AND 調理形態大分類=2 AND 調理形態小分類=1 AND 個付フラグ=0 THEN 1 ELSE 0 END [牛乳フラグ] ")
            strSqlBase.Append(" , 発注業者コード, 納品日指定, 納品日, 発注登録区分, 産地コード ")
            strSqlBase.Append(" FROM ( ")
            strSqlBase.Append("    SELECT KS.連番, KS.個付番号, KS.個付フラグ, KS.料理番号, KS.食品群, KS.食品コード, KS.食品枝番, KS.使用量1 ")
            ' When the food has no master row, or its 発注単位 is null, both factors fall back to
            ' 1000. The conversion above then divides 1000 by 1000 and leaves the amount
            ' unchanged.
            strSqlBase.Append("    , CASE WHEN SH.発注単位 IS NULL THEN 1000 ELSE CASE KS.使用量単位 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 END  END [換算] ")
            strSqlBase.Append("    , CASE WHEN SH.発注単位 IS NULL THEN 1000 ELSE CASE SH.発注単位 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 END END [発注量換算] ")
            ' The order unit and its price from M_食品 are used only when the menu unit is 1,
            ' differs from the master's order unit, and the row is not individual. In all other
            ' cases the menu's own unit and price pass through.
            strSqlBase.Append("    , CASE WHEN KS.使用量単位=1 AND KS.使用量単位<>SH.発注単位 AND KS.個付フラグ=0 THEN SH.発注単位 ELSE KS.使用量単位 END [発注単位] ")
            strSqlBase.Append("    , CASE WHEN KS.使用量単位=1 AND KS.使用量単位<>SH.発注単位 AND KS.個付フラグ=0 THEN CASE SH.発注単位 WHEN 1 THEN SH.単価1 WHEN 2 THEN SH.単価2 WHEN 3 THEN SH.単価3 WHEN 4 THEN SH.単価4 END ELSE KS.使用量単価 END [発注単価] ")

            strSqlBase.Append("    , KS.発注業者コード ")
            strSqlBase.Append("    , CASE WHEN SH.納品日指定 IS NULL THEN 0 ELSE SH.納品日指定 END [納品日指定] ")
            strSqlBase.Append("    , CASE WHEN SH.産地コード IS NULL THEN 0 ELSE SH.産地コード END [産地コード] ")
            strSqlBase.Append("    , KS.使用量単位 [献立使用量単位] ")
            strSqlBase.Append("    , KS.使用量単価 [献立発注単価] ")
            strSqlBase.Append("    , KS.納品日 ")
            strSqlBase.Append("    , KS.発注登録区分 ")
            ' The left join to T_献立予定料理 can miss. The cooking-form columns then default to 0,
            ' which keeps 牛乳フラグ at 0 for that row.
            strSqlBase.Append("    , CASE WHEN KR.調理形態大分類 IS NULL THEN 0 ELSE KR.調理形態大分類 END [調理形態大分類] ")
            strSqlBase.Append("    , CASE WHEN KR.調理形態小分類 IS NULL THEN 0 ELSE KR.調理形態小分類 END [調理形態小分類] ")
            strSqlBase.Append("    FROM T_献立予定食品 KS ")
            strSqlBase.Append("    LEFT JOIN T_献立予定料理 KR  ")
            strSqlBase.Append("      ON KS.施設番号 = KR.施設番号 ")
            strSqlBase.Append("     AND KS.時間区分 = KR.時間区分 ")
            strSqlBase.Append("     AND KS.食種区分 = KR.食種区分 ")
            strSqlBase.Append("     AND KS.献立枝番 = KR.献立枝番 ")
            strSqlBase.Append("     AND KS.献立日   = KR.献立日 ")
            strSqlBase.Append("     AND KS.料理番号 = KR.料理番号 ")
            strSqlBase.Append("    LEFT JOIN M_食品 SH ON SH.食品群=KS.食品群 AND SH.食品コード=KS.食品コード AND SH.食品枝番=KS.食品枝番")
            strSqlBase.Append("    {0} ")
            strSqlBase.Append("    ) A ")
            strSqlBase.Append(" ) B ")
            ' The WHERE text built above fills the single {0} placeholder inside the innermost
            ' subquery.
            strSqlKS = String.Format(strSqlBase.ToString, strSqlWhere)


            '発注量単位1gの場合のみ計算変更（切上から四捨五入に変更2012/04/13）
            If prm_db_kind = clsEnum.e_db_kind.sqlcpt Then

                ' The SELECT runs immediately, reading the current rows. Its results decide the
                ' literal values written into the UPDATE statements appended below.
                Dim shsTbl As DataTable = db.fncGetQueryData(strSqlKS)

                Try

                    Dim nyuFlg As DataRow
                    Dim ryo_tan As String = ""
                    Dim suryo As Decimal

                    ' Per-row UPDATE filter: the same WHERE with "KS." stripped, narrowed to one
                    ' row by 連番 and 個付番号, plus the caller's group year and number.
                    Dim strSqlSelBase As String = strSqlWhere.Replace("KS.", "") & " AND 連番={0} AND 個付番号={1} AND 発注グループ年='{2}' AND 発注グループ番号={3} "
                    ' Filter for the matching actual food row, which is linked through 予定連番 to the
                    ' planned 連番. subGetJskKonInsSql fills 予定連番 the same way when it copies rows.
                    Dim strSqlSelWHere As String = String.Format("WHERE 施設番号={0} AND 時間区分={1} AND 食種区分={2} AND 献立枝番={3} AND 献立日='{4}' ", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_date)
                    strSqlSelWHere &= "AND 予定連番={0} AND 個付番号={1} "

                    Dim rowCnt As Integer

                    ' One UPDATE is emitted per selected row. An empty result adds nothing beyond
                    ' the optional DELETE.
                    For rowCnt = 0 To shsTbl.Rows.Count - 1
                        strSqlBase.Length = 0
                        strSqlBase.Clear()

                        prm_intSqlIdx += 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)

                        nyuFlg = shsTbl.Rows(rowCnt)
                        ' For rows registered with jdge_sel_rec, ryo_tan holds the column name
                        ' rather than a value. The UPDATE then reads 発注量単価=発注量単価, so the stored
                        ' price is kept. All other rows get the computed price as a literal.
                        If nyuFlg.Item("発注登録区分") = CInt(clsEnum.e_jdge_kbn.jdge_sel_rec) Then
                            ryo_tan = "発注量単価"
                        Else
                            ryo_tan = nyuFlg.Item("発注量単価")
                        End If

                        suryo = nyuFlg.Item("発注量")

                        '20130124 学校主食の対応 追加
                        If nyuFlg.Item("牛乳フラグ") = 1 AndAlso nyuFlg.Item("発注量単位") > 1 Then
                            ' A milk row measured in a unit above 1 triggers a check for other,
                            ' non-deleted foods in the same dish, excluding the row itself. The
                            ' count adjustment applies only when there are none.
                            Dim dt_sel As DataTable
                            Dim str_sel As String

                            str_sel = "SELECT 食品群 FROM T_献立予定食品 KS "
                            str_sel &= String.Format("WHERE {0}施設番号={1} AND {0}時間区分={2} AND {0}食種区分={3} AND {0}献立枝番={4} AND {0}献立日='{5}' ", "KS.", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_date)
                            str_sel &= String.Format(" AND 連番<>{0} AND 料理番号={1} AND ステータス<>{2}", nyuFlg("連番"), nyuFlg("料理番号"), CInt(clsEnum.e_konyotei_status.delete)) '論理削除データ以外
                            dt_sel = db.fncGetQueryData(str_sel)
                            Try
                                If dt_sel.Rows.Count = 0 Then
                                    If jzkFlg = False Then
                                        ' The meal-count structures are loaded at most once per
                                        ' call, using the planned menu kind. Only shs(0) is read
                                        ' afterwards.
                                        clsCom.subGetShsKbn(prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_date, shs, shs_kei, clsEnum.e_kon_kind.yotei)
                                        jzkFlg = True
                                    End If
                                    milk_only = shs(0).milk_only - shs(0).milk_not
                                    ' The adjusted amount is floored at zero. For example, 発注量=10
                                    ' and milk_only=-15 give -5, so suryo becomes 0. With 発注量=10
                                    ' and milk_only=4 it becomes 14.
                                    suryo = CDec(If(nyuFlg("発注量") + milk_only < 0, 0, nyuFlg("発注量") + milk_only))
                                End If
                            Finally
                                If Not dt_sel Is Nothing Then dt_sel.Dispose()
                            End Try
                        End If

                        ' The template receives suryo twice, as 発注量 and 編集発注量. Status becomes
                        ' objectStts unless it is already 4. The delivery date from fncGetNouhinbi
                        ' is quoted here. Grouping and registration columns are reset to empty or
                        ' 0.
                        strSqlMain = String.Format(strSqlJZK, suryo, nyuFlg.Item("発注量単位"), ryo_tan, suryo, CInt(clsEnum.e_konyotei_status.objectStts), "'" & fncGetNouhinbi(prm_date, nyuFlg.Item("納品日指定"), nyuFlg.Item("発注業者コード"), prm_dt_gyo, prm_dt_holi) & "'", nyuFlg.Item("産地コード"))
                        strSqlBase.Append(strSqlMain)
                        ' The UPDATE is appended with the single-row filter, so each statement
                        ' touches exactly one 連番/個付番号 pair.
                        strSqlBase.Append(String.Format(strSqlSelBase, nyuFlg.Item("連番"), nyuFlg.Item("個付番号"), prm_grp_nen, prm_grp_no))

                        prm_strSql(prm_intSqlIdx) = strSqlBase.ToString()

                        ' When a group year is given, the same amount, unit, price, supplier and
                        ' origin are also written into the linked actual food row, as a second
                        ' statement right after the first.
                        If prm_grp_nen.Length > 0 Then
                            prm_intSqlIdx += 1
                            ReDim Preserve prm_strSql(prm_intSqlIdx)
                            prm_strSql(prm_intSqlIdx) = String.Format("UPDATE T_献立実績食品 SET 納品量={0}, 納品量単位={1}, 納品単価={2}, 納品業者コード={3}, 産地コード={4} " & strUpdTime, _
                                                                      suryo, nyuFlg.Item("発注量単位"), ryo_tan, nyuFlg.Item("発注業者コード"), nyuFlg.Item("産地コード")) _
                                                      & String.Format(strSqlSelWHere, nyuFlg.Item("連番"), nyuFlg.Item("個付番号"))
                        End If

                        nyuFlg = Nothing
                    Next

                Finally
                    ' The fetched table is disposed even when building a statement throws.
                    If Not shsTbl Is Nothing Then shsTbl.Dispose()
                End Try

            End If

        Catch ex As clsShard.ThrowException
            ' A ThrowException already raised below gets this method added to its path and is
            ' rethrown. Any other exception is wrapped in a new ThrowException.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '''<summary>
    ''' 献立実績のINSERT文を作成します
    ''' </summary>
    ''' <param name="prm_strSql">作成するSQL文(配列)の変数</param>
    ''' <param name="prm_intSqlIdx">SQL文(配列)のインデックス</param>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
    ''' <param name="prm_eda_no">献立枝番</param>
    ''' <param name="prm_date">献立日(配列)</param>
    Public Sub subGetJskKonInsSql(ByRef prm_strSql() As String, _
                                  ByRef prm_intSqlIdx As Integer, _
                                  ByVal prm_sisetu_no As Integer, _
                                  ByVal prm_time_kbn As Integer, _
                                  ByVal prm_ssyu_kbn As Integer, _
                                  ByVal prm_eda_no As Integer, _
                                  ByVal prm_date() As String)

        Try

            Dim strSqlBase As New StringBuilder
            Dim strFields As String
            Dim strWhere As String
            Dim strWhereKon As String
            Dim strWhereKr As String
            Dim strDelKonin As String
            Dim strWherePrm As String

            Dim i As Integer

            ' {0} is a table prefix, so the same column list serves the plain, "KS." and "KR."
            ' forms.
            strFields = "{0}施設番号, {0}時間区分, {0}食種区分, {0}献立枝番, {0}献立日"
            strWhere = "WHERE {0}施設番号 = {1} "
            strWhere &= "AND {0}時間区分 = {2} "
            strWhere &= "AND {0}食種区分 = {3} "
            strWhere &= "AND {0}献立枝番 = {4} "

            ' "{0}" is passed in as the prefix argument, so the result still holds a {0}
            ' placeholder for a later prefix. Only the four key values are fixed here.
            strWherePrm = String.Format(strWhere, "{0}", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no)

            strDelKonin = ""
            ' Builds an IN list from all dates, such as AND {0}献立日 IN ('d1','d2'), with the prefix
            ' placeholder kept.
            For i = 0 To prm_date.Length - 1
                strDelKonin &= If(i = 0, "AND {0}献立日 IN ('", ",'") & prm_date(i) & "'"
            Next
            strDelKonin &= ")"
            strWhere = strWherePrm & strDelKonin

            ' Unprefixed filter covering every given date, used by the DELETE statements and the
            ' header INSERT.
            strWhereKon = String.Format(strWhere, "")


            Dim db As New clsDbMain()

            Dim DumyStr(0) As String
            ' This DELETE on T_食数実績 runs at once through fncDbExec instead of joining the batch.
            ' It therefore takes effect even if the batch built here is never executed. Its key
            ' column is 食種番号.
            DumyStr(0) = "DELETE FROM T_食数実績 " & String.Format("WHERE 施設番号={0} AND 時間区分={1} AND 食種番号={2} AND 献立枝番={3} ", prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no) & String.Format(strDelKonin, "")

            'INSERT文を作成するときに一緒に消してしまいます
            db.fncDbExec(DumyStr)


            '献立実績の削除
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            ' The existing actual header, dish and food rows for all dates are deleted ahead of
            ' the INSERTs in the same batch, so rebuilding replaces them.
            prm_strSql(prm_intSqlIdx) = "DELETE FROM T_献立実績 " & strWhereKon

            '献立実績料理の削除
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = "DELETE FROM T_献立実績料理 " & strWhereKon

            '献立実績食品の削除
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            prm_strSql(prm_intSqlIdx) = "DELETE FROM T_献立実績食品 " & strWhereKon


            '献立実績INSERT文
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            strSqlBase.Length = 0
            strSqlBase.Clear()
            ' The INSERT has no column list, so the SELECT items must match T_献立実績's column order
            ' exactly. Fields that only actuals have are filled with '' or 0.
            strSqlBase.Append("INSERT INTO T_献立実績 ")      '対象食数、調理時間措置はINSERTしない！！！
            strSqlBase.Append("SELECT ").Append(String.Format(strFields, ""))
            strSqlBase.Append(", 料理数 ")
            strSqlBase.Append(",'' [イメージファイル] ")
            strSqlBase.Append(",0 [献立区分] ")
            strSqlBase.Append(",'' [天気] ")
            strSqlBase.Append(",'' [気温1],'' [気温2] ")
            strSqlBase.Append(",'' [湿度1],'' [湿度2] ")
            strSqlBase.Append(",'' [残菜量1],'' [残菜量2],'' [残菜量3] ")
            strSqlBase.Append(",'' [冷蔵庫温度1],'' [冷蔵庫温度2] ")
            strSqlBase.Append(",'' [冷凍庫温度1],'' [冷凍庫温度2] ")
            strSqlBase.Append(",'' [保冷庫温度1],'' [保冷庫温度2] ")
            strSqlBase.Append(",'' [牛乳保管庫温度1],'' [牛乳保管庫温度2] ")
            strSqlBase.Append(",'' [食材保管庫温度1],'' [食材保管庫温度2] ")
            strSqlBase.Append(",'' [残留塩素1],'' [残留塩素2] ")
            strSqlBase.Append(",'' [午前作業終了時],'' [午前作業終了分] ")
            strSqlBase.Append(",'' [午後作業終了時],'' [午後作業終了分] ")
            strSqlBase.Append(",0 [実績登録フラグ] ")
            strSqlBase.Append(",更新ユーザー名, 更新日付 ")
            strSqlBase.Append("FROM T_献立予定 ").Append(strWhereKon)
            prm_strSql(prm_intSqlIdx) = strSqlBase.ToString


            Dim shs() As clsShard.srtShs = Nothing
            Dim shs_kei As clsShard.srtShsKoduke() = Nothing

            'INSERT系SQLのWHERE文を作成
            For i = 0 To prm_date.Length - 1

                '献立別予定食数の抽出用SQLのWhere句
                strWhereKr = strWherePrm
                ' The dish INSERT is built once per date, because its finished weight depends on
                ' that date's count from subGetShsKbn.
                strWhereKr &= "AND {0}献立日 = '" & prm_date(i) & "'"

                ' The arrays are reset before each date, so a failed or partial load cannot leave
                ' the previous date's counts in place.
                shs = Nothing
                shs_kei = Nothing

                ' Loads meal counts for the actual menu kind. Only shs(0).kan_nin is used below,
                ' as the {2} multiplier.
                subGetShsKbn(prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_date(i), shs, shs_kei, clsEnum.e_kon_kind.jisseki)


                '献立実績料理INSERT文
                prm_intSqlIdx += 1
                ReDim Preserve prm_strSql(prm_intSqlIdx)
                strSqlBase.Length = 0
                strSqlBase.Clear()
                strSqlBase.Append("INSERT INTO T_献立実績料理 ")
                strSqlBase.Append("SELECT " & String.Format(strFields, "KR."))
                strSqlBase.Append(", KR.料理番号 ")
                strSqlBase.Append(", KR.明細数 ")
                strSqlBase.Append(", KR.調理形態大分類, KR.調理形態小分類 ")
                strSqlBase.Append(", KR.料理名, KR.料理名かな ")
                strSqlBase.Append(", '' [調理指示] ")
                strSqlBase.Append(", 0 [残食量], DJ.出来上がり重量, 0 [残食率] ")
                strSqlBase.Append(", KR.更新ユーザー名, KR.更新日付 ")
                strSqlBase.Append("FROM T_献立予定料理 KR ")
                strSqlBase.Append("LEFT JOIN ")
                ' Finished weight per dish is the sum of each food's weight. For non-individual
                ' rows with 一人分量単位=0, the per-person grams are scaled by the count: 一人分量g1=50 and
                ' kan_nin=100 give ROUND(5000,2)/1000=5.
                strSqlBase.Append(" (SELECT 献立日, 料理番号, SUM(CASE WHEN 個付フラグ=0 AND 一人分量単位=0 THEN ROUND(ROUND(一人分量g1 * {2},2)/1000,2) ")
                strSqlBase.Append("                            WHEN 個付フラグ=0 AND 一人分量単位>0 AND 使用量単位=1 THEN 使用量1 ")
                ' A missing conversion factor contributes 0. Otherwise the amount is converted:
                ' 使用量1=3 and 換算=200 give ROUND(600/1000,2)=0.6.
                strSqlBase.Append("                            WHEN 個付フラグ=0 AND 一人分量単位>0 AND 使用量単位>1 AND 換算 IS NULL THEN 0 ")
                strSqlBase.Append("                            WHEN 個付フラグ=0 AND 一人分量単位>0 AND 使用量単位>1 THEN ROUND((使用量1*換算/1000),2) ")
                ' Individual rows weigh 使用量1 times 個付内容量 over 1000. Any case not listed adds 0.
                strSqlBase.Append("                            WHEN 個付フラグ=1 AND 個付番号>0   THEN ROUND((使用量1*個付内容量/1000),2) ")
                strSqlBase.Append("                            ELSE 0 END) [出来上がり重量] ")
                strSqlBase.Append("  FROM ( SELECT KS.献立日, KS.料理番号, KS.連番, KS.個付番号 , KS.個付フラグ, KS.個付内容量, KS.食品群, KS.食品コード, KS.食品枝番, SH.廃棄率 , KS.一人分量単位, KS.使用量単位, KS.一人分量1, KS.一人分量g1, KS.一人分量2, KS.一人分量g2, KS.使用量1, KS.使用量2 ")
                strSqlBase.Append("              , CASE 使用量単位 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 END [換算] ")
                strSqlBase.Append("         FROM T_献立予定食品 KS ")
                strSqlBase.Append("         LEFT JOIN M_食品 SH ON SH.食品群=KS.食品群 AND SH.食品コード=KS.食品コード AND SH.食品枝番=KS.食品枝番")
                strSqlBase.Append("        {0}) A ")
                strSqlBase.Append("  GROUP BY 献立日,料理番号) DJ ON DJ.献立日=KR.献立日 AND DJ.料理番号=KR.料理番号 ")
                strSqlBase.Append("{1} ")
                ' {0} is the date's filter with the KS prefix inside the subquery, {1} is the same
                ' filter with the KR prefix as the outer WHERE, and {2} is the count. The inserted
                ' texts contain no braces, so the outer Format is not disturbed.
                prm_strSql(prm_intSqlIdx) = String.Format(strSqlBase.ToString, String.Format(strWhereKr, "KS."), String.Format(strWhereKr, "KR."), shs(0).kan_nin)

            Next


            '献立実績食品INSERT文
            prm_intSqlIdx += 1
            ' The food INSERT is a single statement for all dates, so it does not need the
            ' per-date counts.
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            strSqlBase.Length = 0
            strSqlBase.Clear()
            strSqlBase.Append("INSERT INTO T_献立実績食品 ")
            strSqlBase.Append("SELECT ").Append(String.Format(strFields, "KS."))
            strSqlBase.Append(", KS.連番, KS.個付番号 ")
            strSqlBase.Append(", KS.料理番号 ")
            strSqlBase.Append(", KS.個付フラグ, KS.個付内容量 ")
            strSqlBase.Append(", KS.食品群, KS.食品コード, KS.食品枝番 ")
            strSqlBase.Append(", KS.一人分量単位, KS.使用量単位 ")
            strSqlBase.Append(", KS.一人分量1, KS.一人分量g1, KS.使用量1 ")
            strSqlBase.Append(", KS.一人分量2, KS.一人分量g2, KS.使用量2 ")
            strSqlBase.Append(", KS.熱損耗フラグ, KS.切り方コード ")
            strSqlBase.Append(", CASE WHEN SH.産地コード IS NULL THEN 0 ELSE SH.産地コード END [産地コード] ")
            strSqlBase.Append(", KS.発注量 [納品量] ")
            strSqlBase.Append(", KS.発注量単位 [納品量単位] ")
            strSqlBase.Append(", KS.発注量単価 [納品量単価] ")
            strSqlBase.Append(", KS.発注業者コード [納品業者コード] ")
            ' The planned 連番 is stored as 予定連番, which subGetHatyuRyoUpdSql later uses to locate
            ' this actual row.
            strSqlBase.Append(", KS.連番 [予定連番] ")
            strSqlBase.Append(", KS.料理内表示番号 ")
            strSqlBase.Append(", KS.更新ユーザー名, KS.更新日付 ")
            strSqlBase.Append("FROM T_献立予定食品 KS ")
            strSqlBase.Append("LEFT JOIN M_食品 SH ON SH.食品群=KS.食品群 AND SH.食品コード=KS.食品コード AND SH.食品枝番=KS.食品枝番 ")
            strSqlBase.Append(String.Format(strWhere, "KS."))
            ' Only planned food rows with the branch or updated status are copied. Rows with other
            ' statuses get no actual food record.
            strSqlBase.Append(String.Format(" AND KS.ステータス IN ({0},{1})", CInt(clsEnum.e_konyotei_status.branch), CInt(clsEnum.e_konyotei_status.updated)))
            prm_strSql(prm_intSqlIdx) = strSqlBase.ToString

        Catch ex As clsShard.ThrowException
            ' Same error handling as the first method: a ThrowException gets this method added to
            ' its path and is rethrown, and any other exception is wrapped.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns one nutrient value per entry of prm_eiyoka_inf, in the same order. Each value is
    ''' read from column 栄養価 plus that entry's no on the first row found. prm_netu_flg is passed to
    ''' the select builder as "-1" or "0".
    ''' </summary>
    Public Function fncGetEiyoka(ByVal prm_eiyoka_inf() As clsShard.srtEiyoka, ByVal prm_shn_gun As String, ByVal prm_shn_cd As String, _
                                ByVal prm_shn_eda As String, ByVal prm_hitori_g As Double, Optional ByVal prm_netu_flg As Boolean = False, Optional ByVal prm_sys_netu_umu As Boolean = False, Optional ByVal prm_strWhere As String = "") As Double()

        Dim db As New clsDbMain

        '返却用の栄養価を格納
        Dim max_cnt As Integer = prm_eiyoka_inf.Length - 1
        ' The array has prm_eiyoka_inf.Length elements. An empty input gives max_cnt=-1 and a
        ' zero-length result.
        Dim ans_Ary(max_cnt) As Double

        '栄養価を選択する際のフィールドを作成
        Dim Str As String = db.fncGetEiyokaSelectSql(prm_eiyoka_inf, prm_hitori_g.ToString, If(prm_netu_flg = True, "-1", "0"), prm_sys_netu_umu, False)

        'WHEREの作成 
        Dim strSQL As String = "M_食品.食品群 = {0} AND M_食品.食品コード = {1} AND M_食品.食品枝番 = '{2}' "
        ' Food group and code are inserted unquoted, while the branch number is quoted.
        ' prm_strWhere is appended as raw SQL after AND.
        strSQL = String.Format(strSQL, prm_shn_gun, prm_shn_cd, prm_shn_eda)
        '追加のWHERE条件
        If prm_strWhere <> "" Then strSQL &= " AND " & prm_strWhere


        ' The Using block disposes the table after the values are copied out.
        Using Tbl As DataTable = db.fncGetTblData(clsEnum.e_data_kind.m_shnMst5, Str, strSQL)

            Dim i As Integer

            For i = 0 To max_cnt

                '指定された行数が0行の場合0、1行の場合のみ値を返却
                ans_Ary(i) = CDbl(If(Tbl.Rows.Count = 0, 0, Tbl.Rows(0)("栄養価" & prm_eiyoka_inf(i).no.ToString)))

            Next
        End Using

        Return ans_Ary

    End Function

End Class
