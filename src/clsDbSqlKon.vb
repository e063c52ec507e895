Imports System.Data.SqlServerCe

''' <summary>
''' ビジネスサーバー側で実行するSQL作成クラス
''' (ビジネスロジック)
''' </summary>
Public Class clsDbSqlKon

    ''' <summary>
    ''' 献立情報取得用SQL文作成 
    ''' </summary>
    ''' <param name="prm_data_kind">データ種類</param>
    ''' <param name="prm_strSelect">取得項目</param>
    ''' <param name="prm_strWhere">条件</param>
    ''' <param name="prm_strTblNm">データ取得テーブル名</param>
    ''' <param name="prm_strFlg">検索フラグ　※特に意味を持たせていません</param>
    Public Function fncGetSqlString(ByVal prm_data_kind As clsEnum.e_data_kind _
    , Optional ByVal prm_strSelect As String = "" _
    , Optional ByVal prm_strWhere As String = "" _
    , Optional ByVal prm_strTblNm As String = "" _
    , Optional ByVal prm_strFlg As String = "") As String


        ' fncGetSqlString picks one SQL text by prm_data_kind. Each string argument may hold
        ' several tab-separated parts. Element 0 of each split array is the main select addition,
        ' condition, table name or flag. Some cases also read later elements of the condition.
        ' Splitting an empty argument still gives one empty element, so element 0 always exists.
        ' Higher elements exist only when the caller sends that many tabs. When a kind is not
        ' routed to fncGetSqlSisetu and has no case here, the result is an empty string.
        Dim strReturnSql As String = "" 'Sql文
        Dim strWhere As String = ""     'Where文
        Dim strDistinct As String
        Dim strSelect() As String
        Dim strWhereArray() As String
        Dim strTblNm() As String
        Dim strFlg() As String

        Dim iCnt As Integer

        Dim db As New clsDbMain

        ' For example, a condition argument of "X<Tab>3" gives strWhereArray(0) = "X" and
        ' strWhereArray(1) = "3". The unsplit arguments are still passed on as they are where a
        ' case delegates to another builder.
        strSelect = prm_strSelect.Split(ControlChars.Tab)
        strWhereArray = prm_strWhere.Split(ControlChars.Tab)
        strTblNm = prm_strTblNm.Split(ControlChars.Tab)
        ' The meaning of strFlg(0) depends on the kind. It may be raw SQL appended to the query, a
        ' search word, a work-table switch or a table name, as each case below shows.
        strFlg = prm_strFlg.Split(ControlChars.Tab)

        '集計するとき重複するデータを無視してSELECTする
        strDistinct = "DISTINCT"

        ' Only element 0 of the condition becomes the WHERE clause, and the WHERE prefix is added
        ' here, so callers pass a bare condition. An empty element 0 leaves strWhere empty.
        ' Several cases later join " AND ..." onto strWhere or after its slot, and that only gives
        ' valid SQL when this clause is non-empty.
        strWhere = If(strWhereArray(0).Length > 0, "WHERE " & strWhereArray(0), "")
        '過渡期対応(削除予定)
        strWhere = strWhere.Replace("T_献立予定料理", "KR")
        ' The longer table names must be replaced before T_献立予定 itself because they begin with it.
        ' If T_献立予定 went first, "T_献立予定料理.料理名" would become "KT料理.料理名" and the later replacements
        ' could no longer match. KR, KS, KM and KT are the aliases the queries below give to those
        ' tables.
        strWhere = strWhere.Replace("T_献立予定食品", "KS")
        strWhere = strWhere.Replace("T_献立予定メモ", "KM")
        strWhere = strWhere.Replace("T_献立予定", "KT")

        ' The select parts get the same alias rewrite only when a select string was given. An
        ' empty prm_strSelect still splits into one empty element, so later cases can insert
        ' strSelect(0) without checking it.
        If prm_strSelect <> "" Then
            For iCnt = 0 To UBound(strSelect)
                '入れ替え 必要な場合は消すこと
                strSelect(iCnt) = strSelect(iCnt).Replace("T_献立予定料理", "KR")
                strSelect(iCnt) = strSelect(iCnt).Replace("T_献立予定食品", "KS")
                strSelect(iCnt) = strSelect(iCnt).Replace("T_献立予定メモ", "KM")
                strSelect(iCnt) = strSelect(iCnt).Replace("T_献立予定", "KT")
            Next
        End If

        ' In each case, the order of the String.Format arguments must match the numbered
        ' placeholders in that case's template. Any literal brace that reaches String.Format
        ' through the condition or flag text is read as format syntax.
        Select Case prm_data_kind

            Case clsEnum.e_data_kind.k_kon, clsEnum.e_data_kind.k_kon1
                ' The table defaults to T_献立予定 and is replaced only when element 0 of the table
                ' argument is non-empty. Because the alias is always KT, the aliased condition
                ' fits whichever table is used.
                Dim strTNm As String = "T_献立予定"
                If strTblNm(0).Length > 0 Then
                    strTNm = strTblNm(0)
                End If

                ' {0} receives the table name and {1} the WHERE clause or nothing.
                strReturnSql = "SELECT * "
                strReturnSql = strReturnSql & "FROM {0} KT "
                strReturnSql = strReturnSql & "{1}  "
                strReturnSql = strReturnSql & "ORDER BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日"
                strReturnSql = String.Format(strReturnSql, strTNm, strWhere)

            ' In this case strTblNm(0) is required because it is concatenated straight in as the
            ' table name. A condition qualified with that name, for example "T_献立実績料理.献立日",
            ' becomes "KR.献立日". References to T_献立予定料理 were already aliased at the top.
            Case clsEnum.e_data_kind.k_yotei30, clsEnum.e_data_kind.k_jisseki30
                '献立一覧(料理単位) Tbl:T_献立予定料理/T_献立実績料理
                strReturnSql = "SELECT KR.* FROM " & strTblNm(0) & " KR " & Environment.NewLine & _
                               strWhere.Replace(strTblNm(0) & ".", "KR.") & Environment.NewLine & _
                               "ORDER BY KR.献立日, KR.施設番号, KR.時間区分, KR.食種区分, KR.献立枝番, KR.料理番号"
            ' The table is chosen by kind alone. T_献立実績 in the condition is turned into KT here;
            ' the T_献立予定 forms were rewritten at the top.
            Case clsEnum.e_data_kind.k_yot, clsEnum.e_data_kind.k_jis
                '献立(存在確認) Tbl:T_献立予定/T_献立実績
                strReturnSql = "SELECT KT.* FROM " & If(prm_data_kind = clsEnum.e_data_kind.k_yot, "T_献立予定", "T_献立実績") & " KT " & Environment.NewLine & _
                               strWhere.Replace("T_献立実績", "KT") & Environment.NewLine & _
                               "ORDER BY KT.施設番号, KT.時間区分, KT.食種区分, KT.献立枝番, KT.献立日"
            ' The condition is concatenated rather than formatted, so braces in it stay literal
            ' here, unlike in k_memo.
            Case clsEnum.e_data_kind.k_kon8
                '行事メモ
                strReturnSql = "SELECT * FROM T_献立メモ " & strWhere & " ORDER BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日"
            ' This case passes the raw prm_strWhere, not the aliased strWhere. T_献立予定 is renamed
            ' to T_献立実績, which also renames T_献立予定料理 and T_献立予定食品 because they contain that text.
            ' The select, table and flag arguments go on unsplit, so the other builder does its
            ' own tab splitting.
            Case clsEnum.e_data_kind.k_kon22
                '料理別栄養価(予定) k_jsk22(実績)と同じSQLを予定テーブル(Tbl:料理<TAB>食品)で作る
                strReturnSql = New clsDbSqlJsk().fncGetSqlString(clsEnum.e_data_kind.k_jsk22, prm_strSelect, prm_strWhere.Replace("T_献立予定", "T_献立実績"), prm_strTblNm, prm_strFlg)
            ' All five arguments are forwarded unchanged, including the unsplit and unaliased
            ' condition.
            Case clsEnum.e_data_kind.k_data_ren
                '原案料理別栄養価 k_gen2と同じ
                strReturnSql = New clsDbSqlGen().fncGetSqlString(clsEnum.e_data_kind.k_gen2, prm_strSelect, prm_strWhere, prm_strTblNm, prm_strFlg)
            Case clsEnum.e_data_kind.k_kon3, clsEnum.e_data_kind.j_kon3, clsEnum.e_data_kind.k_yotei3, clsEnum.e_data_kind.k_jyis3
                '献立選択(料理・食品・栄養価) k_kon3,k_yotei3:予定 j_kon3,k_jyis3:実績
                Dim blnYti As Boolean = (prm_data_kind = clsEnum.e_data_kind.k_kon3 OrElse prm_data_kind = clsEnum.e_data_kind.k_yotei3)
                ' blnYti is True only for the two 予定 kinds. It then chooses the 予定 base table,
                ' KS.発注業者コード and the stored ステータス. The 実績 kinds read KS.納品業者コード and a constant 0
                ' status under the same column names, so the result has one shape for both.
                strReturnSql = "SELECT KR.料理番号, KS.連番, KS.個付番号, KT.料理数, KR.明細数, KR.調理形態大分類, KR.調理形態小分類 " & Environment.NewLine
                strReturnSql &= ", KR.料理名, KR.料理名かな, KR.調理指示, KS.一人分量単位, KS.使用量単位, KS.使用量単位 [実績使用量単位] " & Environment.NewLine
                strReturnSql &= ", KS.一人分量1, KS.一人分量g1, KS.使用量1, KS.一人分量2, KS.一人分量g2, KS.使用量2, KS.使用量単価 [単価] " & Environment.NewLine
                strReturnSql &= ", KS.熱損耗フラグ, KS.料理内表示番号, KS.個付フラグ, KS.個付内容量, KS.食品群, KS.食品コード, KS.食品枝番, KS.切り方コード, KS.産地コード " & Environment.NewLine
                strReturnSql &= If(blnYti, ", KS.発注業者コード [業者コード], KS.ステータス ", ", KS.納品業者コード [業者コード], 0 [ステータス] ") & Environment.NewLine
                ' Each column taken from an outer-joined master is wrapped in CASE WHEN ... IS
                ' NULL. A food missing from M_食品, or a vendor or cut missing from its master,
                ' therefore yields '' for text or 0 for numbers instead of NULL.
                strReturnSql &= ", CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称] " & Environment.NewLine
                strReturnSql &= ", CASE WHEN K.切り方名 IS NULL THEN '' ELSE K.切り方名 END [切り方名] " & Environment.NewLine
                strReturnSql &= ", CASE WHEN SH.呼び名 IS NULL THEN '' ELSE SH.呼び名 END [呼び名] " & Environment.NewLine
                strReturnSql &= ", CASE WHEN SH.廃棄率 IS NULL THEN 0 ELSE SH.廃棄率 END [廃棄率] " & Environment.NewLine
                strReturnSql &= ", CASE WHEN SH.課税区分 IS NULL THEN 0 ELSE SH.課税区分 END [課税区分] " & Environment.NewLine
                strReturnSql &= ", CASE WHEN SH.消費税率区分 IS NULL THEN 0 ELSE SH.消費税率区分 END [消費税率区分] " & Environment.NewLine
                strReturnSql &= ", CASE WHEN SH.発注業者コード IS NULL THEN 0 ELSE SH.発注業者コード END [食品発注業者コード] " & Environment.NewLine
                strReturnSql &= ", CASE WHEN HG.業者略称 IS NULL THEN '' ELSE HG.業者略称 END [食品発注業者略称] " & Environment.NewLine
                ' This flag is the string '1' when the food itself has an M_アレルギー食品 entry whose
                ' M_アレルギー項目 row has 表示フラグ=1; otherwise it is '0'. The next flag makes the same
                ' check through M_複合食品 against the food's component foods.
                strReturnSql &= ", CASE WHEN EXISTS(SELECT AL.アレルギー項目コード FROM M_アレルギー食品 AL " & Environment.NewLine
                strReturnSql &= "   INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 " & Environment.NewLine
                strReturnSql &= "   WHERE SH.食品群 = AL.食品群 AND SH.食品コード = AL.食品コード AND SH.食品枝番 = AL.食品枝番) THEN '1' ELSE '0' END [アレルギーフラグ] " & Environment.NewLine
                strReturnSql &= ", CASE WHEN EXISTS(SELECT AL.アレルギー項目コード FROM M_複合食品 FS " & Environment.NewLine
                strReturnSql &= "   INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番 " & Environment.NewLine
                strReturnSql &= "   INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 " & Environment.NewLine
                strReturnSql &= "   WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番) THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " & Environment.NewLine
                ' The loop emits the 単位n, 換算n and 単価n columns for n from 1 to 4, the same set the
                ' later cases write out by hand. Each piece is formatted at once with the counter,
                ' so it carries no braces into the final String.Format.
                For iCnt = 1 To 4
                    strReturnSql &= String.Format(", CASE WHEN SH.単位{0} IS NULL THEN '' ELSE SH.単位{0} END [単位{0}], CASE WHEN SH.換算{0} IS NULL THEN 0 ELSE SH.換算{0} END [換算{0}], CASE WHEN SH.単価{0} IS NULL THEN 0 ELSE SH.単価{0} END [単価{0}] ", iCnt) & Environment.NewLine
                Next
                ' {1} is strSelect(0), placed after the last column. An extra select part must
                ' therefore start with a comma; an empty one adds nothing.
                strReturnSql &= "{1} " & Environment.NewLine
                strReturnSql &= "FROM {2} KT " & Environment.NewLine
                ' {2} is the base table, and the child tables are built by adding a suffix. T_献立予定
                ' gives T_献立予定料理 and T_献立予定食品; T_献立実績 gives T_献立実績料理 and T_献立実績食品. The dish table
                ' is read through a column-limited subquery but keeps the alias KR, so conditions
                ' on KR still work.
                strReturnSql &= "INNER JOIN (SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 調理形態大分類, 調理形態小分類, 料理名, 料理名かな, 調理指示 FROM {2}料理) KR ON KR.施設番号 = KT.施設番号 AND KR.時間区分 = KT.時間区分 AND KR.食種区分 = KT.食種区分 AND KR.献立枝番 = KT.献立枝番 AND KR.献立日 = KT.献立日 " & Environment.NewLine
                strReturnSql &= "INNER JOIN {2}食品 KS ON KS.施設番号 = KR.施設番号 AND KS.時間区分 = KR.時間区分 AND KS.食種区分 = KR.食種区分 AND KS.献立枝番 = KR.献立枝番 AND KS.献立日 = KR.献立日 AND KS.料理番号 = KR.料理番号 " & Environment.NewLine
                ' M_食品 and M_食品成分 are outer-joined, so food rows stay in the result even without a
                ' master row. SS contributes no column to the select list, but conditions may
                ' still refer to it.
                strReturnSql &= "LEFT JOIN M_食品 SH ON KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & Environment.NewLine
                strReturnSql &= "LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " & Environment.NewLine
                ' G follows blnYti: the ordering vendor for 予定 and the delivery vendor for 実績. HG
                ' is always the ordering vendor recorded in the food master.
                strReturnSql &= "LEFT JOIN M_業者 G ON G.業者コード = " & If(blnYti, "KS.発注業者コード ", "KS.納品業者コード ") & Environment.NewLine
                strReturnSql &= "LEFT JOIN M_業者 HG ON HG.業者コード = SH.発注業者コード " & Environment.NewLine
                strReturnSql &= "LEFT JOIN M_切り方 K ON K.切り方コード = KS.切り方コード " & Environment.NewLine
                strReturnSql &= "{0} " & Environment.NewLine
                strReturnSql &= "ORDER BY KR.料理番号, KS.料理内表示番号, KS.個付番号, KS.連番"
                ' Only T_献立実績料理 is aliased here because the 予定 names were rewritten at the top.
                ' The arguments fill {0} with the WHERE clause, {1} with the extra select and {2}
                ' with the base table.
                strReturnSql = String.Format(strReturnSql, strWhere.Replace("T_献立実績料理", "KR"), strSelect(0), If(blnYti, "T_献立予定", "T_献立実績"))
            Case clsEnum.e_data_kind.k_kon_data_shokuzai

                ' This case has the same columns as the 予定 branch of the previous case, but its
                ' tables are fixed to T_献立予定. {0} takes the condition with the status filter, and
                ' {1} takes the extra select part.
                strReturnSql = "SELECT KR.料理番号, KS.連番, KS.個付番号 " '連番追加2012/04/06
                strReturnSql = strReturnSql & "    , KT.料理数 "
                strReturnSql = strReturnSql & "    , KR.明細数 "
                strReturnSql = strReturnSql & "    , KR.調理形態大分類 , KR.調理形態小分類 "
                strReturnSql = strReturnSql & "    , KR.料理名 , KR.料理名かな "
                strReturnSql = strReturnSql & "    , KR.調理指示 "
                strReturnSql = strReturnSql & "    , KS.一人分量単位 " '11単位対応
                strReturnSql = strReturnSql & "    , KS.使用量単位 " '11単位対応

                strReturnSql = strReturnSql & "    , KS.一人分量1 [一人分量1], KS.一人分量g1 [一人分量g1], KS.使用量1 [使用量1]  "
                strReturnSql = strReturnSql & "    , KS.一人分量2 [一人分量2], KS.一人分量g2 [一人分量g2], KS.使用量2 [使用量2]  "
                strReturnSql = strReturnSql & "    , KS.使用量単価 [単価] "
                strReturnSql = strReturnSql & "    , KS.熱損耗フラグ "
                strReturnSql = strReturnSql & "    , KS.料理内表示番号 " 'フィーチャーDB統合
                strReturnSql = strReturnSql & "    , KS.個付フラグ, KS.個付内容量, KS.食品群, KS.食品コード, KS.食品枝番 "
                strReturnSql = strReturnSql & "    , KS.発注業者コード [業者コード], KS.切り方コード, KS.ステータス "

                strReturnSql = strReturnSql & "	   , CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称] "
                strReturnSql = strReturnSql & "	   , CASE WHEN K.切り方名 IS NULL THEN '' ELSE K.切り方名 END [切り方名] "
                strReturnSql = strReturnSql & "	   , CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] "
                strReturnSql = strReturnSql & "	   , CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] "
                strReturnSql = strReturnSql & "	   , CASE WHEN SH.課税区分  IS NULL THEN 0 ELSE SH.課税区分  END [課税区分] "
                strReturnSql = strReturnSql & "	   , CASE WHEN SH.消費税率区分  IS NULL THEN 0 ELSE SH.消費税率区分  END [消費税率区分] "
                strReturnSql = strReturnSql & "	   , CASE WHEN SH.発注業者コード IS NULL THEN 0 ELSE SH.発注業者コード END [食品発注業者コード] "
                strReturnSql = strReturnSql & "	   , CASE WHEN HG.業者略称 IS NULL THEN '' ELSE HG.業者略称 END [食品発注業者略称] "

                strReturnSql = strReturnSql & "    , CASE WHEN EXISTS( "
                strReturnSql = strReturnSql & "                 SELECT AL.アレルギー項目コード FROM M_アレルギー食品 AL "
                strReturnSql = strReturnSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strReturnSql = strReturnSql & "                 WHERE SH.食品群 = AL.食品群 AND SH.食品コード = AL.食品コード AND SH.食品枝番 = AL.食品枝番) "
                strReturnSql = strReturnSql & "         THEN '1' ELSE '0' END [アレルギーフラグ] "
                strReturnSql = strReturnSql & "    , CASE WHEN EXISTS( "
                strReturnSql = strReturnSql & "                 SELECT AL.アレルギー項目コード "
                strReturnSql = strReturnSql & "                 FROM M_複合食品 FS "
                strReturnSql = strReturnSql & "                 INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番  "
                strReturnSql = strReturnSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 " '2010/07/02
                strReturnSql = strReturnSql & "                 WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番) "
                strReturnSql = strReturnSql & "         THEN '1' ELSE '0' END [複合食品アレルギーフラグ] "
                strReturnSql = strReturnSql & "	   , CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1], CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2], CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3], CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]"
                strReturnSql = strReturnSql & "	   , CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1], CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2], CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3], CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]"
                strReturnSql = strReturnSql & "	   , CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1], CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2], CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3], CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]"
                strReturnSql = strReturnSql & "    {1} "
                strReturnSql = strReturnSql & "FROM T_献立予定 KT "
                strReturnSql = strReturnSql & "INNER JOIN T_献立予定料理 KR "
                strReturnSql = strReturnSql & "ON KR.施設番号 = KT.施設番号 "
                strReturnSql = strReturnSql & "    AND KR.時間区分 = KT.時間区分 "
                strReturnSql = strReturnSql & "    AND KR.食種区分 = KT.食種区分 "
                strReturnSql = strReturnSql & "    AND KR.献立枝番 = KT.献立枝番 "
                strReturnSql = strReturnSql & "    AND KR.献立日   = KT.献立日 "
                strReturnSql = strReturnSql & "INNER JOIN T_献立予定食品 KS "
                strReturnSql = strReturnSql & "ON KS.施設番号 = KR.施設番号 "
                strReturnSql = strReturnSql & "    AND KS.時間区分 = KR.時間区分 "
                strReturnSql = strReturnSql & "    AND KS.食種区分 = KR.食種区分 "
                strReturnSql = strReturnSql & "    AND KS.献立枝番 = KR.献立枝番 "
                strReturnSql = strReturnSql & "    AND KS.献立日   = KR.献立日 "
                strReturnSql = strReturnSql & "    AND KS.料理番号 = KR.料理番号 "
                strReturnSql = strReturnSql & "LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 "
                strReturnSql = strReturnSql & "LEFT JOIN M_食品成分 SS ON  SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番  "
                strReturnSql = strReturnSql & "LEFT JOIN M_業者 G ON G.業者コード = KS.発注業者コード "
                strReturnSql = strReturnSql & "LEFT JOIN M_業者 HG ON HG.業者コード = SH.発注業者コード "
                strReturnSql = strReturnSql & "LEFT JOIN M_切り方 K ON K.切り方コード = KS.切り方コード "
                strReturnSql = strReturnSql & "	{0} "
                strReturnSql = strReturnSql & "ORDER BY KR.料理番号, KS.料理内表示番号 , KS.個付番号 " 'フィーチャーDB統合

                Dim addWhere As String
                ' The status filter is joined onto strWhere with AND, so this kind needs a
                ' non-empty condition. An empty one would leave a clause starting with AND and no
                ' WHERE. The filter keeps foods whose ステータス is one of the two
                ' clsEnum.e_status_kind values, converted to integers in the SQL.
                addWhere = " AND KS.ステータス IN (" _
                            & CInt(clsEnum.e_status_kind.k_status_yotei) _
                            & "," & CInt(clsEnum.e_status_kind.k_status_jisseki) _
                            & ") "
                strWhere = strWhere & addWhere

                ' The filter is added to strWhere after the template is complete, so it takes
                ' effect through {0}.
                strReturnSql = String.Format(strReturnSql, strWhere, strSelect(0))

                '予定食品
            Case clsEnum.e_data_kind.k_kon_tsk

                ' In this kind a condition may name the food master by its table name, and that
                ' name is rewritten to the alias SH. The rewrite happens before the status filter
                ' is appended to strWhere.
                strWhere = strWhere.Replace("M_食品", "SH")

                'SELECT句を変更
                strReturnSql = "SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.連番 " & Environment.NewLine
                ' There is no ORDER BY in this template, so any ordering must come from the flag
                ' text appended below.
                strReturnSql = strReturnSql & " , KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.料理番号, KS.料理内表示番号 " & Environment.NewLine '2012/01/19 並び順に「料理内表示番号」を追加
                strReturnSql = strReturnSql & " , KR.調理形態大分類 , KR.調理形態小分類 , KR.料理名 , KR.料理名かな, KR.明細数 " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.一人分量単位 , KS.使用量単位 " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.一人分量1 [一人分量1], KS.一人分量g1 [一人分量g1], KS.使用量1 [使用量1]  " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.熱損耗フラグ " & Environment.NewLine


                strReturnSql = strReturnSql & "	, CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] " & Environment.NewLine
                strReturnSql = strReturnSql & "	, CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] " & Environment.NewLine
                '行追加
                strReturnSql = strReturnSql & "	, CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1], CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2], CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3], CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]" & Environment.NewLine
                strReturnSql = strReturnSql & "	, CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1], CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2], CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3], CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]" & Environment.NewLine
                strReturnSql = strReturnSql & "	, CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1], CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2], CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3], CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]" & Environment.NewLine

                strReturnSql = strReturnSql & " , CASE WHEN SY.食種略称 IS NULL THEN '' ELSE SY.食種略称 END [食種略称]" & Environment.NewLine
                strReturnSql = strReturnSql & " , CASE WHEN TM.時間区分略称 IS NULL THEN '' ELSE TM.時間区分略称 END [時間区分略称]" & Environment.NewLine
                ' 献立枝番 values 0 to 4 map to display labels. Any other value falls through a CASE
                ' with no ELSE, so 選択メニュー is NULL for it.
                strReturnSql = strReturnSql & " , CASE KR.献立枝番 WHEN 0 THEN '基' WHEN 1 THEN '１' WHEN 2 THEN '２' WHEN 3 THEN '３' WHEN 4 THEN '４' END [選択メニュー]" & Environment.NewLine

                strReturnSql = strReturnSql & "FROM T_献立予定 KT " & Environment.NewLine

                strReturnSql = strReturnSql & "INNER JOIN T_献立予定料理 KR "
                strReturnSql = strReturnSql & "ON KR.施設番号 = KT.施設番号 "
                strReturnSql = strReturnSql & "    AND KR.時間区分 = KT.時間区分 "
                strReturnSql = strReturnSql & "    AND KR.食種区分 = KT.食種区分 "
                strReturnSql = strReturnSql & "    AND KR.献立枝番 = KT.献立枝番 "
                strReturnSql = strReturnSql & "    AND KR.献立日   = KT.献立日 " & Environment.NewLine

                strReturnSql = strReturnSql & "INNER JOIN T_献立予定食品 KS "
                strReturnSql = strReturnSql & "ON KS.施設番号 = KR.施設番号 "
                strReturnSql = strReturnSql & "    AND KS.時間区分 = KR.時間区分 "
                strReturnSql = strReturnSql & "    AND KS.食種区分 = KR.食種区分 "
                strReturnSql = strReturnSql & "    AND KS.献立枝番 = KR.献立枝番 "
                strReturnSql = strReturnSql & "    AND KS.献立日   = KR.献立日 "
                strReturnSql = strReturnSql & "    AND KS.料理番号 = KR.料理番号 " & Environment.NewLine


                strReturnSql = strReturnSql & "LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & Environment.NewLine
                ' M_時間区分 and M_食種 are outer-joined only for the short names. A missing master row
                ' gives '' through the CASE columns above.
                strReturnSql = strReturnSql & "LEFT JOIN M_時間区分 TM ON KR.時間区分=TM.時間区分 " & Environment.NewLine
                strReturnSql = strReturnSql & "LEFT JOIN M_食種 SY ON KR.食種区分=SY.食種区分 " & Environment.NewLine

                ' {0} later receives the condition followed by the status filter, so everything
                ' appended after this point continues the same WHERE clause.
                strReturnSql = strReturnSql & "	{0} " & Environment.NewLine


                ' The second tab-separated part of the condition is an allergy item code. It must
                ' be present and numeric because CDbl converts it. A value above 0 appends an AND
                ' group that keeps only foods carrying that code, either directly or through a
                ' component in M_複合食品. For example, "cond<Tab>0" adds nothing, while "cond<Tab>5"
                ' keeps only foods linked to item 5. Unlike the flag columns of other kinds, this
                ' filter does not look at 表示フラグ.
                If IsNothing(strWhereArray(1)) = False AndAlso CDbl(strWhereArray(1)) > 0 Then
                    strReturnSql = strReturnSql & "AND ( " & Environment.NewLine

                    strReturnSql = strReturnSql & " EXISTS(" & Environment.NewLine
                    strReturnSql = strReturnSql & "     SELECT AL.アレルギー項目コード  " & Environment.NewLine
                    strReturnSql = strReturnSql & "     FROM M_アレルギー食品 AL " & Environment.NewLine
                    strReturnSql = strReturnSql & "     WHERE SH.食品群=AL.食品群 AND SH.食品コード=AL.食品コード AND SH.食品枝番=AL.食品枝番 " & Environment.NewLine
                    strReturnSql = strReturnSql & "       AND AL.アレルギー項目コード=" & strWhereArray(1) & ")" & Environment.NewLine

                    strReturnSql = strReturnSql & " OR EXISTS( " & Environment.NewLine
                    strReturnSql = strReturnSql & "     SELECT AL.アレルギー項目コード " & Environment.NewLine
                    strReturnSql = strReturnSql & "     FROM M_複合食品 FS " & Environment.NewLine
                    strReturnSql = strReturnSql & "     INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番 " & Environment.NewLine
                    strReturnSql = strReturnSql & "     WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番 " & Environment.NewLine
                    strReturnSql = strReturnSql & "       AND AL.アレルギー項目コード=" & strWhereArray(1) & ")" & Environment.NewLine
                    strReturnSql = strReturnSql & ") " & Environment.NewLine
                End If

                '2010/05/26 Add---------------------
                If IsNothing(strFlg(0)) = False AndAlso strFlg(0).Length > 0 Then
                    ' Flag element 0 is appended verbatim after the condition and the allergy
                    ' group, so it continues the statement at that point. It goes through
                    ' String.Format later, so any brace in it is read as format syntax.
                    strReturnSql = strReturnSql & strFlg(0)
                End If
                '2010/05/26 Add End-----------------

                Dim addWhere As String
                ' The final WHERE clause reads: condition, AND status filter, AND allergy group,
                ' then the flag text. The status filter comes first because it enters through {0},
                ' while the allergy group was added to the template text after {0}.
                addWhere = " AND KS.ステータス IN (" _
                            & CInt(clsEnum.e_status_kind.k_status_yotei) _
                            & "," & CInt(clsEnum.e_status_kind.k_status_jisseki) _
                            & ") "
                strWhere = strWhere & addWhere

                ' This template has only {0}, so one argument is enough.
                strReturnSql = String.Format(strReturnSql, strWhere)

            Case clsEnum.e_data_kind.k_kon_kaori
                ' The text is built onto the empty initial value. The constant 0 [実績登録フラグ] gives
                ' the same column name that k_kon2 and k_kon_kakutei compute in fncGetSqlSisetu;
                ' here it is always 0.
                strReturnSql = strReturnSql & "SELECT *, 0 [実績登録フラグ] "
                strReturnSql = strReturnSql & "FROM T_献立予定 KT "
                strReturnSql = strReturnSql & "{0} "

                strReturnSql = String.Format(strReturnSql, strWhere)

                '献立情報を対象にしてそこから料理情報のみ取得
            Case clsEnum.e_data_kind.k_menu

                Dim sqlKon As String

                ' The inner query comes from a recursive call for k_kon5 with the raw condition,
                ' and that call splits and aliases it again itself. k_kon5 has no case of its own,
                ' so it reaches Case Else. There it is routed to the Overridable fncGetSqlSisetu
                ' for the sisetsu package, and otherwise it yields an empty string. The outer
                ' select needs the inner result to expose 料理名, 食種略称, 時間区分略称 and 選択メニュー.
                sqlKon = Me.fncGetSqlString(clsEnum.e_data_kind.k_kon5, "", prm_strWhere, "", "")

                ' DISTINCT over the six key columns and the name columns collapses the inner
                ' per-food rows into one row per dish.
                strReturnSql = "SELECT DISTINCT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号 " & Environment.NewLine
                strReturnSql = strReturnSql & ", 料理名, 食種略称, 時間区分略称, 選択メニュー " & Environment.NewLine
                strReturnSql = strReturnSql & "FROM ({0}) KS " & Environment.NewLine

                '2010/05/26 Add---------------------
                If IsNothing(strFlg(0)) = False AndAlso strFlg(0).Length > 0 Then
                    ' Flag element 0 is appended after the derived table, so it supplies any outer
                    ' WHERE or ORDER BY. It is formatted together with the inner SQL, so braces in
                    ' it would be read as placeholders.
                    strReturnSql = strReturnSql & strFlg(0)
                End If
                '2010/05/26 Add End-----------------
                strReturnSql = String.Format(strReturnSql, sqlKon)

            Case clsEnum.e_data_kind.k_memo

                ' This is the same query as k_kon8, but the condition enters through
                ' String.Format.
                strReturnSql = "SELECT * "
                strReturnSql = strReturnSql & "FROM T_献立メモ "
                strReturnSql = strReturnSql & "{0} "
                strReturnSql = strReturnSql & "ORDER BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日 "

                strReturnSql = String.Format(strReturnSql, strWhere)

            Case clsEnum.e_data_kind.k_kon_kaori_ryouri
                '料理出力用

                If strFlg(0).Length = 0 Then
                    ' With no search word there is no self-join, so each dish row occurs once and
                    ' DISTINCT is not needed.
                    strDistinct = ""
                End If

                ' With a search word, KR is joined to KR2, the same table, on the menu key. Every
                ' dish of a menu with at least one matching dish is returned. If a menu has two
                ' matching dishes, each of its dishes is joined twice, and DISTINCT collapses
                ' those duplicate rows.
                strReturnSql = "SELECT " & strDistinct & " KR.* "
                strReturnSql = strReturnSql & " FROM {0} KR "

                If strFlg(0).Length > 0 Then
                    '一括出力
                    Dim strSubSql As String
                    strSubSql = " INNER JOIN {0} KR2 ON KR.施設番号 = KR2.施設番号 AND KR.時間区分 = KR2.時間区分 AND KR.食種区分 = KR2.食種区分 AND KR.献立枝番 = KR2.献立枝番 AND KR.献立日 = KR2.献立日"
                    ' {1} is wrapped in % on both sides, so the search word matches any substring
                    ' of 料理名 or 料理名かな. Each name has a space appended before the comparison.
                    strSubSql = strSubSql & " AND (KR2.料理名 + ' ' LIKE '%{1}%' OR KR2.料理名かな + ' ' LIKE '%{1}%') "
                    ' Single quotes in the search word are doubled so it stays inside the SQL
                    ' literal; for example, ab'c becomes ab''c. {0} here is the same table that is
                    ' used as KR.
                    strSubSql = String.Format(strSubSql, strTblNm(0), strFlg(0).Replace("'", "''"))
                    ' The join text is already fully formatted. Braces coming from the search word
                    ' are doubled so that the final String.Format turns them back into single
                    ' literal braces instead of reading them as placeholders.
                    strReturnSql = strReturnSql & strSubSql.Replace("{", "{{").Replace("}", "}}")
                End If

                ' {1} is the WHERE clause and follows the optional join.
                strReturnSql = strReturnSql & " {1} "
                strReturnSql = strReturnSql & " ORDER BY KR.施設番号"
                strReturnSql = strReturnSql & "        , KR.時間区分"
                strReturnSql = strReturnSql & "        , KR.食種区分"
                strReturnSql = strReturnSql & "        , KR.献立枝番"
                strReturnSql = strReturnSql & "        , KR.献立日"
                strReturnSql = strReturnSql & "        , KR.料理番号"

                ' strTblNm(0) fills {0} for KR. KR2 already got the same table inside the
                ' formatted join text.
                strReturnSql = String.Format(strReturnSql, strTblNm(0), strWhere)


            Case clsEnum.e_data_kind.k_cost_chk '20130907追加

                ' As in k_kon_tsk, M_食品 in the condition becomes SH. This kind inserts the
                ' condition twice, once inside the KSGR subquery and once in the outer query.
                strWhere = strWhere.Replace("M_食品", "SH")

                Dim intSisetu As Integer

                ' The fourth tab-separated part of the condition is the facility number, converted
                ' to Integer. The caller must therefore send at least four parts with a numeric
                ' fourth. The number fills 施設番号={0} in the 個付 filter below.
                intSisetu = strWhereArray(3)

                'SELECT句を変更
                strReturnSql = "SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.連番 " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.料理番号, KS.料理内表示番号 " & Environment.NewLine '2012/01/19 並び順に「料理内表示番号」を追加
                strReturnSql = strReturnSql & " , KR.調理形態大分類 , KR.調理形態小分類 , KR.料理名 , KR.料理名かな, KR.明細数 " & Environment.NewLine
                ' 料理内食品数 comes from KSGR and is the number of distinct 連番 in the dish.
                strReturnSql = strReturnSql & " , KSGR.料理内食品数 " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.一人分量単位 , KS.使用量単位 " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.一人分量1 [一人分量1], KS.一人分量g1 [一人分量g1], KS.使用量1 [使用量1]  " & Environment.NewLine
                strReturnSql = strReturnSql & " , KS.熱損耗フラグ " & Environment.NewLine

                strReturnSql = strReturnSql & " , KS.個付フラグ, KS.個付番号, KS.個付内容量  " & Environment.NewLine '2011/09/06 単位名出力
                strReturnSql = strReturnSql & "	, CASE WHEN KOT.個付単位名 IS NULL THEN '' ELSE KOT.個付単位名 END [個付単位名]  " & Environment.NewLine '2011/09/06 単位名出力
                strReturnSql = strReturnSql & "	, CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] " & Environment.NewLine
                strReturnSql = strReturnSql & "	, CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] " & Environment.NewLine
                strReturnSql = strReturnSql & "	, CASE WHEN SH.発注業者コード  IS NULL THEN 0  ELSE SH.発注業者コード  END [発注業者コード] " & Environment.NewLine
                '行追加
                strReturnSql = strReturnSql & "	, CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1], CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2], CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3], CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]" & Environment.NewLine
                strReturnSql = strReturnSql & "	, CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1], CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2], CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3], CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]" & Environment.NewLine
                strReturnSql = strReturnSql & "	, CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1], CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2], CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3], CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]" & Environment.NewLine

                ' 献立枝番名 comes from the outer-joined M_献立枝番 and is '' when no row matches.
                strReturnSql = strReturnSql & " , CASE WHEN EB.献立枝番名 IS NULL THEN '' ELSE EB.献立枝番名 END [献立枝番名] " & Environment.NewLine

                strReturnSql = strReturnSql & "FROM T_献立予定 KT " & Environment.NewLine

                strReturnSql = strReturnSql & "INNER JOIN T_献立予定料理 KR "
                strReturnSql = strReturnSql & "ON KR.施設番号 = KT.施設番号 "
                strReturnSql = strReturnSql & "    AND KR.時間区分 = KT.時間区分 "
                strReturnSql = strReturnSql & "    AND KR.食種区分 = KT.食種区分 "
                strReturnSql = strReturnSql & "    AND KR.献立枝番 = KT.献立枝番 "
                strReturnSql = strReturnSql & "    AND KR.献立日   = KT.献立日 " & Environment.NewLine

                strReturnSql = strReturnSql & "INNER JOIN T_献立予定食品 KS "
                strReturnSql = strReturnSql & "ON KS.施設番号 = KR.施設番号 "
                strReturnSql = strReturnSql & "    AND KS.時間区分 = KR.時間区分 "
                strReturnSql = strReturnSql & "    AND KS.食種区分 = KR.食種区分 "
                strReturnSql = strReturnSql & "    AND KS.献立枝番 = KR.献立枝番 "
                strReturnSql = strReturnSql & "    AND KS.献立日   = KR.献立日 "
                strReturnSql = strReturnSql & "    AND KS.料理番号 = KR.料理番号 " & Environment.NewLine
                strReturnSql = strReturnSql & "INNER JOIN " & Environment.NewLine

                ' KSGR counts distinct 連番 per dish in T_献立予定食品; for example, food rows with 連番 1,
                ' 1 and 2 give 2. The same {0} condition is placed inside this subquery, where
                ' only the alias KS of T_献立予定食品 is in scope. Any part of the condition must
                ' therefore refer only to columns available there.
                strReturnSql = strReturnSql & "    (SELECT 施設番号,時間区分,食種区分,献立枝番,献立日,料理番号, COUNT(連番) AS [料理内食品数] FROM " & Environment.NewLine
                strReturnSql = strReturnSql & "       (SELECT DISTINCT 施設番号,時間区分,食種区分,献立枝番,献立日,料理番号,連番  FROM T_献立予定食品 KS " & Environment.NewLine
                strReturnSql = strReturnSql & "         {0}" & Environment.NewLine
                strReturnSql = strReturnSql & "        ) W " & Environment.NewLine
                strReturnSql = strReturnSql & "     GROUP BY 施設番号,時間区分,食種区分,献立枝番,献立日,料理番号) KSGR " & Environment.NewLine
                strReturnSql = strReturnSql & "  ON KSGR.施設番号=KS.施設番号 AND KSGR.時間区分=KS.時間区分 AND KSGR.食種区分=KS.食種区分 AND KSGR.献立枝番=KS.献立枝番 AND KSGR.献立日=KS.献立日 AND KSGR.料理番号=KS.料理番号 " & Environment.NewLine

                strReturnSql = strReturnSql & "LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & Environment.NewLine
                strReturnSql = strReturnSql & "LEFT JOIN M_時間区分 TM ON KR.時間区分=TM.時間区分 " & Environment.NewLine
                strReturnSql = strReturnSql & "LEFT JOIN M_食種 SY ON KR.食種区分=SY.食種区分 " & Environment.NewLine
                strReturnSql = strReturnSql & "LEFT JOIN M_献立枝番 EB ON KR.献立枝番=EB.献立枝番 " & Environment.NewLine
                strReturnSql = strReturnSql & "LEFT JOIN M_個付単位 KOT ON KOT.個付単位コード=KS.一人分量単位 " & Environment.NewLine
                ' This second {0} applies the same condition, with its status and 個付 filters, to
                ' the outer query.
                strReturnSql = strReturnSql & "	{0} " & Environment.NewLine
                ' The third tab-separated part is appended raw, with M_食品 rewritten to SH. It
                ' applies only to the outer query, so food-master conditions belong in this part
                ' rather than in element 0. At least three parts must be sent.
                strReturnSql = strReturnSql & strWhereArray(2).Replace("M_食品", "SH") & Environment.NewLine

                ' This allergy group behaves as in k_kon_tsk: the second part must be numeric, and
                ' a value above 0 restricts foods to that allergy item.
                If IsNothing(strWhereArray(1)) = False AndAlso CDbl(strWhereArray(1)) > 0 Then
                    strReturnSql = strReturnSql & "AND ( " & Environment.NewLine

                    strReturnSql = strReturnSql & " EXISTS(" & Environment.NewLine
                    strReturnSql = strReturnSql & "     SELECT AL.アレルギー項目コード  " & Environment.NewLine
                    strReturnSql = strReturnSql & "     FROM M_アレルギー食品 AL " & Environment.NewLine
                    strReturnSql = strReturnSql & "     WHERE SH.食品群=AL.食品群 AND SH.食品コード=AL.食品コード AND SH.食品枝番=AL.食品枝番 " & Environment.NewLine
                    strReturnSql = strReturnSql & "       AND AL.アレルギー項目コード=" & strWhereArray(1) & ")" & Environment.NewLine

                    strReturnSql = strReturnSql & " OR EXISTS( " & Environment.NewLine
                    strReturnSql = strReturnSql & "     SELECT AL.アレルギー項目コード " & Environment.NewLine
                    strReturnSql = strReturnSql & "     FROM M_複合食品 FS " & Environment.NewLine
                    strReturnSql = strReturnSql & "     INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番 " & Environment.NewLine
                    strReturnSql = strReturnSql & "     WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番 " & Environment.NewLine
                    strReturnSql = strReturnSql & "       AND AL.アレルギー項目コード=" & strWhereArray(1) & ")" & Environment.NewLine
                    strReturnSql = strReturnSql & ") " & Environment.NewLine
                End If

                If IsNothing(strFlg(0)) = False AndAlso strFlg(0).Length > 0 Then
                    ' Flag element 0 is appended verbatim after the allergy group. It passes
                    ' through the final String.Format, so a brace in it would be read as format
                    ' syntax.
                    strReturnSql = strReturnSql & strFlg(0)
                End If

                Dim addWhere As String
                ' The 個付 filter keeps a food when 個付フラグ is 0. It also keeps one with 個付フラグ 1 when
                ' 個付番号 is above 0 and M_個付設定 has that number for the 施設区分 of the facility given in
                ' {0}. For example, a 個付 food with 個付番号 0 is dropped.
                addWhere = " AND ((KS.個付フラグ=0)  OR (KS.個付フラグ=1 AND 個付番号>0       AND EXISTS            (SELECT 1 FROM M_個付設定 KZ                WHERE KS.個付番号=KZ.個付番号 AND KZ.施設区分 IN (SELECT 施設区分 FROM M_施設 WHERE 施設番号={0}) ) ) )" _
                            & " AND KS.ステータス IN (" _
                            & CInt(clsEnum.e_status_kind.k_status_yotei) _
                            & "," & CInt(clsEnum.e_status_kind.k_status_jisseki) _
                            & ") "
                strWhere = strWhere & addWhere
                ' String.Format does not expand placeholders found inside its arguments. The
                ' facility number must therefore be put into strWhere in this separate step,
                ' before strWhere itself is placed into the query.
                strWhere = String.Format(strWhere, intSisetu)

                ' Both {0} slots, in the subquery and in the outer query, receive the same
                ' completed condition. The template has no {1}, so intSisetu is not used by this
                ' call.
                strReturnSql = String.Format(strReturnSql, strWhere, intSisetu)

            Case Else
                ' For the sisetsu package, every kind without its own case here goes to
                ' fncGetSqlSisetu. It receives the split arrays and the already aliased,
                ' WHERE-prefixed strWhere. Exit Select skips the k_kon2 branch, so k_kon2 is built
                ' by fncGetSqlSisetu for that package and by clsDbSqlJsk otherwise.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strReturnSql = Me.fncGetSqlSisetu(prm_data_kind, strSelect, strWhereArray, strTblNm, strFlg, strWhere)
                    Exit Select
                End If
                ' The 予定 variant reuses the 実績 builder with its table names renamed. The text
                ' replacement on the returned SQL depends on the exact spelling KR2.残食率 in that
                ' output; the column then still exists, with the value 0.
                If prm_data_kind = clsEnum.e_data_kind.k_kon2 Then
                    '料理別栄養価合計(予定) k_jsk2(実績)と同じSQLを予定テーブル(Tbl:料理<TAB>食品)で作る（予定料理に残食率はない）
                    strReturnSql = New clsDbSqlJsk().fncGetSqlString(clsEnum.e_data_kind.k_jsk2, prm_strSelect, prm_strWhere.Replace("T_献立予定", "T_献立実績"), prm_strTblNm, prm_strFlg).Replace("KR2.残食率", "0 [残食率]")
                End If
        End Select
        ' Any kind not handled above, outside the sisetsu package, leaves strReturnSql empty.
        Return strReturnSql
    End Function

    ''' <summary>
    ''' 献立取得用SQL(施設：仮決定・決定用)
    ''' </summary>
    ''' <param name="prm_data_kind">データ種類</param>
    ''' <param name="strPrmSelect">取得項目</param>
    ''' <param name="strPrmWhere">条件</param>
    ''' <param name="strPrmTblNm">テーブル</param>
    ''' <param name="strPrmFlg">ワークテーブルフラグNULL or ""最終か "_work" まで　※指定によってテーブル名が変わる</param>
    ''' <param name="prm_work_where">Where文</param>
    ''' <returns>Sql</returns>
    Protected Overridable Function fncGetSqlSisetu(ByVal prm_data_kind As clsEnum.e_data_kind _
                    , ByVal strPrmSelect() As String _
                    , ByVal strPrmWhere() As String _
                    , ByVal strPrmTblNm() As String _
                    , ByVal strPrmFlg() As String _
                    , ByVal prm_work_where As String _
                    ) As String
        ' fncGetSqlSisetu receives the arrays already split by fncGetSqlString. prm_work_where is
        ' element 0 of the condition, aliased and prefixed with WHERE, while strPrmWhere still
        ' holds the raw parts. Because the method is Protected Overridable, a derived class can
        ' replace it. Kinds not listed return the empty initial value.
        Dim strSelect As String = ""

        Dim strWork_where As String = "" 'Where文
        strWork_where = prm_work_where
        'データ集計方法の自由度を上げるためにデータ種類を分けています
        Select Case prm_data_kind
            ' The raw element 0 is passed, with no WHERE prefix and no alias rewrite, after
            ' T_献立予定料理 is renamed to T_献立実績料理. The dish table comes from table element 0.
            Case clsEnum.e_data_kind.k_kon29
                '献立検索画面(予定) k_jsk29(実績)と同じSQLを予定の料理テーブル(Tbl)で作る
                strSelect = New clsDbSqlJsk().fncGetSqlString(clsEnum.e_data_kind.k_jsk29, "", strPrmWhere(0).Replace("T_献立予定料理", "T_献立実績料理"), strPrmTblNm(0), "")
            Case clsEnum.e_data_kind.k_kon_shokuzei_menu
                Dim blnChkTax As Boolean = False
                Dim str消費税率区分_where As String
                ' The grouped subquery has only KS and SH in scope, so KR. in the condition
                ' becomes KS.; for example, "WHERE KR.献立日 = ..." becomes "WHERE KS.献立日 = ...". The
                ' outer query has no WHERE of its own; it returns only the dishes whose foods
                ' survive the inner condition.
                str消費税率区分_where = Replace(strWork_where, "KR.", "KS.")
                ' The tax split is turned on only when flag element 0 is exactly "M_食品.消費税率区分".
                blnChkTax = IIf(strPrmFlg(0) = "M_食品.消費税率区分", True, False)
                strSelect = "SELECT KR2.* " & Environment.NewLine
                strSelect = strSelect & ", KR.調理形態大分類 " & Environment.NewLine
                strSelect = strSelect & ", KR.調理形態小分類 " & Environment.NewLine
                strSelect = strSelect & ", KR.料理名 " & Environment.NewLine
                strSelect = strSelect & ", KR.明細数 " & Environment.NewLine
                strSelect = strSelect & ", KR.調理日設定, KR.調理時間区分 " & Environment.NewLine
                strSelect = strSelect & ", KR.料理毎食数設定フラグ " & Environment.NewLine
                strSelect = strSelect & ", KR.食数1, KR.食数2, KR.食数3, KR.食数4, KR.食数5 " & Environment.NewLine '2011/07/13 食数追加！
                strSelect = strSelect & " FROM {0} KR " & Environment.NewLine
                strSelect = strSelect & " INNER JOIN (" & Environment.NewLine
                strSelect = strSelect & "   SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.料理番号 " & Environment.NewLine
                ' {3} is the extra select part, and it lands inside the grouped subquery. Its
                ' columns must be grouped or aggregated there, and it must start with a comma.
                strSelect = strSelect & "   {3} "
                ' A dish's 単価 is the sum over its foods of ROUND(使用量単価 / (換算 / grams), 2), which
                ' equals 使用量単価 × grams ÷ 換算. 換算 is chosen by 一人分量単位, and units 0 and 1 both use
                ' 換算1. A food with no price, zero 一人分量g1 or no master row contributes 0. For
                ' example, 使用量単価 200, unit 0, 換算1 1000, 一人分量g1 50 and 廃棄率 0 give grams = 50 and
                ' 200 / (1000 / 50) = 10.
                strSelect = strSelect & ", SUM(ROUND(CASE WHEN 使用量単価 =0 OR KS.一人分量g1=0 OR SH.食品群 IS NULL THEN 0 " & Environment.NewLine
                strSelect = strSelect & "                ELSE 使用量単価 / " & Environment.NewLine
                strSelect = strSelect & "                     (CASE KS.一人分量単位 WHEN 0 THEN 換算1 " & _
                                                                                   "											  WHEN 1 THEN 換算1 " & Environment.NewLine & _
                                                                                   "											  WHEN 2 THEN 換算2 " & Environment.NewLine & _
                                                                                   "											  WHEN 3 THEN 換算3 " & Environment.NewLine & _
                                                                                   "											  WHEN 4 THEN 換算4 END * 1.0 " & Environment.NewLine
                ' For unit 0, the per-person weight is grossed up for waste as ROUND(一人分量g1 /
                ' ((100 − 廃棄率) / 100), 2). A 廃棄率 of 100 is treated as 0, so the divisor is never
                ' zero. Other units use 一人分量g1 as it is.
                strSelect = strSelect & "                           / (CASE WHEN KS.一人分量単位 = 0 THEN " & Environment.NewLine
                strSelect = strSelect & "                                     (ROUND(KS.一人分量g1 / ((100-(CASE WHEN 廃棄率=100 THEN 0 ELSE 廃棄率 END)) / 100), 2)) " & Environment.NewLine
                strSelect = strSelect & "                                   ELSE KS.一人分量g1 END)" & Environment.NewLine
                strSelect = strSelect & "           )END, 2)) [単価] " & Environment.NewLine
                ' 外税単価 repeats the same formula but also gives 0 for foods whose 課税区分 is not 0. It
                ' therefore sums only foods with 課税区分 0.
                strSelect = strSelect & ", SUM(ROUND(CASE WHEN 使用量単価 =0 OR KS.一人分量g1=0 OR SH.食品群 IS NULL OR SH.課税区分<>0 THEN 0 " & Environment.NewLine
                strSelect = strSelect & "                ELSE 使用量単価 / " & Environment.NewLine
                strSelect = strSelect & "                     (CASE KS.一人分量単位 WHEN 0 THEN 換算1 " & _
                                                                                   "											  WHEN 1 THEN 換算1 " & Environment.NewLine & _
                                                                                   "											  WHEN 2 THEN 換算2 " & Environment.NewLine & _
                                                                                   "											  WHEN 3 THEN 換算3 " & Environment.NewLine & _
                                                                                   "											  WHEN 4 THEN 換算4 END * 1.0 " & Environment.NewLine
                strSelect = strSelect & "                            / (CASE WHEN KS.一人分量単位 = 0 THEN " & Environment.NewLine
                strSelect = strSelect & "                                     (ROUND(KS.一人分量g1 / ((100-(CASE WHEN 廃棄率=100 THEN 0 ELSE 廃棄率 END)) / 100), 2)) " & Environment.NewLine
                strSelect = strSelect & "                                    ELSE KS.一人分量g1 END)" & Environment.NewLine
                strSelect = strSelect & "           )END, 2)) [外税単価] " & Environment.NewLine

                If blnChkTax = True Then
                    ' With the tax split on, 消費税率区分 is selected here and also added to GROUP BY,
                    ' so KR2 holds one row per dish per rate. A dish then appears once per rate in
                    ' the result. A NULL rate, from a food without a master row, is reported as 1.
                    strSelect = strSelect & ", CASE WHEN SH.消費税率区分 IS NULL THEN 1 ELSE SH.消費税率区分 END [消費税率区分] " & Environment.NewLine
                End If
                ' {1} is the food table from table element 1, and {0} is the dish table from
                ' element 0. The table argument must therefore carry both, as dish table<Tab>food
                ' table.
                strSelect = strSelect & "   FROM {1} KS " & Environment.NewLine
                'フィーチャーDB統合
                strSelect = strSelect & "   LEFT JOIN M_食品 SH ON  SH.食品群 = KS.食品群 AND SH.食品コード = KS.食品コード AND SH.食品枝番 = KS.食品枝番 " & Environment.NewLine
                strSelect = strSelect & "   LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " & Environment.NewLine
                strSelect = strSelect & "   {2} " 'フィーチャーDB統合
                strSelect = strSelect & "   GROUP BY KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.料理番号 " & Environment.NewLine

                If blnChkTax = True Then
                    ' This GROUP BY addition must stay in step with the 消費税率区分 column added above,
                    ' or the grouped select would be invalid.
                    strSelect = strSelect & ",SH.消費税率区分" & Environment.NewLine
                End If

                strSelect = strSelect & " ) KR2 " & Environment.NewLine

                strSelect = strSelect & " ON KR2.施設番号 = KR.施設番号 "
                strSelect = strSelect & "  AND KR2.時間区分 = KR.時間区分 "
                strSelect = strSelect & "  AND KR2.食種区分 = KR.食種区分 "
                strSelect = strSelect & "  AND KR2.献立枝番 = KR.献立枝番 "
                strSelect = strSelect & "  AND KR2.献立日   = KR.献立日 "
                strSelect = strSelect & "  AND KR2.料理番号 = KR.料理番号 " & Environment.NewLine

                strSelect = strSelect & "ORDER BY KR.施設番号, KR.食種区分, KR.献立枝番, KR.献立日, KR.時間区分, KR.料理番号"

                ' The status filter is appended with AND and without a table alias, so this kind
                ' needs a non-empty condition.
                str消費税率区分_where = str消費税率区分_where & " AND ステータス IN " _
                            & "(" & CInt(clsEnum.e_status_kind.k_status_yotei) _
                            & "," & CInt(clsEnum.e_status_kind.k_status_jisseki) _
                            & ") "

                ' The arguments fill {0} with the dish table, {1} with the food table, {2} with
                ' the filtered condition and {3} with the extra select part.
                strSelect = String.Format(strSelect, strPrmTblNm(0), strPrmTblNm(1), str消費税率区分_where, strPrmSelect(0))
            Case clsEnum.e_data_kind.k_menu_shokuzai
                Dim strKon As String      '仮献立テーブル名(ワークフラグにより変化)
                Dim strRyou As String     '仮献立料理テーブル名
                Dim strTskh As String     '仮献立食品テーブル名

                ' The menu, dish and food table names all derive from table element 0 plus a
                ' suffix, for example T_献立予定, T_献立予定料理 and T_献立予定食品.
                strKon = strPrmTblNm(0)
                strRyou = strPrmTblNm(0) & "料理"
                strTskh = strPrmTblNm(0) & "食品"
                ' A non-empty flag element 0 passes each of the three full names through
                ' clsDbMain.fncChgWkTblNm. The suffix is added before the conversion, so the
                ' conversion sees the complete table names.
                If strPrmFlg(0).Length > 0 Then
                    Dim db As New clsDbMain
                    strKon = db.fncChgWkTblNm(strKon)
                    strRyou = db.fncChgWkTblNm(strRyou)
                    strTskh = db.fncChgWkTblNm(strTskh)
                End If

                ' Unlike k_kon_data_shokuzai, this select also returns the key columns and the
                ' cooking-day, cooking-time and per-dish serving-count columns from KR.
                strSelect = "SELECT KR.施設番号, KR.時間区分, KR.食種区分, KR.献立枝番, KR.献立日, KR.料理番号, KS.連番, KS.個付番号 " & Environment.NewLine '連番追加2012/04/06
                strSelect = strSelect & "    , KT.料理数 " & Environment.NewLine
                strSelect = strSelect & "    , KR.明細数 " & Environment.NewLine
                strSelect = strSelect & "    , KR.調理形態大分類 , KR.調理形態小分類 " & Environment.NewLine
                strSelect = strSelect & "    , KR.料理名 , KR.料理名かな " & Environment.NewLine
                strSelect = strSelect & "    , KR.調理指示 " & Environment.NewLine
                strSelect = strSelect & "    , KR.調理日設定, KR.調理時間区分 " & Environment.NewLine
                strSelect = strSelect & "    , KR.料理毎食数設定フラグ, KR.食数1, KR.食数2, KR.食数3, KR.食数4, KR.食数5 " & Environment.NewLine

                strSelect = strSelect & "    , KS.一人分量単位 " & Environment.NewLine '11単位対応
                strSelect = strSelect & "    , KS.使用量単位 " & Environment.NewLine '11単位対応
                strSelect = strSelect & "    , KS.一人分量1 [一人分量1], KS.一人分量g1 [一人分量g1], KS.使用量1 [使用量1]  " & Environment.NewLine
                strSelect = strSelect & "    , KS.一人分量2 [一人分量2], KS.一人分量g2 [一人分量g2], KS.使用量2 [使用量2]  " & Environment.NewLine

                strSelect = strSelect & "    , KS.使用量単価 [単価] " & Environment.NewLine
                strSelect = strSelect & "    , KS.熱損耗フラグ " & Environment.NewLine
                strSelect = strSelect & "    , KS.料理内表示番号 " & Environment.NewLine 'フィーチャーDB統合
                strSelect = strSelect & "    , KS.個付フラグ, KS.個付内容量, KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
                strSelect = strSelect & "    , KS.発注業者コード [業者コード], KS.切り方コード, KS.ステータス " & Environment.NewLine

                strSelect = strSelect & "	   , CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称] " & Environment.NewLine
                strSelect = strSelect & "	   , CASE WHEN K.切り方名 IS NULL THEN '' ELSE K.切り方名 END [切り方名] " & Environment.NewLine
                strSelect = strSelect & "	   , CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] " & Environment.NewLine
                strSelect = strSelect & "	   , CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] " & Environment.NewLine
                strSelect = strSelect & "	   , CASE WHEN SH.課税区分  IS NULL THEN 0 ELSE SH.課税区分  END [課税区分] " & Environment.NewLine
                strSelect = strSelect & "	   , CASE WHEN SH.発注業者コード IS NULL THEN 0 ELSE SH.発注業者コード END [食品発注業者コード] " & Environment.NewLine
                strSelect = strSelect & "	   , CASE WHEN HG.業者略称 IS NULL THEN '' ELSE HG.業者略称 END [食品発注業者略称] " & Environment.NewLine

                strSelect = strSelect & "    , CASE WHEN EXISTS( " & Environment.NewLine
                strSelect = strSelect & "                 SELECT AL.アレルギー項目コード FROM M_アレルギー食品 AL " & Environment.NewLine
                strSelect = strSelect & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 " & Environment.NewLine
                strSelect = strSelect & "                 WHERE SH.食品群 = AL.食品群 AND SH.食品コード = AL.食品コード AND SH.食品枝番 = AL.食品枝番) " & Environment.NewLine
                strSelect = strSelect & "         THEN '1' ELSE '0' END [アレルギーフラグ] " & Environment.NewLine
                strSelect = strSelect & "    , CASE WHEN EXISTS( " & Environment.NewLine
                strSelect = strSelect & "                 SELECT AL.アレルギー項目コード " & Environment.NewLine
                strSelect = strSelect & "                 FROM M_複合食品 FS " & Environment.NewLine
                strSelect = strSelect & "                 INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番  " & Environment.NewLine
                strSelect = strSelect & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 " & Environment.NewLine
                strSelect = strSelect & "                 WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番) " & Environment.NewLine
                strSelect = strSelect & "         THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " & Environment.NewLine

                strSelect = strSelect & "	   , CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1], CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2], CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3], CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]" & Environment.NewLine
                strSelect = strSelect & "	   , CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1], CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2], CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3], CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]" & Environment.NewLine
                strSelect = strSelect & "	   , CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1], CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2], CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3], CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]" & Environment.NewLine

                ' 糖尿区分 and 腎臓区分 default to 0 when the food has no master row.
                strSelect = strSelect & "    , CASE WHEN SH.糖尿区分 IS NULL THEN 0 ELSE SH.糖尿区分 END [糖尿区分] " & Environment.NewLine
                strSelect = strSelect & "    , CASE WHEN SH.腎臓区分 IS NULL THEN 0 ELSE SH.腎臓区分 END [腎臓区分] " & Environment.NewLine


                strSelect = strSelect & "    {1} "
                strSelect = strSelect & "FROM {2} KT " & Environment.NewLine

                strSelect = strSelect & "INNER JOIN {3} KR " & Environment.NewLine

                strSelect = strSelect & "ON KR.施設番号 = KT.施設番号 " & Environment.NewLine
                strSelect = strSelect & "    AND KR.時間区分 = KT.時間区分 " & Environment.NewLine
                strSelect = strSelect & "    AND KR.食種区分 = KT.食種区分 " & Environment.NewLine
                strSelect = strSelect & "    AND KR.献立枝番 = KT.献立枝番 " & Environment.NewLine
                strSelect = strSelect & "    AND KR.献立日   = KT.献立日 " & Environment.NewLine

                strSelect = strSelect & "INNER JOIN {4} KS " & Environment.NewLine

                strSelect = strSelect & "ON KS.施設番号 = KR.施設番号 " & Environment.NewLine
                strSelect = strSelect & "    AND KS.時間区分 = KR.時間区分 " & Environment.NewLine
                strSelect = strSelect & "    AND KS.食種区分 = KR.食種区分 " & Environment.NewLine
                strSelect = strSelect & "    AND KS.献立枝番 = KR.献立枝番 " & Environment.NewLine
                strSelect = strSelect & "    AND KS.献立日   = KR.献立日 " & Environment.NewLine
                strSelect = strSelect & "    AND KS.料理番号 = KR.料理番号 " & Environment.NewLine

                strSelect = strSelect & "LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & Environment.NewLine
                strSelect = strSelect & "LEFT JOIN M_食品成分 SS ON  SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番  " & Environment.NewLine

                strSelect = strSelect & "LEFT JOIN M_業者 G ON G.業者コード = KS.発注業者コード " & Environment.NewLine
                strSelect = strSelect & "LEFT JOIN M_業者 HG ON HG.業者コード = SH.発注業者コード " & Environment.NewLine
                strSelect = strSelect & "LEFT JOIN M_切り方 K ON K.切り方コード = KS.切り方コード " & Environment.NewLine
                strSelect = strSelect & "	{0} "
                strSelect = strSelect & "ORDER BY KR.施設番号, KR.時間区分, KR.食種区分, KR.献立枝番, KR.献立日, KR.料理番号, KS.料理内表示番号 , KS.個付番号 " '2012/04/06 個付番号並び順追加 フィーチャーDB統合

                ' ロット番号=0 and the status filter are joined to the condition with AND, so this kind
                ' needs a non-empty condition.
                strWork_where = strWork_where & " AND KS.ロット番号=0 "
                strWork_where = strWork_where & " AND KS.ステータス IN " _
                            & "(" & CInt(clsEnum.e_status_kind.k_status_yotei) _
                            & "," & CInt(clsEnum.e_status_kind.k_status_jisseki) _
                            & ") "

                ' The arguments fill {0} with the condition, {1} with the extra select part, and
                ' {2}, {3} and {4} with the menu, dish and food tables.
                strSelect = String.Format(strSelect, strWork_where, strPrmSelect(0) _
                                                                    , strKon _
                                                                    , strRyou _
                                                                    , strTskh _
                                                                    )

            Case clsEnum.e_data_kind.k_kon2
                strSelect = strSelect & "SELECT KT.* " & Environment.NewLine
                ' Both flags are 1 only when the joined column is exactly 1; no match or NULL
                ' gives 0.
                strSelect = strSelect & "    , CASE WHEN KC.実施フラグ=1 THEN 1 ELSE 0 END [献立実施フラグ]  " & Environment.NewLine
                strSelect = strSelect & "    , CASE WHEN KJ.実績登録フラグ=1 THEN 1 ELSE 0 END [実績登録フラグ] " & Environment.NewLine
                strSelect = strSelect & "FROM T_献立予定 KT " & Environment.NewLine
                strSelect = strSelect & "LEFT JOIN T_献立カレンダー KC " & Environment.NewLine
                strSelect = strSelect & "    ON KT.施設番号 = KC.施設番号 " & Environment.NewLine
                ' The calendar is matched with 時間区分 fixed to 0. For every KT row, the calendar row
                ' with 時間区分 0 and the same facility, 食種区分, 献立枝番 and date supplies 実施フラグ, whatever
                ' KT's own 時間区分 is.
                strSelect = strSelect & "   AND 0 = KC.時間区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.食種区分 = KC.食種区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.献立枝番 = KC.献立枝番 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.献立日 = KC.献立日 " & Environment.NewLine
                strSelect = strSelect & "LEFT JOIN T_献立実績 KJ " & Environment.NewLine
                strSelect = strSelect & "    ON KT.施設番号 = KJ.施設番号 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.時間区分 = KJ.時間区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.食種区分 = KJ.食種区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.献立枝番 = KJ.献立枝番 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.献立日 = KJ.献立日 " & Environment.NewLine
                ' Only the condition is appended, and the query has no ORDER BY.
                strSelect = strSelect & "{0} "
                strSelect = String.Format(strSelect, strWork_where)
            Case clsEnum.e_data_kind.k_kon_kaori2
                strSelect = "SELECT * " & Environment.NewLine
                strSelect = strSelect & "FROM T_献立カレンダー " & Environment.NewLine
                strSelect = strSelect & "{0} " & Environment.NewLine
                strSelect = strSelect & "ORDER BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日 " & Environment.NewLine

                strSelect = String.Format(strSelect, strWork_where)
            Case clsEnum.e_data_kind.k_kon_kakutei
                'T_献立実績を外部結合したものを使用している
                'T_献立実績が存在しない場合は「料理数」をT_献立予定から取得する
                'フィーチャーDB統合 T_献立カレンダー統合
                strSelect = "SELECT KC.施設番号, KC.時間区分, KC.食種区分, KC.献立枝番, KC.献立日 " & Environment.NewLine
                ' When a matching 実績 row exists (KJ.時間区分 is not NULL), 料理数 comes from it;
                ' otherwise it comes from 予定. 実績登録フラグ follows the same test.
                strSelect = strSelect & " , CASE WHEN KJ.時間区分 IS NULL THEN KT.料理数 ELSE KJ.料理数 END [料理数] " & Environment.NewLine
                strSelect = strSelect & " , CASE WHEN KJ.時間区分 IS NULL THEN 0 ELSE 1 END [実績登録フラグ] " & Environment.NewLine
                strSelect = strSelect & " , KC.実施フラグ [献立実施フラグ] " & Environment.NewLine
                ' The comma join of T_献立カレンダー with M_時間区分 pairs each calendar row with every time
                ' class, and 時間区分 is taken from M_時間区分. For example, one calendar row and three
                ' time classes give three KC rows. The condition is applied inside this subquery.
                strSelect = strSelect & "FROM (SELECT KCW.施設番号, TM.時間区分, KCW.食種区分, KCW.献立枝番, KCW.献立日 , KCW.実施フラグ " & Environment.NewLine
                strSelect = strSelect & "      FROM T_献立カレンダー KCW , M_時間区分 TM " & Environment.NewLine
                strSelect = strSelect & "      {0}) KC " & Environment.NewLine
                'フィーチャーDB統合
                strSelect = strSelect & "LEFT JOIN T_献立予定 KT " & Environment.NewLine
                strSelect = strSelect & "    ON KT.施設番号 = KC.施設番号 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.時間区分 = KC.時間区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.食種区分 = KC.食種区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.献立枝番 = KC.献立枝番 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.献立日 = KC.献立日 " & Environment.NewLine
                strSelect = strSelect & "LEFT JOIN T_献立実績 KJ " & Environment.NewLine
                strSelect = strSelect & "    ON KJ.施設番号 = KC.施設番号 " & Environment.NewLine
                strSelect = strSelect & "   AND KJ.時間区分 = KC.時間区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KJ.食種区分 = KC.食種区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KJ.献立枝番 = KC.献立枝番 " & Environment.NewLine
                strSelect = strSelect & "   AND KJ.献立日 = KC.献立日 " & Environment.NewLine
                '予定と実績をすべて持ってこないよう、実績・予定どちらも存在しない場合は除外
                '2012/2/29 実績は削除されているが料理数が変化している表示されないことの対応
                strSelect = strSelect & "WHERE NOT (KT.施設番号 IS NULL AND KJ.施設番号 IS NULL) "
                'フィーチャーDB統合
                strWork_where = strWork_where.Replace("KT.", "KCW.")
                ' The condition is written against KT but runs inside the KC subquery, so KT. is
                ' renamed to KCW. before it is inserted.
                strSelect = String.Format(strSelect, strWork_where)
            Case clsEnum.e_data_kind.k_kon_kaori_ryouri2
                strSelect = "SELECT KR.* " & Environment.NewLine
                strSelect = strSelect & " , CASE WHEN SY.食種略称 IS NULL THEN '' ELSE SY.食種略称 END [食種略称]" & Environment.NewLine
                strSelect = strSelect & " , CASE WHEN TM.時間区分略称 IS NULL THEN '' ELSE TM.時間区分略称 END [時間区分略称]" & Environment.NewLine
                ' Values 0 to 4 map to labels, and other values give NULL, as in k_kon_tsk.
                strSelect = strSelect & " , CASE KR.献立枝番 WHEN 0 THEN '基' WHEN 1 THEN '１' WHEN 2 THEN '２' WHEN 3 THEN '３' WHEN 4 THEN '４' END [選択メニュー]" & Environment.NewLine
                strSelect = strSelect & " FROM {0} KR " & Environment.NewLine
                strSelect = strSelect & " LEFT JOIN M_時間区分 TM ON KR.時間区分=TM.時間区分 " & Environment.NewLine
                strSelect = strSelect & " LEFT JOIN M_食種 SY ON KR.食種区分=SY.食種区分 " & Environment.NewLine
                strSelect = strSelect & " {1} " & Environment.NewLine
                ' Unlike k_kon_kaori_ryouri, this ordering puts 献立日 before 時間区分.
                strSelect = strSelect & " ORDER BY KR.施設番号"
                strSelect = strSelect & "        , KR.献立日"
                strSelect = strSelect & "        , KR.時間区分"
                strSelect = strSelect & "        , KR.食種区分"
                strSelect = strSelect & "        , KR.献立枝番"
                strSelect = strSelect & "        , KR.料理番号"

                '2011/09/08 料理選択メニュー追加 献立枝番名にしてあったのを直した!
                strSelect = String.Format(strSelect, strPrmTblNm(0), strWork_where)
            Case clsEnum.e_data_kind.k_kon_kaori_reg
                strSelect = "SELECT KC.施設番号, KC.時間区分, KC.食種区分, KC.献立枝番, KC.献立日 " & Environment.NewLine
                ' The calendar is expanded to every time class as in k_kon_kakutei. 献立登録フラグ is 1
                ' when a row exists in the table named by flag element 0 for that key and time
                ' class; otherwise it is 0.
                strSelect = strSelect & " , CASE WHEN KT.時間区分 IS NULL THEN 0 ELSE 1 END [献立登録フラグ] " & Environment.NewLine
                strSelect = strSelect & " , CASE WHEN KC.実施フラグ=1 THEN 1 ELSE 0 END [献立実施フラグ]  " & Environment.NewLine
                strSelect = strSelect & "FROM (SELECT KCW.施設番号, TM.時間区分, KCW.食種区分, KCW.献立枝番, KCW.献立日 , KCW.実施フラグ " & Environment.NewLine
                strSelect = strSelect & "      FROM T_献立カレンダー KCW , M_時間区分 TM " & Environment.NewLine
                strSelect = strSelect & "      {0}) KC " & Environment.NewLine
                'フィーチャーDB統合
                strSelect = strSelect & "LEFT JOIN [{1}] KT " & Environment.NewLine
                strSelect = strSelect & "    ON KT.施設番号 = KC.施設番号 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.時間区分 = KC.時間区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.食種区分 = KC.食種区分 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.献立枝番 = KC.献立枝番 " & Environment.NewLine
                strSelect = strSelect & "   AND KT.献立日 = KC.献立日 " & Environment.NewLine
                'フィーチャーDB統合
                strWork_where = strWork_where.Replace("T_献立カレンダー.", "KCW.")
                'フィーチャーDB統合
                strSelect = String.Format(strSelect, strWork_where, strPrmFlg(0))
        End Select

        ' A kind with no case here leaves strSelect at its empty initial value.
        Return strSelect
    End Function

End Class
