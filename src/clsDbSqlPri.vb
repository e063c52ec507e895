Partial Public Class clsDbSqlPri

    ''' <summary>
    ''' Builds the SQL statement for one data kind. Select, where, table prefix and flags each
    ''' arrive as tab-separated field lists whose meaning depends on the kind, and the statement's
    ''' grouping and sort order depend on the product edition.
    ''' </summary>
    Public Function fncGetSqlString(ByVal emGyoumuKind As clsEnum.e_data_kind _
                                  , Optional ByVal prm_strSelect As String = "" _
                                  , Optional ByVal prm_strWhere As String = "" _
                                  , Optional ByVal prm_strTblNm As String = "" _
                                  , Optional ByVal prm_strFlg As String = "") As String

        ' strRet is the only value the function returns. Each branch overwrites it completely, and
        ' the recursive print kinds replace it with the result of the nested call. When no Case
        ' matches outside the sisetsu edition it stays an empty string, so a caller can receive ""
        ' rather than a statement and has to be ready for that.
        Dim strRet As String = ""
        ' strSelectr, strFromr and strWhejor hold the split select, table-prefix and where fields.
        ' Most branches read only index 0. A few give later indices their own meaning, such as the
        ' second where field of Jissi_sisyoku, the five fields of p_Print118, or the fields
        ' p_Print136 joins with AND, and they read those fields raw instead of through
        ' strpub_Where.
        Dim strSelectr() As String
        Dim strFromr() As String
        Dim strWhejor() As String
        Dim strpub_Where As String = "" '共通のWhere句
        ' strArrFlg carries the flag fields, and each branch gives them its own meaning. Depending
        ' on the kind, a field can be a food-composition group code, a sort option such as
        ' "order:個付内容量", a 反映年月日 column number, a pack number, resident-class numbers, a
        ' tax-related switch or a ready-made SQL fragment. Before changing a caller's flags, read
        ' the branch for that kind.
        Dim strArrFlg() As String

        ' Every parameter is a tab-separated list. Splitting an empty string still yields one
        ' empty element, so index 0 always exists. Higher indices exist only when the caller sent
        ' that many tabs, so reads of strArrFlg(1) or strWhejor(1) need the caller to supply them.
        strSelectr = prm_strSelect.Split(CChar(vbTab))
        strWhejor = prm_strWhere.Split(CChar(vbTab))
        ' The first table field is the text pasted directly in front of the menu table names in
        ' branches that have a prefix slot ({2} in most, {3} in Jissi_sisyoku). An empty field
        ' gives the plain table names. A non-empty one makes the same statement read a prefixed
        ' set of tables, while the master tables and T_献立メモ keep their plain names.
        strFromr = prm_strTblNm.Split(CChar(vbTab))
        strArrFlg = prm_strFlg.Split(CChar(vbTab))

        ' Only the first where field becomes the common WHERE clause. When it is empty, no WHERE
        ' is emitted, yet several branches append " AND ..." to this text. Those kinds need a
        ' non-empty first where field, or the statement starts with AND.
        strpub_Where = If(strWhejor(0).Length > 0, "WHERE " + strWhejor(0) + Environment.NewLine, "")

        ' Longer table names must be replaced before the names they start with. If "T_献立基本" ran
        ' first, "T_献立基本料理" would become "KBT料理" and the KBR alias would never match.
        strpub_Where = strpub_Where.Replace("T_献立基本料理", "KBR")
        strpub_Where = strpub_Where.Replace("T_献立基本食品", "KBS")
        strpub_Where = strpub_Where.Replace("T_献立基本", "KBT")

        ' The plan names follow the same longest-first rule as the base names. The dish and food
        ' tables are rewritten before the bare header name T_献立予定, because that name is a prefix
        ' of both. If the order were swapped, "T_献立予定料理" would become "KT料理" and never reach the
        ' KR alias.
        strpub_Where = strpub_Where.Replace("T_献立予定料理", "KR")
        strpub_Where = strpub_Where.Replace("T_献立予定食品", "KS")
        strpub_Where = strpub_Where.Replace("T_献立予定", "KT")
        ' T_食数予定 gets its own alias, SY, which is the alias the p_Print104_yti branch gives the
        ' planned meal-count table. This replacement runs for every kind. A where for another kind
        ' that names T_食数予定 is therefore rewritten to SY as well, and that statement has to define
        ' SY itself.
        strpub_Where = strpub_Where.Replace("T_食数予定", "SY")

        ' Plan and actual tables map to the same KR, KS and KT aliases, because each query reads
        ' only one of the two sets. Callers can write conditions with full table names for either
        ' set.
        strpub_Where = strpub_Where.Replace("T_献立実績料理", "KR")
        strpub_Where = strpub_Where.Replace("T_献立実績食品", "KS")
        strpub_Where = strpub_Where.Replace("T_献立実績", "KT")
        ' T_食数実績 becomes SJ, the alias p_Print104_jsk uses for the actual meal-count table. Plan
        ' and actual menu tables share the KR, KS and KT aliases, but the two meal-count tables
        ' keep separate aliases. A where therefore has to name the meal-count table that matches
        ' the kind being built.
        strpub_Where = strpub_Where.Replace("T_食数実績", "SJ")

        ' Every select field gets the alias rewrite, but most branches read only the first.
        If prm_strSelect <> "" Then
            ' Only the menu table names are rewritten in select text. The meal-count names SY and
            ' SJ are rewritten in the where alone. When prm_strSelect is empty the loop is
            ' skipped, and strSelectr keeps the single empty element that Split produced. Branches
            ' that paste {0} then insert nothing.
            For icnt As Integer = 0 To UBound(strSelectr)
                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立基本料理", "KBR")
                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立基本食品", "KBS")
                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立基本", "KBT")

                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立予定料理", "KR")
                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立予定食品", "KS")
                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立予定", "KT")

                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立実績料理", "KR")
                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立実績食品", "KS")
                strSelectr(icnt) = strSelectr(icnt).Replace("T_献立実績", "KT")

            Next
        End If

        ' Each branch fills its own placeholders with String.Format, and the numbering differs
        ' between branches. Usually {0} is select text, {1} the where and {2} a table prefix, but
        ' several branches shift these. Check the Format call at the end of a branch before adding
        ' a placeholder to it.
        Select Case emGyoumuKind

            ' Both print kinds hand off to another kind instead of building SQL here. The
            ' recursive call starts again from the original parameters. The split arrays and the
            ' common where already computed for this call are discarded and rebuilt inside the
            ' nested call for the target kind.
            Case clsEnum.e_data_kind.p_Print2_yti, clsEnum.e_data_kind.p_Print3_jsk
                '帳票 p_Print2_yti:Plan_Syokuzi p_Print3_jsk:Jissi_sisyokuと同じSQL。Whereは共通名(T_献立食品/T_献立料理)でも来るので予定/実績の名前にする
                Dim strKbn As String = If(emGyoumuKind = clsEnum.e_data_kind.p_Print2_yti, "予定", "実績")
                ' Only the where text is adjusted before the recursion. The generic names T_献立食品
                ' and T_献立料理 become the plan or actual names chosen by strKbn, and the nested call
                ' maps those to KS and KR. For example, "T_献立食品.食品群 = 3" under p_Print2_yti
                ' becomes "T_献立予定食品.食品群 = 3" and finally "KS.食品群 = 3". Select, table prefix and
                ' flags are passed through unchanged.
                strRet = fncGetSqlString(If(emGyoumuKind = clsEnum.e_data_kind.p_Print2_yti, clsEnum.e_data_kind.Plan_Syokuzi, clsEnum.e_data_kind.Jissi_sisyoku), prm_strSelect, _
                                         prm_strWhere.Replace("T_献立食品", "T_献立" & strKbn & "食品").Replace("T_献立料理", "T_献立" & strKbn & "料理"), prm_strTblNm, prm_strFlg)

            Case clsEnum.e_data_kind.Plan_Syokuzi
                ' strInnerT stays empty outside the sisetsu edition. {3} in the template below
                ' then collapses to nothing, and no M_食品構成割当 join appears in the statement. That
                ' is why the SKW column has to stay under the same edition check.
                Dim strInnerT As String = ""
                'インナージョイン句　択一指定
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' In the sisetsu edition the first flag field is the food-composition group
                    ' code for the M_食品構成割当 join, defaulting to 1 when empty or when it holds
                    ' the sort option. The same field is
                    ' compared with "order:個付内容量" when the ORDER BY is built below, so both uses
                    ' share one field.
                    Dim strFlgc As String = IIf(strArrFlg(0) <> "" AndAlso strArrFlg(0) <> "order:個付内容量", strArrFlg(0), "1")
                    ' The group assignment is a LEFT JOIN. A food with no M_食品構成割当 row for the
                    ' chosen group is still returned, and its 食品構成コード column shows -1 through the
                    ' CASE further down rather than dropping out of the result.
                    strInnerT = " LEFT JOIN M_食品構成割当 SKW " + Environment.NewLine
                    strInnerT += "       ON KS.食品群 = SKW.食品群" + Environment.NewLine
                    strInnerT += "       AND KS.食品コード = SKW.食品コード" + Environment.NewLine
                    strInnerT += "       AND KS.食品枝番 = SKW.食品枝番" + Environment.NewLine
                    strInnerT += "       AND SKW.食品構成グループコード = {0}" + Environment.NewLine
                    ' strFlgc is placed into the join as raw SQL text, not as a parameter. With an
                    ' empty first flag field, or with the sort option in it, the join compares
                    ' against group 1. With "5" it compares against group 5. Text that is not a
                    ' number reaches the database unchanged.
                    strInnerT = String.Format(strInnerT, strFlgc)
                End If
                ' The column list is fixed and the template contains no {0}, so this kind ignores
                ' the first select field. Several aliases below (単価, 残食率, 一人分量, 使用量) match those
                ' of Jissi_Syokuzi. The plan and actual food queries therefore return result sets
                ' with many shared column names.
                strRet = "SELECT KT.施設番号 " + Environment.NewLine
                strRet += ", KT.時間区分 " + Environment.NewLine
                strRet += ", KT.食種区分 " + Environment.NewLine
                strRet += ", KT.献立枝番 " + Environment.NewLine
                strRet += ", KT.献立日 " + Environment.NewLine
                ' The KT and KMT columns repeat on every food row of the same header. The
                ' statement returns one row per food row, so header values such as 料理数 and 行事メモ
                ' appear as many times as that header has foods.
                strRet += ", KT.料理数 " + Environment.NewLine
                strRet += ", KMT.行事メモ " + Environment.NewLine
                strRet += ", KR.料理番号" + Environment.NewLine
                strRet += ", KR.料理名 " + Environment.NewLine
                strRet += ", KR.料理名かな " + Environment.NewLine
                strRet += ", KR.調理形態大分類 " + Environment.NewLine
                strRet += ", KR.調理指示" + Environment.NewLine
                ' The plan query supplies a constant 0 where Jissi_Syokuzi reads KR.残食率, so both
                ' result sets carry a 残食率 column.
                strRet += ", 0 [残食率] " + Environment.NewLine
                ' 明細数 comes from the dish row and is selected in the plan and base food queries.
                ' Jissi_Syokuzi does not select it, so a reader of the actual result cannot rely
                ' on this column.
                strRet += ", KR.明細数" + Environment.NewLine
                ' 料理内表示番号 is selected here and also used as a sort key. Inside each dish, the food
                ' rows therefore arrive in their display order before the pack number or
                ' pack-content keys break ties.
                strRet += ", KS.料理内表示番号" + Environment.NewLine
                strRet += ", KS.連番 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.個付番号 " + Environment.NewLine
                strRet += ", KS.個付内容量 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.熱損耗フラグ " + Environment.NewLine
                strRet += ", KS.一人分量単位 " + Environment.NewLine
                ' Only the first numbered quantity is read, and it is returned under the name
                ' without the digit. 一人分量1 appears as 一人分量, and 一人分量g1 as 一人分量g.
                strRet += ", KS.一人分量1 [一人分量] " + Environment.NewLine
                strRet += ", KS.一人分量g1 [一人分量g] " + Environment.NewLine
                strRet += ", KS.使用量単位 " + Environment.NewLine
                ' 使用量1 is likewise returned as 使用量. The further numbered usage columns that
                ' p_Print103 and p_Print116 read are not part of this query.
                strRet += ", KS.使用量1 [使用量] " + Environment.NewLine
                ' In the plan query the unit price is the usage price. Jissi_Syokuzi fills the
                ' same 単価 name from 納品単価, so either result set carries its price under 単価.
                strRet += ", KS.使用量単価 [単価] " + Environment.NewLine
                ' 個付食品区分 is 1 for a pack item's base row (個付番号 0), 2 for its numbered variants,
                ' and 0 for ordinary foods.
                strRet += ", CASE WHEN KS.個付フラグ = 1 AND KS.個付番号 = 0 THEN 1 " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 AND KS.個付番号 <> 0 THEN 2 " + Environment.NewLine
                strRet += "  ELSE 0 END [個付食品区分] " + Environment.NewLine
                ' A meal type without a master row gives '' rather than NULL. The other name
                ' columns below follow the same CASE pattern, so these text columns never carry
                ' NULL from a missing master row.
                strRet += ", CASE WHEN SKS.食種名 IS NULL THEN '' ELSE SKS.食種名 END [食種名]" + Environment.NewLine

                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' Only the selected time-class columns depend on the edition. The M_時間区分 join
                    ' under the alias JKN is emitted in every edition, so a JKN column added
                    ' outside this check would still be valid SQL.
                    strRet += ", CASE WHEN JKN.時間区分名正式 IS NULL THEN '' ELSE JKN.時間区分名正式 END [時間区分名正式]" + Environment.NewLine
                    strRet += ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" + Environment.NewLine
                End If

                ' The supplier abbreviation is looked up through the order supplier code, 発注業者コード.
                ' A food without an order supplier, or with a code missing from M_業者, gives ''.
                strRet += ", CASE WHEN GYO.業者略称 IS NULL THEN '' ELSE GYO.業者略称 END [業者略称]" + Environment.NewLine
                strRet += ", CASE WHEN KM.切り方名 IS NULL THEN '' ELSE KM.切り方名 END [切り方名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.呼び名 IS NULL THEN '' ELSE SM.呼び名 END [呼び名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.献立表用食品名 IS NULL THEN '' ELSE SM.献立表用食品名 END [献立表用食品名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.ひらがな IS NULL THEN '' ELSE SM.ひらがな END [ひらがな]" + Environment.NewLine
                strRet += ", CASE WHEN SM.課税区分 IS NULL THEN '' ELSE SM.課税区分 END [課税区分]" + Environment.NewLine
                ' When the food master row is missing, the tax-rate class defaults to 0 and the
                ' tax class defaults to ''. The two columns use defaults of different types.
                strRet += ", CASE WHEN SM.消費税率区分 IS NULL THEN 0 ELSE SM.消費税率区分 END [消費税率区分]" + Environment.NewLine
                ' SKW exists only when the sisetsu join above was added into {3}, so the SKW
                ' column must stay inside the same edition check. The other editions read the
                ' composition code from M_食品 instead.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += ", CASE WHEN SKW.食品構成コード IS NULL THEN -1 ELSE SKW.食品構成コード END [食品構成コード]" + Environment.NewLine
                Else
                    strRet += ", CASE WHEN SM.食品構成コード IS NULL THEN -1 ELSE SM.食品構成コード END [食品構成コード]" + Environment.NewLine
                End If
                ' A missing payment class is reported as -1, like the composition code. A missing
                ' master row therefore shows the same sentinel in both code columns.
                strRet += ", CASE WHEN SM.支払分類コード IS NULL THEN -1 ELSE SM.支払分類コード END [支払分類コード]" + Environment.NewLine
                ' A missing 戻し率 defaults to 1, so a factor applied from this column leaves the
                ' quantity unchanged.
                strRet += ", CASE WHEN SM.戻し率 IS NULL THEN 1 ELSE SM.戻し率 END [戻し率]" + Environment.NewLine
                ' The column name begins with a digit, so it has to be bracketed both where it is
                ' read and where it is aliased.
                strRet += ", CASE WHEN SM.[6つの基礎食品] IS NULL THEN 0 ELSE SM.[6つの基礎食品] END [6つの基礎食品]" + Environment.NewLine
                ' For ordinary foods the unit code 1–4 picks the matching 単位1–4 of M_食品. Pack
                ' foods take the name from M_個付単位 via the per-person unit code. Any other code, or
                ' a missing master row, gives an empty name.
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [一人分量単位名] " + Environment.NewLine

                ' The usage unit name follows the same 1–4 mapping, keyed on 使用量単位. Pack rows
                ' still read KZT, which is joined on 一人分量単位. The usage unit name of a pack food is
                ' therefore its per-person pack unit, whatever 使用量単位 holds.
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [使用量単位名] " + Environment.NewLine

                ' -1 marks pack foods and unit codes outside 1–4, while 0 means the chosen
                ' conversion is missing in M_食品. Code reading this column can tell those two cases
                ' apart.
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE -1 END [一人分量換算] " + Environment.NewLine

                ' The usage conversion follows the same -1 and 0 rule as 一人分量換算, keyed on 使用量単位.
                ' -1 means a pack food or a code outside 1–4, and 0 means the selected conversion
                ' is missing in M_食品.
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE -1 END [使用量換算] " + Environment.NewLine

                ' 複合食品存在フラグ is '1' when M_複合食品 has any row for this food key, and '0' otherwise.
                ' Like the allergy flags that follow, it is the text '1' or '0', not a number.
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT FS.食品群 FROM M_複合食品 FS " + Environment.NewLine
                strRet += "     WHERE  KS.食品群 = FS.食品群 AND KS.食品コード = FS.食品コード AND KS.食品枝番 = FS.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [複合食品存在フラグ] " + Environment.NewLine

                ' Only allergy items whose 表示フラグ is 1 raise the flag. An allergen linked only to
                ' hidden items leaves it '0'.
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE KS.食品群 = MA.食品群 AND KS.食品コード = MA.食品コード AND KS.食品枝番 = MA.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine

                ' This checks the constituents of a composite food rather than the food itself, so
                ' a composite can show '0' here while 複合食品存在フラグ is '1'.
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_複合食品 FS " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー食品 MA ON MA.食品群=FS.構成食品群 AND MA.食品コード=FS.構成食品コード AND MA.食品枝番=FS.構成食品枝番 " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE  KS.食品群 = FS.食品群 AND KS.食品コード = FS.食品コード AND KS.食品枝番 = FS.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " + Environment.NewLine

                ' These columns come from the KS2 row with the same 連番 but the base grade's pack
                ' number. Every row of an item therefore carries the figures of that one reference
                ' pack, and rows without a match carry 0.
                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.一人分量1 IS NULL THEN 0 ELSE KS2.一人分量1 END [個付一人分量]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.使用量単価 IS NULL THEN 0 ELSE KS2.使用量単価 END [個付単価]" + Environment.NewLine

                ' The order fields are returned raw. 一括合算 then decides, in the column built below,
                ' which quantity is the one to display.
                strRet += ", KS.一括合算 [一括合算] " + Environment.NewLine
                ' 発注量単位 holds codes 1–8 for ordinary foods, resolved to a unit or lot-unit name
                ' further down. For pack foods it is looked up in M_個付単位 through KZT2.
                strRet += ", KS.発注量単位 [発注量単位] " + Environment.NewLine
                strRet += ", KS.発注量 [発注量] " + Environment.NewLine
                strRet += ", KS.編集発注量 [編集発注量]" + Environment.NewLine
                strRet += ", KS.発注業者コード [発注業者コード] " + Environment.NewLine

                ' Which quantity to display depends on 一括合算: 0 shows the computed order quantity,
                ' 1 or 2 the edited quantity, and any other value an empty string.
                strRet += ", CASE WHEN KS.一括合算 = 0 THEN KS.発注量 " + Environment.NewLine
                strRet += "       WHEN KS.一括合算 = 1 THEN KS.編集発注量 " + Environment.NewLine
                strRet += "       WHEN KS.一括合算 = 2 THEN KS.編集発注量 " + Environment.NewLine
                strRet += "       ELSE '' END [発注量＿表示用] " + Environment.NewLine

                ' For ordering, codes 5–8 select the lot units ロット単位1–4 rather than 単位1–4. Pack
                ' foods look up the name through KZT2, which is joined on 発注量単位 rather than on the
                ' per-person unit.
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END) " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END) " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END) " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END) " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 5 THEN (CASE WHEN SM.ロット単位1 IS NULL THEN '' ELSE SM.ロット単位1 END) " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 6 THEN (CASE WHEN SM.ロット単位2 IS NULL THEN '' ELSE SM.ロット単位2 END) " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 7 THEN (CASE WHEN SM.ロット単位3 IS NULL THEN '' ELSE SM.ロット単位3 END) " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 8 THEN (CASE WHEN SM.ロット単位4 IS NULL THEN '' ELSE SM.ロット単位4 END) " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT2.個付単位名 IS NULL THEN '' ELSE KZT2.個付単位名 END) " + Environment.NewLine
                strRet += "       ELSE '' END [発注量単位名] " + Environment.NewLine

                ' {2} is placed directly in front of the plan table names, and an empty prefix
                ' gives the plain names. The memo and the M_ master tables below never receive the
                ' prefix.
                strRet += " FROM {2}T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立予定 KT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                ' The header and dish joins are both INNER. A food row whose header or dish row is
                ' missing is dropped entirely, not returned with NULL header or dish columns.
                strRet += " INNER JOIN {2}T_献立予定料理 KR " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                ' The memo join has no table prefix and no status filter, so it always reads the
                ' unprefixed T_献立メモ.
                strRet += " LEFT JOIN T_献立メモ KMT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KMT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KMT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KMT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KMT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KMT.献立日" + Environment.NewLine

                ' The food master is a LEFT JOIN. A food code missing from M_食品 still yields a
                ' row, and the master-derived columns fall back to the defaults of their CASE
                ' expressions.
                strRet += " LEFT JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                ' {3} comes right after the M_食品 join and before the other masters. The sisetsu
                ' join it carries refers only to KS and SKW, so its place among the LEFT JOINs
                ' does not change which rows are returned.
                strRet += "{3}"
                ' Meal type and time class names are resolved from the dish row's keys. Because of
                ' the INNER JOIN condition, KR carries the same key values as KS.
                strRet += " LEFT JOIN M_食種 SKS " + Environment.NewLine
                strRet += "       ON KR.食種区分 = SKS.食種区分" + Environment.NewLine
                strRet += " LEFT JOIN M_時間区分 JKN " + Environment.NewLine
                strRet += "       ON KR.時間区分 = JKN.時間区分" + Environment.NewLine
                strRet += " LEFT JOIN M_業者 GYO " + Environment.NewLine
                strRet += "       ON KS.発注業者コード = GYO.業者コード" + Environment.NewLine
                strRet += " LEFT JOIN M_切り方 KM " + Environment.NewLine
                strRet += "       ON KS.切り方コード = KM.切り方コード" + Environment.NewLine
                ' M_個付単位 is joined twice. KZT, joined on the per-person unit, feeds both 一人分量単位名
                ' and 使用量単位名 for pack foods. KZT2, joined on the order unit, feeds only 発注量単位名.
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.一人分量単位 = KZT.個付単位コード" + Environment.NewLine
                strRet += " LEFT JOIN M_個付単位 KZT2 " + Environment.NewLine
                strRet += "       ON KS.発注量単位 = KZT2.個付単位コード" + Environment.NewLine
                ' MS and GC are used only to find the reference pack number for KS2. No column of
                ' either is selected.
                strRet += " LEFT JOIN M_施設 MS " + Environment.NewLine
                strRet += "       ON MS.施設番号=KS.施設番号 " + Environment.NewLine
                ' GC is the class-1 row of the facility's base grade (M_施設.基準学年), and its 個付番号
                ' selects which pack row KS2 reads. If the facility or that class row is missing,
                ' GC is NULL and KS2 never matches, so the 個付 columns fall back to 0.
                strRet += " LEFT JOIN M_学年クラス GC " + Environment.NewLine
                strRet += "       ON GC.施設番号=MS.施設番号 " + Environment.NewLine
                strRet += "       AND GC.学年番号 = MS.基準学年 " + Environment.NewLine
                strRet += "       AND GC.クラス番号=1 " + Environment.NewLine 'クラス１
                ' KS2 reads the same prefixed plan food table as KS. The reference pack row
                ' therefore always comes from the same set of tables as the row it describes.
                strRet += " LEFT JOIN {2}T_献立予定食品 KS2 " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KS2.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KS2.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KS2.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KS2.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KS2.献立日" + Environment.NewLine
                strRet += "       AND KS.連番 = KS2.連番" + Environment.NewLine
                strRet += "       AND KS2.個付番号= GC.個付番号" + Environment.NewLine '個付番号１を指定
                ' The common where comes after every join, so it may refer to any alias in this
                ' query: KS, KT, KR, KMT, SM, SKS, JKN, GYO, GC, KS2 and, in sisetsu, SKW.
                strRet += " {1} "

                ' The sisetsu edition sorts by date right after the facility and puts the time
                ' class last. The other editions sort by time class first and date last. The same
                ' split recurs in most branches below.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KS.食種区分" + Environment.NewLine
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.時間区分" + Environment.NewLine
                    strRet += "        , KR.料理番号 " + Environment.NewLine
                    strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                    ' "order:個付内容量" sorts the rows of one display slot by pack content and then
                    ' per-person amount instead of by pack number. Only the sisetsu default adds
                    ' ロット番号 as the final key.
                    If strArrFlg(0) = "order:個付内容量" Then
                        strRet += "        , KS.個付内容量" + Environment.NewLine
                        strRet += "        , KS.一人分量1" + Environment.NewLine
                    Else
                        strRet += "        , KS.個付番号" + Environment.NewLine
                        strRet += "        , KS.ロット番号" + Environment.NewLine
                    End If
                Else
                    strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                    strRet += "        , KS.時間区分" + Environment.NewLine
                    strRet += "        , KS.食種区分" + Environment.NewLine
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KR.料理番号 " + Environment.NewLine
                    strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                    If strArrFlg(0) = "order:個付内容量" Then
                        strRet += "        , KS.個付内容量" + Environment.NewLine
                        strRet += "        , KS.一人分量1" + Environment.NewLine
                    Else
                        strRet += "        , KS.個付番号" + Environment.NewLine
                    End If
                End If

                '作成区分　1.仮 2.確定
                strpub_Where += String.Format(" AND KS.ステータス IN ({0},{1}) ", Integer.Parse(clsEnum.e_Sakusei_kbn.wait), Integer.Parse(clsEnum.e_Sakusei_kbn.decision))

                ' {1} receives the common where with the status filter appended, {2} the table
                ' prefix and {3} the sisetsu-only join. This template contains no {0}.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strFromr(0), strInnerT)

            Case clsEnum.e_data_kind.Jissi_Syokuzi, clsEnum.e_data_kind.p_Print2_jsk
                Dim strInnerT As String = ""
                'インナージョイン句　択一指定
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' In the actual query, any non-empty first flag field is used as the group
                    ' code. The ORDER BY below never reads the flag, so there is no sort option to
                    ' exclude here.
                    Dim strFlgc As String = IIf(strArrFlg(0) <> "", strArrFlg(0), "1")
                    strInnerT = " LEFT JOIN M_食品構成割当 SKW " + Environment.NewLine
                    strInnerT += "       ON KS.食品群 = SKW.食品群" + Environment.NewLine
                    strInnerT += "       AND KS.食品コード = SKW.食品コード" + Environment.NewLine
                    strInnerT += "       AND KS.食品枝番 = SKW.食品枝番" + Environment.NewLine
                    strInnerT += "       AND SKW.食品構成グループコード = {0}" + Environment.NewLine
                    strInnerT = String.Format(strInnerT, strFlgc)
                End If

                strRet = "SELECT KT.施設番号 " + Environment.NewLine
                strRet += ", KT.時間区分 " + Environment.NewLine
                strRet += ", KT.食種区分 " + Environment.NewLine
                strRet += ", KT.献立枝番 " + Environment.NewLine
                strRet += ", KT.献立日 " + Environment.NewLine
                strRet += ", KT.料理数 " + Environment.NewLine
                strRet += ", KMT.行事メモ " + Environment.NewLine
                strRet += ", KR.料理番号" + Environment.NewLine
                strRet += ", KR.料理名 " + Environment.NewLine
                strRet += ", KR.料理名かな " + Environment.NewLine
                strRet += ", KR.調理形態大分類 " + Environment.NewLine
                strRet += ", KR.調理指示" + Environment.NewLine
                ' The actual dish row has a real 残食率 column. The plan query fills a column of the
                ' same name with the constant 0.
                strRet += ", KR.残食率" + Environment.NewLine

                ' 料理内表示番号 is not selected in this query, yet the ORDER BY still sorts by it. Code
                ' reading this result sees the display order only through the row order.
                strRet += ", KS.連番 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.個付番号 " + Environment.NewLine
                strRet += ", KS.個付内容量 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.熱損耗フラグ " + Environment.NewLine
                strRet += ", KS.一人分量単位 " + Environment.NewLine
                strRet += ", KS.一人分量1 [一人分量] " + Environment.NewLine
                strRet += ", KS.一人分量g1 [一人分量g] " + Environment.NewLine
                strRet += ", KS.使用量単位 " + Environment.NewLine
                strRet += ", KS.使用量1 [使用量] " + Environment.NewLine

                strRet += ", CASE WHEN KS.個付フラグ = 1 AND KS.個付番号 = 0 THEN 1 " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 AND KS.個付番号 <> 0 THEN 2 " + Environment.NewLine
                strRet += "  ELSE 0 END [個付食品区分] " + Environment.NewLine

                ' In the actual query 単価 is the delivered unit price, and 納品量 and 納品量単位 follow it.
                ' The plan query has the order columns at this point instead.
                strRet += ", KS.納品単価 [単価] " + Environment.NewLine
                strRet += ", KS.納品量 " + Environment.NewLine
                strRet += ", KS.納品量単位 " + Environment.NewLine

                strRet += ", CASE WHEN SKS.食種名 IS NULL THEN '' ELSE SKS.食種名 END [食種名]" + Environment.NewLine

                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += ", CASE WHEN JKN.時間区分名正式 IS NULL THEN '' ELSE JKN.時間区分名正式 END [時間区分名正式]" + Environment.NewLine
                    strRet += ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" + Environment.NewLine
                End If

                strRet += ", CASE WHEN GYO.業者略称 IS NULL THEN '' ELSE GYO.業者略称 END [業者略称]" + Environment.NewLine
                strRet += ", CASE WHEN KM.切り方名 IS NULL THEN '' ELSE KM.切り方名 END [切り方名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.呼び名 IS NULL THEN '' ELSE SM.呼び名 END [呼び名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.献立表用食品名 IS NULL THEN '' ELSE SM.献立表用食品名 END [献立表用食品名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.課税区分 IS NULL THEN '' ELSE SM.課税区分 END [課税区分]" + Environment.NewLine
                strRet += ", CASE WHEN SM.消費税率区分 IS NULL THEN 0 ELSE SM.消費税率区分 END [消費税率区分]" + Environment.NewLine
                ' 保存食日誌フラグ is selected only in the actual food query. A missing master row gives
                ' 0.
                strRet += ", CASE WHEN SM.保存食日誌フラグ IS NULL THEN 0 ELSE SM.保存食日誌フラグ END [保存食日誌フラグ]" + Environment.NewLine
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += ", CASE WHEN SKW.食品構成コード IS NULL THEN -1 ELSE SKW.食品構成コード END [食品構成コード]" + Environment.NewLine
                Else
                    strRet += ", CASE WHEN SM.食品構成コード IS NULL THEN -1 ELSE SM.食品構成コード END [食品構成コード]" + Environment.NewLine
                End If
                strRet += ", CASE WHEN SM.支払分類コード IS NULL THEN -1 ELSE SM.支払分類コード END [支払分類コード]" + Environment.NewLine
                strRet += ", CASE WHEN SM.戻し率 IS NULL THEN 1 ELSE SM.戻し率 END [戻し率]" + Environment.NewLine

                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.一人分量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [一人分量単位名] " + Environment.NewLine

                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [使用量単位名] " + Environment.NewLine

                ' The delivered unit name uses the same 1–4 rule. Pack foods take their name from
                ' KZT, which is joined on the per-person unit and not on 納品量単位.
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [納品量単位名] " + Environment.NewLine

                ' Unlike the plan query, these conversions do not check 個付フラグ. Pack rows also map
                ' by unit code 1–4, and other codes give ''.
                strRet += ", CASE WHEN KS.使用量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE '' END [実績使用量換算] " + Environment.NewLine

                strRet += ", CASE WHEN KS.納品量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE '' END [納品量換算] " + Environment.NewLine

                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT FS.食品群 FROM M_複合食品 FS " + Environment.NewLine
                strRet += "     WHERE  KS.食品群 = FS.食品群 AND KS.食品コード = FS.食品コード AND KS.食品枝番 = FS.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [複合食品存在フラグ] " + Environment.NewLine

                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE KS.食品群 = MA.食品群 AND KS.食品コード = MA.食品コード AND KS.食品枝番 = MA.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine

                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_複合食品 FS " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー食品 MA ON MA.食品群=FS.構成食品群 AND MA.食品コード=FS.構成食品コード AND MA.食品枝番=FS.構成食品枝番 " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE  KS.食品群 = FS.食品群 AND KS.食品コード = FS.食品コード AND KS.食品枝番 = FS.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " + Environment.NewLine

                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.一人分量1 IS NULL THEN 0 ELSE KS2.一人分量1 END [個付一人分量]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.納品単価 IS NULL THEN 0 ELSE KS2.納品単価 END [個付単価]" + Environment.NewLine
                ' The daily log columns default to '' when the actual header has no value.
                strRet += ", CASE WHEN KT.天気 IS NULL THEN '' ELSE KT.天気 END [天気]" + Environment.NewLine
                strRet += ", CASE WHEN KT.気温1 IS NULL THEN '' ELSE KT.気温1 END [気温1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.気温2 IS NULL THEN '' ELSE KT.気温2 END [気温2]" + Environment.NewLine
                strRet += ", CASE WHEN KT.湿度1 IS NULL THEN '' ELSE KT.湿度1 END [湿度1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.湿度2 IS NULL THEN '' ELSE KT.湿度2 END [湿度2]" + Environment.NewLine

                ' These header log values come from T_献立実績 and repeat on every food row of that
                ' header.
                strRet += ", CASE WHEN KT.残菜量1 IS NULL THEN '' ELSE KT.残菜量1 END [残菜量1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.残菜量2 IS NULL THEN '' ELSE KT.残菜量2 END [残菜量2]" + Environment.NewLine
                strRet += ", CASE WHEN KT.残菜量3 IS NULL THEN '' ELSE KT.残菜量3 END [残菜量3]" + Environment.NewLine

                strRet += ", CASE WHEN KT.冷蔵庫温度1 IS NULL THEN '' ELSE KT.冷蔵庫温度1 END [冷蔵庫温度1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.冷蔵庫温度2 IS NULL THEN '' ELSE KT.冷蔵庫温度2 END [冷蔵庫温度2]" + Environment.NewLine
                strRet += ", CASE WHEN KT.冷凍庫温度1 IS NULL THEN '' ELSE KT.冷凍庫温度1 END [冷凍庫温度1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.冷凍庫温度2 IS NULL THEN '' ELSE KT.冷凍庫温度2 END [冷凍庫温度2]" + Environment.NewLine
                strRet += ", CASE WHEN KT.保冷庫温度1 IS NULL THEN '' ELSE KT.保冷庫温度1 END [保冷庫温度1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.保冷庫温度2 IS NULL THEN '' ELSE KT.保冷庫温度2 END [保冷庫温度2]" + Environment.NewLine
                strRet += ", CASE WHEN KT.牛乳保管庫温度1 IS NULL THEN '' ELSE KT.牛乳保管庫温度1 END [牛乳保管庫温度1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.牛乳保管庫温度2 IS NULL THEN '' ELSE KT.牛乳保管庫温度2 END [牛乳保管庫温度2]" + Environment.NewLine
                strRet += ", CASE WHEN KT.食材保管庫温度1 IS NULL THEN '' ELSE KT.食材保管庫温度1 END [食材保管庫温度1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.食材保管庫温度2 IS NULL THEN '' ELSE KT.食材保管庫温度2 END [食材保管庫温度2]" + Environment.NewLine
                strRet += ", CASE WHEN KT.残留塩素1 IS NULL THEN '' ELSE KT.残留塩素1 END [残留塩素1]" + Environment.NewLine
                strRet += ", CASE WHEN KT.残留塩素2 IS NULL THEN '' ELSE KT.残留塩素2 END [残留塩素2]" + Environment.NewLine

                strRet += ", CASE WHEN KT.午前作業終了時 IS NULL THEN '' ELSE KT.午前作業終了時 END [午前作業終了時]" + Environment.NewLine
                strRet += ", CASE WHEN KT.午前作業終了分 IS NULL THEN '' ELSE KT.午前作業終了分 END [午前作業終了分]" + Environment.NewLine
                strRet += ", CASE WHEN KT.午後作業終了時 IS NULL THEN '' ELSE KT.午後作業終了時 END [午後作業終了時]" + Environment.NewLine
                strRet += ", CASE WHEN KT.午後作業終了分 IS NULL THEN '' ELSE KT.午後作業終了分 END [午後作業終了分]" + Environment.NewLine

                ' Actual food rows are the starting point. There is one result row for each row of
                ' T_献立実績食品 that survives the INNER joins to its header and dish and passes the
                ' caller's where.
                strRet += " FROM {2}T_献立実績食品 KS " + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立実績 KT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立実績料理 KR " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                strRet += " LEFT JOIN T_献立メモ KMT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KMT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KMT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KMT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KMT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KMT.献立日" + Environment.NewLine

                strRet += " LEFT JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine

                strRet += "{3}"
                strRet += " LEFT JOIN M_食種 SKS " + Environment.NewLine
                strRet += "       ON KR.食種区分 = SKS.食種区分" + Environment.NewLine
                strRet += " LEFT JOIN M_時間区分 JKN " + Environment.NewLine
                strRet += "       ON KR.時間区分 = JKN.時間区分" + Environment.NewLine
                strRet += " LEFT JOIN M_業者 GYO " + Environment.NewLine
                ' The supplier name comes from the delivery supplier here, whereas the plan query
                ' uses the order supplier.
                strRet += "       ON KS.納品業者コード = GYO.業者コード" + Environment.NewLine
                strRet += " LEFT JOIN M_切り方 KM " + Environment.NewLine
                strRet += "       ON KS.切り方コード = KM.切り方コード" + Environment.NewLine
                ' This query has one M_個付単位 join, on 一人分量単位. Every pack unit name in it, including
                ' the delivered unit name, comes from that join.
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.一人分量単位 = KZT.個付単位コード" + Environment.NewLine

                strRet += " LEFT JOIN M_施設 MS " + Environment.NewLine
                strRet += "       ON MS.施設番号=KS.施設番号 " + Environment.NewLine
                ' As in the plan query, GC picks class 1 of the facility's base grade, and KS2
                ' reads that pack row, here from the actual food table.
                strRet += " LEFT JOIN M_学年クラス GC " + Environment.NewLine
                strRet += "       ON GC.施設番号=MS.施設番号 " + Environment.NewLine
                strRet += "       AND GC.学年番号 = MS.基準学年 " + Environment.NewLine
                strRet += "       AND GC.クラス番号=1 " + Environment.NewLine 'クラス１
                strRet += " LEFT JOIN {2}T_献立実績食品 KS2 " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KS2.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KS2.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KS2.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KS2.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KS2.献立日" + Environment.NewLine
                strRet += "       AND KS.連番 = KS2.連番" + Environment.NewLine
                strRet += "       AND KS2.個付番号= GC.個付番号" + Environment.NewLine '個付番号１を指定
                strRet += " {1} "

                ' The actual query has no sort option and no ロット番号 key. Both editions end with
                ' 個付番号 after the display position.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KS.食種区分" + Environment.NewLine
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.時間区分" + Environment.NewLine
                    strRet += "        , KR.料理番号 " + Environment.NewLine
                    strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                    strRet += "        , KS.個付番号" + Environment.NewLine
                Else
                    strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                    strRet += "        , KS.時間区分" + Environment.NewLine
                    strRet += "        , KS.食種区分" + Environment.NewLine
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KR.料理番号 " + Environment.NewLine
                    strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                    strRet += "        , KS.個付番号" + Environment.NewLine
                End If

                ' Same placeholder layout as Plan_Syokuzi. No status filter is added for actual
                ' records.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strFromr(0), strInnerT)

            ' The base-menu query has the same food-level shape as Plan_Syokuzi but reads the
            ' T_献立基本 tables under KBT, KBR and KBS. These are keyed by draft number, month and
            ' menu number instead of facility and date. It has no supplier, order or usage-amount
            ' columns.
            Case clsEnum.e_data_kind.Kihon_Syokuzi, clsEnum.e_data_kind.p_Print2_gen
                strRet = "SELECT KBT.献立原案番号 " + Environment.NewLine
                strRet += ", KBT.献立年月 " + Environment.NewLine
                strRet += ", KBT.時間区分 " + Environment.NewLine
                strRet += ", KBT.食種区分 " + Environment.NewLine
                strRet += ", KBT.献立枝番 " + Environment.NewLine
                ' The second flag field is compared as text, not as a number, and is spliced into
                ' the column name 反映年月日N. At least two flag fields must be sent, or reading index
                ' 1 throws.
                If strArrFlg(1) > "0" And strArrFlg(1) < "9" Then
                    strRet += ", KBT.反映年月日" + strArrFlg(1) + " AS [献立日] " + Environment.NewLine
                Else
                    strRet += ", '' AS [献立日] " + Environment.NewLine
                End If
                ' 献立番号 identifies a base menu within a draft and month. It appears in every join
                ' between the three base tables and in both sort orders.
                strRet += ", KBT.献立番号 " + Environment.NewLine
                strRet += ", KBT.料理数 " + Environment.NewLine
                strRet += ", KBR.料理番号" + Environment.NewLine
                strRet += ", KBR.料理名 " + Environment.NewLine
                strRet += ", KBR.料理名かな " + Environment.NewLine
                strRet += ", KBR.調理形態大分類 " + Environment.NewLine
                strRet += ", KBR.調理指示" + Environment.NewLine
                strRet += ", KBR.明細数" + Environment.NewLine
                strRet += ", KBS.料理内表示番号" + Environment.NewLine
                strRet += ", KBS.連番 " + Environment.NewLine
                strRet += ", KBS.個付フラグ " + Environment.NewLine
                strRet += ", KBS.個付番号 " + Environment.NewLine
                strRet += ", KBS.個付内容量 " + Environment.NewLine
                strRet += ", KBS.食品群 " + Environment.NewLine
                strRet += ", KBS.食品コード " + Environment.NewLine
                strRet += ", KBS.食品枝番 " + Environment.NewLine
                strRet += ", KBS.熱損耗フラグ " + Environment.NewLine
                strRet += ", KBS.一人分量単位 " + Environment.NewLine
                strRet += ", KBS.一人分量1 [一人分量] " + Environment.NewLine
                strRet += ", KBS.一人分量g1 [一人分量g] " + Environment.NewLine
                strRet += ", KBS.使用量単位 " + Environment.NewLine
                ' The pack classification matches the plan query: 1 for a pack base row with 個付番号
                ' 0, 2 for a numbered variant, and 0 for an ordinary food.
                strRet += ", CASE WHEN KBS.個付フラグ = 1 AND KBS.個付番号 = 0 THEN 1 " + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 1 AND KBS.個付番号 <> 0 THEN 2 " + Environment.NewLine
                strRet += "  ELSE 0 END [個付食品区分] " + Environment.NewLine
                strRet += ", CASE WHEN SKS.食種名 IS NULL THEN '' ELSE SKS.食種名 END [食種名]" + Environment.NewLine
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += ", CASE WHEN JKN.時間区分名正式 IS NULL THEN '' ELSE JKN.時間区分名正式 END [時間区分名正式]" + Environment.NewLine
                    strRet += ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" + Environment.NewLine
                End If
                ' There is no supplier join in the base query, so no 業者略称 column is returned here.
                strRet += ", CASE WHEN KM.切り方名 IS NULL THEN '' ELSE KM.切り方名 END [切り方名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.呼び名 IS NULL THEN '' ELSE SM.呼び名 END [呼び名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.献立表用食品名 IS NULL THEN '' ELSE SM.献立表用食品名 END [献立表用食品名]" + Environment.NewLine
                strRet += ", CASE WHEN SM.ひらがな IS NULL THEN '' ELSE SM.ひらがな END [ひらがな]" + Environment.NewLine
                strRet += ", CASE WHEN SM.課税区分 IS NULL THEN '' ELSE SM.課税区分 END [課税区分]" + Environment.NewLine
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += ", CASE WHEN SKW.食品構成コード IS NULL THEN -1 ELSE SKW.食品構成コード END [食品構成コード]" + Environment.NewLine
                Else
                    strRet += ", CASE WHEN SM.食品構成コード IS NULL THEN -1 ELSE SM.食品構成コード END [食品構成コード]" + Environment.NewLine
                End If
                strRet += ", CASE WHEN SM.支払分類コード IS NULL THEN -1 ELSE SM.支払分類コード END [支払分類コード]" + Environment.NewLine
                strRet += ", CASE WHEN SM.戻し率 IS NULL THEN 1 ELSE SM.戻し率 END [戻し率]" + Environment.NewLine
                strRet += ", CASE WHEN SM.[6つの基礎食品] IS NULL THEN 0 ELSE SM.[6つの基礎食品] END [6つの基礎食品]" + Environment.NewLine
                strRet += ", CASE WHEN KBS.個付フラグ = 0 AND KBS.一人分量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.一人分量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.一人分量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.一人分量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [一人分量単位名] " + Environment.NewLine
                strRet += ", CASE WHEN KBS.個付フラグ = 0 AND KBS.使用量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.使用量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.使用量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.使用量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [使用量単位名] " + Environment.NewLine
                ' Base menus get only the per-person conversion. No usage conversion column is
                ' built for this kind.
                strRet += ", CASE WHEN KBS.個付フラグ = 0 AND KBS.一人分量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.一人分量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.一人分量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KBS.個付フラグ = 0 AND KBS.一人分量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE -1 END [一人分量換算] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT FS.食品群 FROM M_複合食品 FS " + Environment.NewLine
                strRet += "     WHERE  KBS.食品群 = FS.食品群 AND KBS.食品コード = FS.食品コード AND KBS.食品枝番 = FS.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [複合食品存在フラグ] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE KBS.食品群 = MA.食品群 AND KBS.食品コード = MA.食品コード AND KBS.食品枝番 = MA.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_複合食品 FS " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー食品 MA ON MA.食品群=FS.構成食品群 AND MA.食品コード=FS.構成食品コード AND MA.食品枝番=FS.構成食品枝番 " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE  KBS.食品群 = FS.食品群 AND KBS.食品コード = FS.食品コード AND KBS.食品枝番 = FS.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " + Environment.NewLine

                ' The base tables take the same prefix slot as the plan and actual tables in the
                ' other food queries, so a prefixed set of base tables can be read.
                strRet += " FROM {2}T_献立基本食品 KBS " + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立基本 KBT " + Environment.NewLine
                strRet += "       ON KBS.献立原案番号 = KBT.献立原案番号" + Environment.NewLine
                strRet += "       AND KBS.献立年月 = KBT.献立年月" + Environment.NewLine
                strRet += "       AND KBS.時間区分 = KBT.時間区分" + Environment.NewLine
                strRet += "       AND KBS.食種区分 = KBT.食種区分" + Environment.NewLine
                strRet += "       AND KBS.献立枝番 = KBT.献立枝番" + Environment.NewLine
                strRet += "       AND KBS.献立番号 = KBT.献立番号" + Environment.NewLine

                ' This condition extends the INNER JOIN to the base header, so base rows whose
                ' chosen 反映年月日 column is empty drop out of the result entirely.
                If strArrFlg(1) > "0" And strArrFlg(1) < "9" Then
                    strRet += "AND KBT.反映年月日" + strArrFlg(1) + " <> ''" + Environment.NewLine 'cpは献立月１日に実行なので反映年月日＝空は不要
                End If
                ' The dish join adds 料理番号 to the header keys, so each food row matches its dish on
                ' the full key.
                strRet += " INNER JOIN {2}T_献立基本料理 KBR " + Environment.NewLine
                strRet += "       ON KBS.献立原案番号 = KBR.献立原案番号" + Environment.NewLine
                strRet += "       AND KBS.献立年月 = KBR.献立年月" + Environment.NewLine
                strRet += "       AND KBS.時間区分 = KBR.時間区分" + Environment.NewLine
                strRet += "       AND KBS.食種区分 = KBR.食種区分" + Environment.NewLine
                strRet += "       AND KBS.献立枝番 = KBR.献立枝番" + Environment.NewLine
                strRet += "       AND KBS.献立番号 = KBR.献立番号" + Environment.NewLine
                strRet += "       AND KBS.料理番号 = KBR.料理番号" + Environment.NewLine
                strRet += " LEFT JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KBS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KBS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KBS.食品枝番 = SM.食品枝番" + Environment.NewLine
                ' Here the group join is written inline instead of through {3}, which is why this
                ' template has no {3} slot. The group code from the first flag field is
                ' concatenated directly into the SQL text.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    Dim strFlgc As String = IIf(strArrFlg(0) <> "", strArrFlg(0), "1")
                    strRet += " LEFT JOIN M_食品構成割当 SKW " + Environment.NewLine
                    strRet += "       ON KBS.食品群 = SKW.食品群" + Environment.NewLine
                    strRet += "       AND KBS.食品コード = SKW.食品コード" + Environment.NewLine
                    strRet += "       AND KBS.食品枝番 = SKW.食品枝番" + Environment.NewLine
                    strRet += "       AND SKW.食品構成グループコード = " + strFlgc + Environment.NewLine
                End If
                ' Meal type and time class names are looked up from the base dish row, which
                ' carries the same keys as KBS through the INNER JOIN.
                strRet += " LEFT JOIN M_食種 SKS " + Environment.NewLine
                strRet += "       ON KBR.食種区分 = SKS.食種区分" + Environment.NewLine
                strRet += " LEFT JOIN M_時間区分 JKN " + Environment.NewLine
                strRet += "       ON KBR.時間区分 = JKN.時間区分" + Environment.NewLine
                strRet += " LEFT JOIN M_切り方 KM " + Environment.NewLine
                strRet += "       ON KBS.切り方コード = KM.切り方コード" + Environment.NewLine
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KBS.一人分量単位 = KZT.個付単位コード" + Environment.NewLine

                strRet += " {1} "

                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' The sisetsu sort runs by draft and month, then by the chosen 反映年月日 column or
                    ' the menu number, then by meal type, branch and time class.
                    strRet += " ORDER BY KBS.献立原案番号" + Environment.NewLine
                    strRet += "        , KBS.献立年月" + Environment.NewLine
                    ' With a date column chosen, that column takes the place of 献立番号 at this sort
                    ' position.
                    If strArrFlg(1) > "0" And strArrFlg(1) < "9" Then
                        strRet += "        , KBT.反映年月日" + strArrFlg(1) + Environment.NewLine
                    Else
                        strRet += "        , KBR.献立番号" + Environment.NewLine
                    End If
                    strRet += "        , KBS.食種区分" + Environment.NewLine
                    strRet += "        , KBS.献立枝番" + Environment.NewLine
                    strRet += "        , KBS.時間区分" + Environment.NewLine
                    ' KBS.献立番号 appears again as a later key. Rows with the same date column value
                    ' therefore stay grouped by menu before the dish and display order apply.
                    strRet += "        , KBS.献立番号" + Environment.NewLine
                    strRet += "        , KBR.料理番号 " + Environment.NewLine
                    strRet += "        , KBS.料理内表示番号 " + Environment.NewLine
                    If strArrFlg(0) = "order:個付内容量" Then
                        strRet += "        , KBS.個付内容量" + Environment.NewLine
                        strRet += "        , KBS.一人分量1" + Environment.NewLine
                    Else
                        strRet += "        , KBS.個付番号" + Environment.NewLine
                    End If
                Else
                    ' Outside sisetsu the order is draft, time class, meal type and branch, then
                    ' the date column or menu number, with the month after that.
                    strRet += " ORDER BY KBS.献立原案番号" + Environment.NewLine
                    strRet += "        , KBS.時間区分" + Environment.NewLine
                    strRet += "        , KBS.食種区分" + Environment.NewLine
                    strRet += "        , KBS.献立枝番" + Environment.NewLine
                    If strArrFlg(1) > "0" And strArrFlg(1) < "9" Then
                        strRet += "        , KBT.反映年月日" + strArrFlg(1) + Environment.NewLine
                    Else
                        strRet += "        , KBR.献立番号" + Environment.NewLine
                    End If
                    strRet += "        , KBS.献立年月" + Environment.NewLine
                    strRet += "        , KBS.献立番号" + Environment.NewLine
                    strRet += "        , KBR.料理番号 " + Environment.NewLine
                    strRet += "        , KBS.料理内表示番号 " + Environment.NewLine
                    If strArrFlg(0) = "order:個付内容量" Then
                        strRet += "        , KBS.個付内容量" + Environment.NewLine
                        strRet += "        , KBS.一人分量1" + Environment.NewLine
                    Else
                        strRet += "        , KBS.個付番号" + Environment.NewLine
                    End If
                End If
                ' This template contains no {3}: {1} is the where and {2} the table prefix.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strFromr(0))


            ' This is a dish-level plan query. It returns no food rows, only one row per planned
            ' dish with its header fields, the extra columns from the first select field and the
            ' short time-class name.
            Case clsEnum.e_data_kind.Plan_sisyoku, clsEnum.e_data_kind.p_Print3_yti
                strRet = "SELECT KT.施設番号 " + Environment.NewLine
                strRet += ", KT.時間区分 " + Environment.NewLine
                strRet += ", KT.食種区分 " + Environment.NewLine
                strRet += ", KT.献立枝番 " + Environment.NewLine
                strRet += ", KT.献立日 " + Environment.NewLine
                strRet += ", KT.料理数 " + Environment.NewLine
                ' イメージファイル comes from the plan header and repeats for every dish of that header.
                strRet += ", KT.イメージファイル " + Environment.NewLine
                strRet += ", KR.料理番号" + Environment.NewLine
                strRet += ", KR.料理名 " + Environment.NewLine
                ' The first select field is pasted as extra columns after 料理名. It must be empty or
                ' begin with a comma.
                strRet += "{0}" + Environment.NewLine
                strRet += ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" + Environment.NewLine

                ' The statement starts from the dish table and INNER JOINs the header. A header
                ' without dishes produces no row, and neither does a dish without a header.
                strRet += " FROM {2}T_献立予定料理 KR " + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立予定 KT " + Environment.NewLine
                strRet += "       ON KR.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KR.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KR.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KR.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KR.献立日   = KT.献立日" + Environment.NewLine
                strRet += " LEFT JOIN M_時間区分 JKN " + Environment.NewLine
                strRet += "       ON KR.時間区分 = JKN.時間区分" + Environment.NewLine

                strRet += " {1} "

                ' The edition split is the same as in the food queries, with 料理番号 as the last key.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " ORDER BY KR.施設番号" + Environment.NewLine
                    strRet += "        , KR.献立日" + Environment.NewLine
                    strRet += "        , KR.食種区分" + Environment.NewLine
                    strRet += "        , KR.献立枝番" + Environment.NewLine
                    strRet += "        , KR.時間区分" + Environment.NewLine
                    strRet += "        , KR.料理番号" + Environment.NewLine
                Else
                    strRet += " ORDER BY KR.施設番号" + Environment.NewLine
                    strRet += "        , KR.時間区分" + Environment.NewLine
                    strRet += "        , KR.食種区分" + Environment.NewLine
                    strRet += "        , KR.献立枝番" + Environment.NewLine
                    strRet += "        , KR.献立日" + Environment.NewLine
                    strRet += "        , KR.料理番号" + Environment.NewLine
                End If

                ' {0} receives the first select field, {1} the common where and {2} the table
                ' prefix. Unlike Plan_Syokuzi, no status clause is appended, so plan dishes of
                ' every status that match the caller's where are returned.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strFromr(0))

            Case clsEnum.e_data_kind.Jissi_sisyoku

                ' Only "T_献立実績" is rewritten in the second where field, and it is not run through
                ' the common replacements above. Other table names in that field must already use
                ' the query's aliases.
                Dim strWhere02 As String = ""
                If strWhejor.Length > 1 Then
                    strWhejor(1) = strWhejor(1).Replace("T_献立実績", "KT")

                    ' The second where field is wrapped as "AND ..." followed by a newline. A
                    ' field "KT.献立区分 = 1" becomes "AND KT.献立区分 = 1", which is later pasted into
                    ' the join condition through {2}.
                    strWhere02 = "AND {0} " + Environment.NewLine
                    strWhere02 = String.Format(strWhere02, strWhejor(1))
                End If

                strRet = "SELECT KT.施設番号 " + Environment.NewLine
                strRet += ", KT.時間区分 " + Environment.NewLine
                strRet += ", KT.食種区分 " + Environment.NewLine
                strRet += ", KT.献立枝番 " + Environment.NewLine
                strRet += ", KT.献立日 " + Environment.NewLine
                strRet += ", KT.料理数 " + Environment.NewLine
                strRet += ", KT.イメージファイル " + Environment.NewLine
                strRet += ", KR.料理番号 " + Environment.NewLine
                strRet += ", KR.料理名 " + Environment.NewLine
                ' The cooked weight, leftover amount and leftover rate of the actual dish are
                ' selected in this dish-level query.
                strRet += ", KR.出来上がり重量 " + Environment.NewLine
                strRet += ", KR.残食量 " + Environment.NewLine
                strRet += ", KR.残食率 " + Environment.NewLine
                ' {0} inserts the first select field as extra columns after 残食率. It must be empty
                ' or begin with a comma.
                strRet += "{0}" + Environment.NewLine
                ' The header log values here are selected raw, without the NULL-to-'' CASE used in
                ' Jissi_Syokuzi, so missing values arrive as NULL.
                strRet += ", KT.天気 " + Environment.NewLine
                strRet += ", KT.気温1 " + Environment.NewLine
                strRet += ", KT.気温2 " + Environment.NewLine
                strRet += ", KT.湿度1 " + Environment.NewLine
                strRet += ", KT.湿度2 " + Environment.NewLine
                strRet += ", KT.冷蔵庫温度1 " + Environment.NewLine
                strRet += ", KT.冷蔵庫温度2 " + Environment.NewLine
                strRet += ", KT.冷凍庫温度1 " + Environment.NewLine
                strRet += ", KT.冷凍庫温度2 " + Environment.NewLine
                strRet += ", KT.保冷庫温度1 " + Environment.NewLine
                strRet += ", KT.保冷庫温度2 " + Environment.NewLine

                ' The 牛乳保管庫 temperatures and the work end times that Jissi_Syokuzi returns are not
                ' part of this dish query.
                strRet += ", KT.食材保管庫温度1 " + Environment.NewLine
                strRet += ", KT.食材保管庫温度2 " + Environment.NewLine
                strRet += ", KT.残留塩素1 " + Environment.NewLine
                strRet += ", KT.残留塩素2 " + Environment.NewLine
                strRet += ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" + Environment.NewLine

                ' In this branch the table prefix is {3} and {2} is the extra join text, unlike
                ' the other menu branches where {2} is the prefix.
                strRet += " FROM {3}T_献立実績料理 KR " + Environment.NewLine
                strRet += " INNER JOIN {3}T_献立実績 KT " + Environment.NewLine
                strRet += "       ON KR.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KR.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KR.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KR.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KR.献立日   = KT.献立日" + Environment.NewLine
                ' strWhere02 extends the ON clause of the T_献立実績 INNER JOIN, so conditions in the
                ' second where field decide which rows are returned.
                strRet += "       {2}"
                ' The time-class join follows {2}. The text from the second where field must
                ' therefore be valid as the tail of the T_献立実績 ON clause, and it may refer only to
                ' KR and KT.
                strRet += " LEFT JOIN M_時間区分 JKN " + Environment.NewLine
                strRet += "       ON KR.時間区分 = JKN.時間区分" + Environment.NewLine

                strRet += " {1} "


                ' ORDER BY is written once here. Each branch below writes its first key without a
                ' leading comma.
                strRet += " ORDER BY " + Environment.NewLine
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += "        KR.施設番号" + Environment.NewLine
                    strRet += "        , KR.献立日" + Environment.NewLine
                    strRet += "        , KR.食種区分" + Environment.NewLine
                    strRet += "        , KR.献立枝番" + Environment.NewLine
                    strRet += "        , KR.時間区分" + Environment.NewLine
                    strRet += "        , KR.料理番号" + Environment.NewLine
                Else
                    ' "order:献立日" is honoured only outside the sisetsu edition. It moves 施設番号 to
                    ' second-to-last, so rows of all facilities that share time class, meal type,
                    ' branch and date come together.
                    If strArrFlg(0) = "order:献立日" Then
                        strRet += "        KR.時間区分" + Environment.NewLine
                        strRet += "        , KR.食種区分" + Environment.NewLine
                        strRet += "        , KR.献立枝番" + Environment.NewLine
                        strRet += "        , KR.献立日" + Environment.NewLine
                        strRet += "        , KR.施設番号" + Environment.NewLine
                        strRet += "        , KR.料理番号" + Environment.NewLine
                    Else
                        strRet += "        KR.施設番号" + Environment.NewLine
                        strRet += "        , KR.時間区分" + Environment.NewLine
                        strRet += "        , KR.食種区分" + Environment.NewLine
                        strRet += "        , KR.献立枝番" + Environment.NewLine
                        strRet += "        , KR.献立日" + Environment.NewLine
                        strRet += "        , KR.料理番号" + Environment.NewLine
                    End If
                End If

                ' Four values are passed: {0} the select field, {1} the common where, {2} the AND
                ' clause from the second where field (or ""), and {3} the table prefix.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strWhere02, strFromr(0))

            ' This is the base-menu dish query, the KBT and KBR counterpart of Plan_sisyoku, with
            ' the 反映年月日 column number taken from the first flag field.
            Case clsEnum.e_data_kind.Kihon_Sisyoku, clsEnum.e_data_kind.p_Print3_gen
                strRet = "SELECT KBT.献立原案番号 " + Environment.NewLine
                strRet += ", KBT.献立年月 " + Environment.NewLine
                strRet += ", KBT.時間区分 " + Environment.NewLine
                strRet += ", KBT.食種区分 " + Environment.NewLine
                strRet += ", KBT.献立枝番 " + Environment.NewLine
                ' This kind reads the date-column number from the first flag field, whereas
                ' Kihon_Syokuzi reads it from the second.
                If strArrFlg(0) > "0" And strArrFlg(0) < "9" Then
                    strRet += ", KBT.反映年月日" + strArrFlg(0) + " AS [献立日] " + Environment.NewLine
                Else
                    strRet += ", '' AS [献立日] " + Environment.NewLine
                End If
                strRet += ", KBT.献立番号 " + Environment.NewLine
                strRet += ", KBT.料理数 " + Environment.NewLine
                strRet += ", KBT.イメージファイル " + Environment.NewLine
                strRet += ", KBR.料理番号" + Environment.NewLine
                strRet += ", KBR.料理名 " + Environment.NewLine
                strRet += "{0}" + Environment.NewLine
                strRet += ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" + Environment.NewLine
                ' The dish table comes first and the header is INNER JOINed, so only base dishes
                ' with a matching header are listed.
                strRet += " FROM {2}T_献立基本料理 KBR " + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立基本 KBT " + Environment.NewLine
                strRet += "       ON KBR.献立原案番号 = KBT.献立原案番号" + Environment.NewLine
                strRet += "       AND KBR.献立年月 = KBT.献立年月" + Environment.NewLine
                strRet += "       AND KBR.時間区分 = KBT.時間区分" + Environment.NewLine
                strRet += "       AND KBR.食種区分 = KBT.食種区分" + Environment.NewLine
                strRet += "       AND KBR.献立枝番 = KBT.献立枝番" + Environment.NewLine
                strRet += "       AND KBR.献立番号   = KBT.献立番号" + Environment.NewLine
                ' As in Kihon_Syokuzi, base rows with an empty chosen date column are dropped by
                ' the join.
                If strArrFlg(0) > "0" And strArrFlg(0) < "9" Then
                    strRet += "AND KBT.反映年月日" + strArrFlg(0) + " <> ''" + Environment.NewLine
                End If
                strRet += " LEFT JOIN M_時間区分 JKN " + Environment.NewLine
                strRet += "       ON KBR.時間区分 = JKN.時間区分" + Environment.NewLine

                strRet += " {1} "

                ' The date column, when chosen, affects the sort in both editions. In sisetsu it
                ' comes right after the month. Outside sisetsu it comes after the branch.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " ORDER BY KBR.献立原案番号" + Environment.NewLine
                    strRet += "        , KBR.献立年月" + Environment.NewLine
                    If strArrFlg(0) > "0" And strArrFlg(0) < "9" Then
                        strRet += "        , KBT.反映年月日" + strArrFlg(0) + Environment.NewLine
                    Else
                        strRet += "        , KBR.献立番号" + Environment.NewLine
                    End If
                    strRet += "        , KBR.食種区分" + Environment.NewLine
                    strRet += "        , KBR.献立枝番" + Environment.NewLine
                    strRet += "        , KBR.時間区分" + Environment.NewLine
                    strRet += "        , KBR.料理番号" + Environment.NewLine
                Else
                    strRet += " ORDER BY KBR.献立原案番号" + Environment.NewLine
                    strRet += "        , KBR.献立年月" + Environment.NewLine
                    strRet += "        , KBR.時間区分" + Environment.NewLine
                    strRet += "        , KBR.食種区分" + Environment.NewLine
                    strRet += "        , KBR.献立枝番" + Environment.NewLine
                    If strArrFlg(0) > "0" And strArrFlg(0) < "9" Then
                        strRet += "        , KBT.反映年月日" + strArrFlg(0) + Environment.NewLine
                    Else
                        strRet += "        , KBR.献立番号" + Environment.NewLine
                    End If
                    strRet += "        , KBR.料理番号" + Environment.NewLine
                End If

                ' The placeholder layout is the same as Plan_sisyoku: select field, common where,
                ' table prefix.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strFromr(0))

            ' This returns one row per plan header that has at least one dish. The tables take no
            ' prefix, and the select field is ignored.
            Case clsEnum.e_data_kind.PlanKikanMemo, clsEnum.e_data_kind.p_Print4_yti
                strRet = "SELECT KT.施設番号 " + Environment.NewLine
                strRet += ", KT.献立枝番 " + Environment.NewLine
                strRet += ", KT.献立日 " + Environment.NewLine
                strRet += ", KT.時間区分 " + Environment.NewLine
                strRet += " FROM T_献立予定 KT " + Environment.NewLine
                strRet += " INNER JOIN T_献立予定料理 KR " + Environment.NewLine
                strRet += "       ON KR.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KR.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KR.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KR.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KR.献立日   = KT.献立日" + Environment.NewLine
                ' The join to dishes repeats each header once per dish. Grouping on the header
                ' columns, with no aggregate, folds those rows back into one per header and keeps
                ' only headers that have at least one dish.
                strRet += " {0} "
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " GROUP BY KT.施設番号" + Environment.NewLine
                    strRet += "        , KT.献立日" + Environment.NewLine
                    strRet += "        , KT.食種区分" + Environment.NewLine
                    strRet += "        , KT.献立枝番" + Environment.NewLine
                    strRet += "        , KT.時間区分" + Environment.NewLine
                    strRet += " ORDER BY KT.施設番号" + Environment.NewLine
                    strRet += "        , KT.献立日" + Environment.NewLine
                    strRet += "        , KT.食種区分" + Environment.NewLine
                    strRet += "        , KT.献立枝番" + Environment.NewLine
                    strRet += "        , KT.時間区分" + Environment.NewLine
                Else
                    strRet += " GROUP BY KT.施設番号" + Environment.NewLine
                    strRet += "        , KT.時間区分" + Environment.NewLine
                    strRet += "        , KT.食種区分" + Environment.NewLine
                    strRet += "        , KT.献立枝番" + Environment.NewLine
                    strRet += "        , KT.献立日" + Environment.NewLine
                    strRet += " ORDER BY KT.施設番号" + Environment.NewLine
                    strRet += "        , KT.時間区分" + Environment.NewLine
                    strRet += "        , KT.食種区分" + Environment.NewLine
                    strRet += "        , KT.献立枝番" + Environment.NewLine
                    strRet += "        , KT.献立日" + Environment.NewLine
                End If

                ' Only the common where is passed. The select and prefix fields are not used, and
                ' no status clause is added.
                strRet = String.Format(strRet, strpub_Where)

            ' These are grain totals per planned dish. A grouped subquery sums food rows per date
            ' and dish, and the outer query lists dish rows joined to those sums.
            Case clsEnum.e_data_kind.Plan_Kokurui, clsEnum.e_data_kind.p_Print5_yti
                Dim strWhereKS As String = ""
                ' The grain subquery reads only KS, so conditions the caller wrote against KR are
                ' redirected to KS for the inner where. The outer query still uses the original
                ' text in {2}.
                strWhereKS = Replace(strpub_Where, "KR.", "KS.")

                strRet = "SELECT " + Environment.NewLine
                strRet += " KR.施設番号" + Environment.NewLine
                strRet += ", KR.時間区分" + Environment.NewLine
                strRet += ", KR.食種区分" + Environment.NewLine
                strRet += ", KR.献立枝番" + Environment.NewLine
                strRet += ", KR.献立日" + Environment.NewLine
                strRet += ", KR.料理番号" + Environment.NewLine
                strRet += ", KR.調理形態大分類 " + Environment.NewLine
                strRet += ", KR.調理形態小分類 " + Environment.NewLine
                strRet += ", KR.料理名 " + Environment.NewLine
                ' KS.* here is the subquery's column list: its key columns plus whatever
                ' aggregates the first select field defines.
                strRet += ", KS.* " + Environment.NewLine
                ' Neither the dish table nor the food table in this branch takes a table prefix.
                strRet += " FROM T_献立予定料理 KR " + Environment.NewLine
                strRet += " INNER JOIN (" + Environment.NewLine
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' In the sisetsu edition the time class is part of the subquery key, and the
                    ' join condition below adds it to match.
                    strRet += "   SELECT 献立日, 時間区分, 料理番号 " + Environment.NewLine
                Else
                    strRet += "   SELECT 献立日, 料理番号 " + Environment.NewLine
                End If
                ' {0} is inserted inside a grouped subquery. It must be empty, or begin with a
                ' comma and contain only aggregates or grouped columns.
                strRet += "          {0} "
                strRet += "   FROM T_献立予定食品 KS " + Environment.NewLine
                ' The grain filter sits in the LEFT JOIN's ON clause. Non-grain foods still count
                ' as rows, but their SH and SS columns are NULL.
                strRet += "   LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " + Environment.NewLine
                strRet += "           AND SH.穀類フラグ=1 " + Environment.NewLine
                strRet += "   LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " + Environment.NewLine
                ' M_施設 is an INNER JOIN, so food rows of a facility missing from M_施設 are left out
                ' of the totals.
                strRet += "   INNER JOIN M_施設 MS ON MS.施設番号=KS.施設番号 " + Environment.NewLine
                ' GC can be NULL when the facility has no class-1 row for its base grade. The pack
                ' filter below then keeps only ordinary foods, because KS.個付番号 = NULL is never
                ' true.
                strRet += "   LEFT JOIN M_学年クラス GC ON GC.施設番号=MS.施設番号 AND GC.学年番号 = MS.基準学年 AND GC.クラス番号=1 " + Environment.NewLine
                strRet += "   {1} " + Environment.NewLine
                ' This keeps ordinary foods and, for pack foods, only the pack number of the base
                ' grade's class 1, so each item is counted once. Because it starts with AND, the
                ' inner where must not be empty.
                strRet += "   AND (KS.個付フラグ=0 OR (KS.個付フラグ=1 AND KS.個付番号=GC.個付番号)) " + Environment.NewLine
                ' Totals are per date and dish, plus time class in the sisetsu edition. Rows from
                ' different facilities, meal types or branches that pass the where are added into
                ' the same total.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += "   GROUP BY 献立日, 時間区分, 料理番号) KS " + Environment.NewLine
                    strRet += "   ON  KS.献立日 = KR.献立日" + Environment.NewLine
                    strRet += "   AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                    strRet += "   AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                Else
                    strRet += "   GROUP BY 献立日, 料理番号) KS " + Environment.NewLine
                    strRet += "   ON  KS.献立日 = KR.献立日" + Environment.NewLine
                    strRet += "   AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                End If
                ' The outer where is the common where as given. It may name KR columns and the
                ' subquery's output columns, which are visible under the alias KS.
                strRet += " {2} "

                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " ORDER BY KR.施設番号" + Environment.NewLine
                    strRet += "        , KR.献立日" + Environment.NewLine
                    strRet += "        , KR.食種区分" + Environment.NewLine
                    strRet += "        , KR.献立枝番" + Environment.NewLine
                    strRet += "        , KR.時間区分" + Environment.NewLine
                    strRet += "        , KR.料理番号" + Environment.NewLine
                Else
                    strRet += " ORDER BY KR.施設番号" + Environment.NewLine
                    strRet += "        , KR.時間区分" + Environment.NewLine
                    strRet += "        , KR.食種区分" + Environment.NewLine
                    strRet += "        , KR.献立枝番" + Environment.NewLine
                    strRet += "        , KR.献立日" + Environment.NewLine
                    strRet += "        , KR.料理番号" + Environment.NewLine
                End If

                ' Only the inner grain subquery receives the status filter; the outer where in {2}
                ' stays as the caller gave it.
                strWhereKS += String.Format(" AND KS.ステータス IN ({0},{1}) ", Integer.Parse(clsEnum.e_Sakusei_kbn.wait), Integer.Parse(clsEnum.e_Sakusei_kbn.decision))
                ' Three values are passed: the select field, the KS-rewritten where with the
                ' status clause, and the original common where.
                strRet = String.Format(strRet, strSelectr(0), strWhereKS, strpub_Where)

            ' This is the actual-record counterpart of Plan_Kokurui. It adds a KRI dish join
            ' inside the subquery and adds no status clause.
            Case clsEnum.e_data_kind.Jissi_Kokurui, clsEnum.e_data_kind.p_Print5_jsk
                Dim strWhereKS As String = ""
                ' As in the plan version, "KR." becomes "KS." for the inner where. A condition the
                ' caller wrote on KR must therefore name a column that T_献立実績食品 also has.
                strWhereKS = Replace(strpub_Where, "KR.", "KS.")

                strRet = "SELECT " + Environment.NewLine
                strRet += " KR.施設番号" + Environment.NewLine
                strRet += ", KR.時間区分" + Environment.NewLine
                strRet += ", KR.食種区分" + Environment.NewLine
                strRet += ", KR.献立枝番" + Environment.NewLine
                strRet += ", KR.献立日" + Environment.NewLine
                strRet += ", KR.料理番号" + Environment.NewLine
                strRet += ", KR.調理形態大分類 " + Environment.NewLine
                strRet += ", KR.調理形態小分類 " + Environment.NewLine
                strRet += ", KR.料理名 " + Environment.NewLine
                ' The subquery is named K here because its own rows are read under the KS alias.
                strRet += ", K.* " + Environment.NewLine
                strRet += " FROM T_献立実績料理 KR " + Environment.NewLine
                strRet += " INNER JOIN (" + Environment.NewLine
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' KRI shares its key column names with KS, so the subquery qualifies its
                    ' columns with KS to keep them unambiguous.
                    strRet += "   SELECT KS.献立日, KS.時間区分, KS.料理番号 " + Environment.NewLine
                Else
                    strRet += "   SELECT KS.献立日, KS.料理番号 " + Environment.NewLine
                End If
                ' This {0} is the same select field as in the plan version. Inside this subquery
                ' it may also read KRI, SH and SS columns.
                strRet += "          {0} "
                strRet += "   FROM T_献立実績食品 KS " + Environment.NewLine
                ' KRI brings each food's own actual dish row into the subquery, where the select
                ' text in {0} can refer to it.
                strRet += "   LEFT JOIN T_献立実績料理 KRI " + Environment.NewLine
                strRet += "       ON KRI.施設番号 = KS.施設番号 " + Environment.NewLine
                strRet += "       AND KRI.時間区分 = KS.時間区分 " + Environment.NewLine
                strRet += "       AND KRI.食種区分 = KS.食種区分 " + Environment.NewLine
                strRet += "       AND KRI.献立枝番 = KS.献立枝番 " + Environment.NewLine
                strRet += "       AND KRI.献立日 = KS.献立日 " + Environment.NewLine
                strRet += "       AND KRI.料理番号 = KS.料理番号 " + Environment.NewLine
                strRet += "   LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " + Environment.NewLine
                strRet += "       AND SH.穀類フラグ=1 " + Environment.NewLine
                strRet += "   LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " + Environment.NewLine
                ' As in the plan version, the facility join is INNER and GC drives the pack
                ' filter.
                strRet += "   INNER JOIN M_施設 MS ON MS.施設番号=KS.施設番号 " + Environment.NewLine
                strRet += "   LEFT JOIN M_学年クラス GC ON GC.施設番号=MS.施設番号 AND GC.学年番号 = MS.基準学年 AND GC.クラス番号=1 " + Environment.NewLine
                strRet += "   {1} " + Environment.NewLine
                strRet += "   AND (KS.個付フラグ=0 OR (KS.個付フラグ=1 AND KS.個付番号=GC.個付番号)) " + Environment.NewLine
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' With the subquery named K, the outer join compares K's grouped columns to
                    ' KR. The grouped names carry over without the KS qualifier they have inside.
                    strRet += "   GROUP BY KS.献立日, KS.時間区分, KS.料理番号) K " + Environment.NewLine
                    strRet += "   ON  K.献立日 = KR.献立日" + Environment.NewLine
                    strRet += "   AND K.時間区分 = KR.時間区分" + Environment.NewLine
                    strRet += "   AND K.料理番号 = KR.料理番号" + Environment.NewLine
                Else
                    strRet += "   GROUP BY KS.献立日, KS.料理番号) K " + Environment.NewLine
                    strRet += "   ON  K.献立日 = KR.献立日" + Environment.NewLine
                    strRet += "   AND K.料理番号 = KR.料理番号" + Environment.NewLine
                End If
                strRet += " {2} "

                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " ORDER BY KR.施設番号" + Environment.NewLine
                    strRet += "        , KR.献立日" + Environment.NewLine
                    strRet += "        , KR.食種区分" + Environment.NewLine
                    strRet += "        , KR.献立枝番" + Environment.NewLine
                    strRet += "        , KR.時間区分" + Environment.NewLine
                    strRet += "        , KR.料理番号" + Environment.NewLine
                Else
                    strRet += " ORDER BY KR.施設番号" + Environment.NewLine
                    strRet += "        , KR.時間区分" + Environment.NewLine
                    strRet += "        , KR.食種区分" + Environment.NewLine
                    strRet += "        , KR.献立枝番" + Environment.NewLine
                    strRet += "        , KR.献立日" + Environment.NewLine
                    strRet += "        , KR.料理番号" + Environment.NewLine
                End If

                ' strWhereKS here is only the KS-rewritten common where, because the actual kind
                ' appends no status clause.
                strRet = String.Format(strRet, strSelectr(0), strWhereKS, strpub_Where)

            ' This is a base dish list per draft, month and menu number, with extra columns from
            ' the first select field. The sort is the same in every edition.
            Case clsEnum.e_data_kind.Kihon_sisyou, clsEnum.e_data_kind.p_Print6
                strRet = "SELECT KBT.献立原案番号 " + Environment.NewLine
                strRet += ", KBT.献立年月 " + Environment.NewLine
                strRet += ", KBT.時間区分 " + Environment.NewLine
                strRet += ", KBT.食種区分 " + Environment.NewLine
                strRet += ", KBT.献立枝番 " + Environment.NewLine
                strRet += ", KBT.献立番号 " + Environment.NewLine
                strRet += ", KBR.料理番号" + Environment.NewLine
                strRet += ", KBR.料理名 " + Environment.NewLine
                ' {0} follows 料理名, so it must be empty or begin with a comma.
                strRet += "{0}" + Environment.NewLine
                strRet += " FROM {2}T_献立基本料理 KBR " + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立基本 KBT " + Environment.NewLine
                strRet += "       ON KBR.献立原案番号 = KBT.献立原案番号" + Environment.NewLine
                strRet += "       AND KBR.献立年月 = KBT.献立年月" + Environment.NewLine
                strRet += "       AND KBR.時間区分 = KBT.時間区分" + Environment.NewLine
                strRet += "       AND KBR.食種区分 = KBT.食種区分" + Environment.NewLine
                strRet += "       AND KBR.献立枝番 = KBT.献立枝番" + Environment.NewLine
                strRet += "       AND KBR.献立番号 = KBT.献立番号" + Environment.NewLine
                strRet += " {1} "
                strRet += " ORDER BY KBR.献立原案番号" + Environment.NewLine
                strRet += "        , KBR.献立年月" + Environment.NewLine
                strRet += "        , KBR.時間区分" + Environment.NewLine
                strRet += "        , KBR.食種区分" + Environment.NewLine
                strRet += "        , KBR.献立枝番" + Environment.NewLine
                strRet += "        , KBR.献立番号" + Environment.NewLine
                strRet += "        , KBR.料理番号" + Environment.NewLine

                ' The three values are the select field, the common where and the table prefix.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strFromr(0))

            ' The three kaihi kinds share one shape: a caller-supplied column list over a dish
            ' table joined to its header, with no prefix and no ORDER BY.
            Case clsEnum.e_data_kind.Kihon_kaihi, clsEnum.e_data_kind.p_Print7
                strRet = "SELECT " + Environment.NewLine

                ' The first select field is the entire column list, so it must not be empty. These
                ' kaihi kinds add no ORDER BY.
                strRet += " {0} "

                strRet += " FROM T_献立基本料理 KBR " + Environment.NewLine
                strRet += " INNER JOIN T_献立基本 KBT " + Environment.NewLine
                strRet += "       ON KBR.献立原案番号 = KBT.献立原案番号" + Environment.NewLine
                strRet += "       AND KBR.献立年月 = KBT.献立年月" + Environment.NewLine
                strRet += "       AND KBR.時間区分 = KBT.時間区分" + Environment.NewLine
                strRet += "       AND KBR.食種区分 = KBT.食種区分" + Environment.NewLine
                strRet += "       AND KBR.献立枝番 = KBT.献立枝番" + Environment.NewLine
                strRet += "       AND KBR.献立番号 = KBT.献立番号" + Environment.NewLine

                strRet += " {1} "

                ' Only {0} and {1} are used. The table prefix is ignored.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where)

            ' The plan kaihi query adds no status clause. The caller's where alone decides which
            ' plan rows count.
            Case clsEnum.e_data_kind.Plan_kaihi, clsEnum.e_data_kind.p_Print8_yti
                strRet = "SELECT " + Environment.NewLine

                strRet += " {0} "

                strRet += " FROM T_献立予定料理 KR " + Environment.NewLine
                strRet += " INNER JOIN T_献立予定 KT " + Environment.NewLine
                strRet += "       ON KR.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KR.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KR.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KR.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KR.献立日   = KT.献立日" + Environment.NewLine

                strRet += " {1} "

                strRet = String.Format(strRet, strSelectr(0), strpub_Where)

            ' This is the same query as Plan_kaihi, over the actual dish and header tables.
            Case clsEnum.e_data_kind.Jissi_kaihi, clsEnum.e_data_kind.p_Print8_jsk
                strRet = "SELECT " + Environment.NewLine

                strRet += " {0} "

                strRet += " FROM T_献立実績料理 KR " + Environment.NewLine
                strRet += " INNER JOIN T_献立実績 KT " + Environment.NewLine
                strRet += "       ON KR.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KR.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KR.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KR.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KR.献立日   = KT.献立日" + Environment.NewLine

                strRet += " {1} "

                strRet = String.Format(strRet, strSelectr(0), strpub_Where)

            Case clsEnum.e_data_kind.HukugouSyokuhin, clsEnum.e_data_kind.p_Print11
                ' The table name in the where is rewritten to the MF alias used by this query.
                strpub_Where = strpub_Where.Replace("M_複合食品", "MF")

                ' MF.* returns every composite column. The alias rewrite at the start of this
                ' branch lets the caller write conditions with the full table name M_複合食品.
                strRet = "SELECT MF.* " + Environment.NewLine
                ' This flag checks the constituent of each row, not the composite itself.
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE MF.構成食品群 = MA.食品群 AND MF.構成食品コード = MA.食品コード AND MF.構成食品枝番 = MA.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine
                strRet += " FROM M_複合食品 MF " + Environment.NewLine
                ' Here {0} is the common where, not the select field. The select fields are
                ' ignored.
                strRet += " {0} "
                ' Constituents are returned in their detail-number order.
                strRet += " ORDER BY MF.構成明細番号 ASC" + Environment.NewLine

                strRet = String.Format(strRet, strpub_Where)


            Case clsEnum.e_data_kind.Kei_kouKmk, clsEnum.e_data_kind.p_Print12
                ' KK is the alias, and items are returned in row-number order.
                strpub_Where = strpub_Where.Replace("M_検食項目", "KK")

                ' KK.* returns every column of M_検食項目. The where may use the full table name
                ' because of the rewrite to KK.
                strRet = "SELECT KK.* " + Environment.NewLine
                strRet += "FROM M_検食項目 KK "
                strRet += "{0} "
                strRet += " ORDER BY KK.行番号" + Environment.NewLine

                strRet = String.Format(strRet, strpub_Where)


            Case clsEnum.e_data_kind.Sisetu, clsEnum.e_data_kind.p_Print14

                ' SS is the facility alias in this query only; in other branches SS is the
                ' food-component table.
                strpub_Where = strpub_Where.Replace("M_施設", "SS")

                strRet = "SELECT SS.施設番号 " + Environment.NewLine
                strRet += ", SS.施設名 " + Environment.NewLine
                strRet += ", SS.施設略称 " + Environment.NewLine
                strRet += ", SS.施設区分 " + Environment.NewLine
                strRet += ", SK.施設区分名 " + Environment.NewLine
                strRet += " FROM M_施設 SS" + Environment.NewLine
                ' The class master is a LEFT JOIN. A facility whose class has no M_施設区分 row still
                ' appears, with a NULL class name.
                strRet += " LEFT JOIN M_施設区分 SK" + Environment.NewLine
                strRet += "       ON SS.施設区分 = SK.施設区分" + Environment.NewLine
                strRet += " {0} "
                strRet += " ORDER BY SS.施設番号 " + Environment.NewLine

                strRet = String.Format(strRet, strpub_Where)


            ' These are base food rows with gram amounts, composition and payment codes, 戻し率 and
            ' the composite flag, plus any extra columns from the first select field.
            Case clsEnum.e_data_kind.Kihon_sisyou_syoku, clsEnum.e_data_kind.p_Print15

                strRet = "SELECT KBT.献立原案番号 " + Environment.NewLine
                strRet += ", KBT.献立年月 " + Environment.NewLine
                strRet += ", KBT.時間区分 " + Environment.NewLine
                strRet += ", KBT.食種区分 " + Environment.NewLine
                strRet += ", KBT.献立枝番 " + Environment.NewLine
                strRet += ", KBT.献立番号 " + Environment.NewLine
                strRet += ", KBR.料理番号" + Environment.NewLine
                strRet += ", KBR.料理名 " + Environment.NewLine
                strRet += ", KBS.連番 " + Environment.NewLine
                strRet += ", KBS.料理内表示番号 " + Environment.NewLine
                strRet += ", KBS.個付番号 " + Environment.NewLine
                strRet += ", KBS.個付フラグ " + Environment.NewLine
                strRet += ", KBS.食品群 " + Environment.NewLine
                strRet += ", KBS.食品コード " + Environment.NewLine
                strRet += ", KBS.食品枝番 " + Environment.NewLine
                strRet += ", KBS.一人分量g1 [一人分量g] " + Environment.NewLine
                ' In this query the composition code is always read from M_食品, even in the sisetsu
                ' edition. There is no M_食品構成割当 join here.
                strRet += ", CASE WHEN SM.食品構成コード IS NULL THEN -1 ELSE SM.食品構成コード END [食品構成コード]" + Environment.NewLine
                strRet += ", CASE WHEN SM.支払分類コード IS NULL THEN -1 ELSE SM.支払分類コード END [支払分類コード]" + Environment.NewLine
                strRet += ", CASE WHEN SM.戻し率 IS NULL THEN 1 ELSE SM.戻し率 END [戻し率]" + Environment.NewLine
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT FS.食品群 FROM M_複合食品 FS " + Environment.NewLine
                strRet += "     WHERE  KBS.食品群 = FS.食品群 AND KBS.食品コード = FS.食品コード AND KBS.食品枝番 = FS.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [複合食品存在フラグ] " + Environment.NewLine
                ' The first select field adds columns after the composite-existence flag and must
                ' be empty or begin with a comma.
                strRet += "{0}" + Environment.NewLine

                strRet += " FROM {2}T_献立基本食品 KBS " + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立基本 KBT " + Environment.NewLine
                strRet += "       ON KBS.献立原案番号 = KBT.献立原案番号" + Environment.NewLine
                strRet += "       AND KBS.献立年月 = KBT.献立年月" + Environment.NewLine
                strRet += "       AND KBS.時間区分 = KBT.時間区分" + Environment.NewLine
                strRet += "       AND KBS.食種区分 = KBT.食種区分" + Environment.NewLine
                strRet += "       AND KBS.献立枝番 = KBT.献立枝番" + Environment.NewLine
                strRet += "       AND KBS.献立番号 = KBT.献立番号" + Environment.NewLine
                strRet += " INNER JOIN {2}T_献立基本料理 KBR " + Environment.NewLine
                strRet += "       ON KBS.献立原案番号 = KBR.献立原案番号" + Environment.NewLine
                strRet += "       AND KBS.献立年月 = KBR.献立年月" + Environment.NewLine
                strRet += "       AND KBS.時間区分 = KBR.時間区分" + Environment.NewLine
                strRet += "       AND KBS.食種区分 = KBR.食種区分" + Environment.NewLine
                strRet += "       AND KBS.献立枝番 = KBR.献立枝番" + Environment.NewLine
                strRet += "       AND KBS.献立番号 = KBR.献立番号" + Environment.NewLine
                strRet += "       AND KBS.料理番号 = KBR.料理番号" + Environment.NewLine
                strRet += " LEFT JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KBS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KBS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KBS.食品枝番 = SM.食品枝番" + Environment.NewLine

                strRet += " {1} "

                strRet += " ORDER BY KBR.献立原案番号" + Environment.NewLine
                strRet += "        , KBR.献立年月" + Environment.NewLine
                strRet += "        , KBR.時間区分" + Environment.NewLine
                strRet += "        , KBR.食種区分" + Environment.NewLine
                strRet += "        , KBR.献立枝番" + Environment.NewLine
                strRet += "        , KBR.献立番号" + Environment.NewLine
                strRet += "        , KBR.料理番号" + Environment.NewLine
                strRet += "        , KBS.料理内表示番号" + Environment.NewLine
                strRet += "        , KBS.個付番号" + Environment.NewLine

                ' The three values are the select field, the common where and the table prefix.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strFromr(0))


            ' This is a weekly-report query over actual foods. It expands composite constituents
            ' and adds a derived dish order that places the milk dish.
            Case clsEnum.e_data_kind.Januzu_syokuhin, clsEnum.e_data_kind.p_Print16
                ' Only M_複合食品 is rewritten in the first flag field. Plan and actual table names in
                ' that field are not converted, so its conditions must already use the query's
                ' aliases.
                strpub_Where = strpub_Where.Replace("M_複合食品", "FS")
                strArrFlg(0) = strArrFlg(0).Replace("M_複合食品", "FS")

                ' 献立区分 is taken from the actual header and repeats on each food row.
                strRet = "SELECT KT.献立日 " + Environment.NewLine
                strRet += ", KT.献立区分 " + Environment.NewLine
                strRet += ", KR.料理番号 " + Environment.NewLine

                ' Sort key for the weekly report. Ordinary dishes get 料理番号 * 10 + 1, so dish 1
                ' sorts as 11, dish 2 as 21 and dish 3 as 31. A dish whose food-milk sum is
                ' exactly 1000 and whose class matches the milk code gets 20 or 22 instead. If
                ' dish 1 is not milk-only, the milk dish gets 20 and lands between dish 1 (11) and
                ' dish 2 (21). If dish 1 is milk-only, it gets 22 and lands between dish 2 (21)
                ' and dish 3 (31).
                strRet += ", CASE WHEN KS3.食品牛乳フラグ = 1000 " + Environment.NewLine
                ' pub_strMilkCode is read by position: character 0 is matched against the major
                ' cooking class and character 2 against the minor class. The string must therefore
                ' be at least three characters long, with each class a single character and any
                ' separator at index 1; a shorter string throws.
                strRet += "     AND KR.調理形態大分類 = " + clsShard.pub_strMilkCode.Substring(0, 1) + Environment.NewLine
                strRet += "     AND KR.調理形態小分類 = " + clsShard.pub_strMilkCode.Substring(2, 1) + Environment.NewLine
                strRet += "  THEN (CASE WHEN KS4.料理1牛乳フラグ = 1000 THEN 22 ELSE 20 END) " + Environment.NewLine
                strRet += "  ELSE (KR.料理番号 * 10 + 1) END [並替料理番号] " + Environment.NewLine

                strRet += ", KR.料理名 " + Environment.NewLine
                strRet += ", KR.残食率" + Environment.NewLine

                strRet += ", KR.調理形態大分類 " + Environment.NewLine
                strRet += ", KR.調理形態小分類 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.一人分量単位 " + Environment.NewLine
                strRet += ", KS.一人分量g1 " + Environment.NewLine
                strRet += ", KS.使用量単位 " + Environment.NewLine
                strRet += ", KS.納品単価 " + Environment.NewLine
                strRet += ", KS.納品量単位 " + Environment.NewLine
                ' The origin abbreviation defaults to '' when the food row has no matching M_産地
                ' row.
                strRet += ", CASE WHEN SAN.産地略称 IS NULL THEN '' ELSE SAN.産地略称 END [産地略称]" + Environment.NewLine

                strRet += ", CASE WHEN SM.週報用食品名 IS NULL THEN '' ELSE SM.週報用食品名 END [週報用食品名]" + Environment.NewLine
                ' In this query a missing tax class gives 0, whereas most other food queries above
                ' give ''.
                strRet += ", CASE WHEN SM.課税区分 IS NULL THEN 0 ELSE SM.課税区分 END [課税区分]" + Environment.NewLine
                strRet += ", CASE WHEN SM.消費税率区分 IS NULL THEN 0 ELSE SM.消費税率区分 END [消費税率区分]" + Environment.NewLine
                ' A missing 廃棄率 gives 0, which the caller can treat as no waste.
                strRet += ", CASE WHEN SM.廃棄率 IS NULL THEN 0 ELSE SM.廃棄率 END [廃棄率] " + Environment.NewLine

                ' These conversions do not check 個付フラグ, and a unit code outside 1–4 gives ''.
                strRet += ", CASE WHEN KS.使用量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE '' END [実績使用量換算] " + Environment.NewLine

                strRet += ", CASE WHEN KS.納品量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE '' END [納品量換算] " + Environment.NewLine

                ' The constituent columns come from the FS join. For a plain food FS is NULL, so
                ' these columns fall back to '' or 0.
                strRet += ", CASE WHEN SM2.週報用食品名 IS NULL THEN '' ELSE SM2.週報用食品名 END [構成食品名] " + Environment.NewLine
                strRet += ", CASE WHEN FS.構成明細番号 IS NULL THEN 0 ELSE FS.構成明細番号 END [構成明細番号] " + Environment.NewLine
                strRet += ", CASE WHEN FS.構成食品群 IS NULL THEN 0 ELSE FS.構成食品群 END [構成食品群] " + Environment.NewLine
                strRet += ", CASE WHEN FS.構成食品コード IS NULL THEN 0 ELSE FS.構成食品コード END [構成食品コード] " + Environment.NewLine
                strRet += ", CASE WHEN FS.構成食品枝番 IS NULL THEN '' ELSE FS.構成食品枝番 END [構成食品枝番] " + Environment.NewLine
                strRet += ", CASE WHEN FS.構成分量 IS NULL THEN 0 ELSE FS.構成分量 END [構成分量] " + Environment.NewLine
                strRet += ", CASE WHEN FS.構成比率 IS NULL THEN 0 ELSE FS.構成比率 END [構成比率] " + Environment.NewLine

                ' The pack reference figures come from KS2, as in Jissi_Syokuzi, with the pack
                ' content added.
                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.個付内容量 IS NULL THEN 0 ELSE KS2.個付内容量 END [個付内容量]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.納品単価 IS NULL THEN 0 ELSE KS2.納品単価 END [個付単価]" + Environment.NewLine
                ' The major-class name comes from the M_調理形態 row whose minor class is 0. The
                ' minor-class name comes from the row matching both classes.
                strRet += ", CASE WHEN CDM.調理形態表示名 IS NULL THEN '' ELSE CDM.調理形態表示名 END [調理形態大分類名]" + Environment.NewLine
                strRet += ", CASE WHEN CSM.調理形態表示名 IS NULL THEN '' ELSE CSM.調理形態表示名 END [調理形態小分類名]" + Environment.NewLine

                ' The comma join pairs every food row with every M_システム row, so the result row
                ' count is multiplied by the number of rows in that table.
                strRet += " FROM M_システム SYM, T_献立実績食品 KS " + Environment.NewLine
                strRet += " INNER JOIN T_献立実績 KT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                strRet += " INNER JOIN T_献立実績料理 KR " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                strRet += " LEFT JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                ' FS is a LEFT JOIN on the food key. A composite food with three constituents
                ' produces three rows, one per constituent, while a plain food produces one row
                ' with NULL constituent columns.
                strRet += " LEFT JOIN M_複合食品 FS " + Environment.NewLine
                strRet += "       ON KS.食品群 = FS.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = FS.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = FS.食品枝番" + Environment.NewLine
                strRet += " LEFT JOIN M_食品 SM2 " + Environment.NewLine
                strRet += "       ON FS.構成食品群 = SM2.食品群" + Environment.NewLine
                strRet += "       AND FS.構成食品コード = SM2.食品コード" + Environment.NewLine
                strRet += "       AND FS.構成食品枝番 = SM2.食品枝番" + Environment.NewLine

                strRet += " LEFT JOIN M_産地 SAN " + Environment.NewLine
                strRet += "       ON KS.産地コード = SAN.産地コード" + Environment.NewLine
                strRet += " LEFT JOIN M_施設 MS " + Environment.NewLine
                strRet += "       ON MS.施設番号=KS.施設番号 " + Environment.NewLine
                ' GC and KS2 follow the usual pattern: class 1 of the facility's base grade
                ' selects the pack row whose figures are reported.
                strRet += " LEFT JOIN M_学年クラス GC " + Environment.NewLine
                strRet += "       ON GC.施設番号=MS.施設番号 " + Environment.NewLine
                strRet += "       AND GC.学年番号 = MS.基準学年 " + Environment.NewLine
                strRet += "       AND GC.クラス番号=1 " + Environment.NewLine 'クラス１
                strRet += " LEFT JOIN T_献立実績食品 KS2 " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KS2.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KS2.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KS2.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KS2.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KS2.献立日" + Environment.NewLine
                strRet += "       AND KS.連番 = KS2.連番" + Environment.NewLine
                strRet += "       AND KS2.個付番号= GC.個付番号" + Environment.NewLine '個付番号１を指定
                strRet += " LEFT JOIN M_調理形態 CDM " + Environment.NewLine
                strRet += "       ON KR.調理形態大分類 = CDM.調理形態大分類 " + Environment.NewLine
                strRet += "       AND CDM.調理形態小分類 = 0 " + Environment.NewLine
                strRet += " LEFT JOIN M_調理形態 CSM " + Environment.NewLine
                strRet += "       ON KR.調理形態大分類 = CSM.調理形態大分類 " + Environment.NewLine
                strRet += "       AND KR.調理形態小分類 = CSM.調理形態小分類 " + Environment.NewLine

                ' Each food row adds 1000 when it matches the group and code from
                ' pub_strMilkShnCode, and 1 otherwise. A dish holding only the milk food sums to
                ' exactly 1000; milk plus two other foods gives 1002. The value "= 1000" therefore
                ' means one row, and that row is milk. pub_strMilkShnCode must contain a "-", or
                ' the Split index throws.
                strRet += " LEFT JOIN (SELECT 献立日, 料理番号, " + Environment.NewLine
                strRet += String.Format("SUM(CASE WHEN 食品群={0} AND 食品コード={1} THEN 1000 ELSE 1 END) [食品牛乳フラグ] ", clsShard.pub_strMilkShnCode.Split(CChar("-"))(0), clsShard.pub_strMilkShnCode.Split(CChar("-"))(1)) + Environment.NewLine

                strRet += "         FROM T_献立実績食品 KS" + Environment.NewLine
                ' The common where is pasted into this subquery and the next one, where only KS
                ' (and KR in the second) are in scope. Conditions for this kind must stay within
                ' those aliases.
                strRet += "         {0} "
                ' The milk sum is grouped by date and dish only. Rows of different facilities or
                ' time classes that pass the where share one sum for the same date and dish
                ' number.
                strRet += "         GROUP BY 献立日, 料理番号) KS3" + Environment.NewLine
                strRet += "     ON KS.献立日 = KS3.献立日" + Environment.NewLine
                strRet += "     AND KS.料理番号 = KS3.料理番号" + Environment.NewLine

                ' KS4 computes one value per date, taken from dish 1 only.
                strRet += " LEFT JOIN (SELECT KS.献立日, " + Environment.NewLine
                strRet += String.Format("SUM(CASE WHEN 食品群={0} AND 食品コード={1} THEN 1000 ELSE 1 END) [料理1牛乳フラグ] ", clsShard.pub_strMilkShnCode.Split(CChar("-"))(0), clsShard.pub_strMilkShnCode.Split(CChar("-"))(1)) + Environment.NewLine

                strRet += "         FROM T_献立実績食品 KS" + Environment.NewLine
                strRet += "         INNER JOIN T_献立実績料理 KR" + Environment.NewLine
                strRet += "             ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "             AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "             AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "             AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "             AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "             AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                strRet += "         {0} "
                ' Only dish 1 that carries the milk cooking class is summed. Its 料理1牛乳フラグ is 1000
                ' when dish 1 consists of the milk food alone, and the result is joined on date
                ' only.
                strRet += "         AND KS.料理番号 = 1" + Environment.NewLine
                strRet += "         AND KR.調理形態大分類 = " + clsShard.pub_strMilkCode.Substring(0, 1) + Environment.NewLine
                strRet += "         AND KR.調理形態小分類 = " + clsShard.pub_strMilkCode.Substring(2, 1) + Environment.NewLine
                strRet += "         GROUP BY KS.献立日) KS4" + Environment.NewLine
                ' KS4 is joined on date alone, so every food row of that date receives dish 1's
                ' milk value.
                strRet += "     ON KS.献立日 = KS4.献立日" + Environment.NewLine

                ' The first flag field follows the where directly as extra conditions, so it must
                ' be empty or begin with AND.
                strRet += " {0} "
                strRet += " {1} "

                strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine
                strRet += "        , KS.献立枝番" + Environment.NewLine
                strRet += "        , KS.献立日" + Environment.NewLine
                ' The derived sort key comes before 料理番号, so a milk-only dish is placed by its 20
                ' or 22 key rather than by its number.
                strRet += "        , 並替料理番号 " + Environment.NewLine
                strRet += "        , KS.料理番号 " + Environment.NewLine
                strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                strRet += "        , KS.個付番号" + Environment.NewLine
                strRet += "        , FS.構成明細番号" + Environment.NewLine

                ' {0} is the common where and is used three times: in both subqueries and in the
                ' outer query. {1} is the extra condition text from the first flag field.
                strRet = String.Format(strRet, strpub_Where, strArrFlg(0))

            ' These are plan food totals per facility, time class, meal type and food over the
            ' where range, with master details and the composition name.
            Case clsEnum.e_data_kind.SisetuSize_syokuhin, clsEnum.e_data_kind.p_Print17_yti
                ' The rewrite is a plain substring replace, so it also applies inside longer names
                ' that begin with M_食品. Conditions for this kind should name M_食品 itself or use
                ' the SKM alias directly.
                strpub_Where = strpub_Where.Replace("M_食品", "SM")

                strRet = "SELECT KS.施設番号 " + Environment.NewLine
                strRet += ", KS.時間区分 " + Environment.NewLine
                strRet += ", KS.食種区分 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.個付内容量 " + Environment.NewLine

                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                ' Unit price and unit are grouped, so the same food at two prices or in two units
                ' yields two rows.
                strRet += ", KS.使用量単価 " + Environment.NewLine
                strRet += ", KS.使用量単位 " + Environment.NewLine

                ' Rows are totalled per facility, time class, meal type and food, so amounts from
                ' every date in the where range add up.
                strRet += ", SUM(KS.使用量1) [使用量合計] " + Environment.NewLine

                ' 廃棄率 is a percentage; NULL counts as 0, which leaves the net amount equal to the
                ' amount used. Each row is rounded to 2 places before summing.
                strRet += ", SUM(ROUND((KS.使用量1 * ((100-CASE WHEN SM.廃棄率 IS NULL THEN 0 ELSE SM.廃棄率 END)/100)), 2)) [純使用量合計] " + Environment.NewLine

                strRet += ", SM.呼び名 " + Environment.NewLine
                strRet += ", SM.規格 " + Environment.NewLine
                strRet += ", SM.課税区分 " + Environment.NewLine
                strRet += ", SM.消費税率区分 " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [使用量単位名] " + Environment.NewLine

                ' The composition code comes from the food master. This query has no group
                ' assignment lookup.
                strRet += ", SM.食品構成コード " + Environment.NewLine
                strRet += ", CASE WHEN SKM.食品構成名 IS NULL THEN '' ELSE SKM.食品構成名 END [食品構成名称]" + Environment.NewLine

                ' The plan tables here take no prefix.
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN T_献立予定 KT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                strRet += " INNER JOIN T_献立予定料理 KR " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                ' Both joins are INNER. Food rows whose food master is missing, or whose
                ' composition code has no M_食品構成 entry, do not appear.
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += " INNER JOIN M_食品構成 SKM " + Environment.NewLine
                strRet += "       ON SM.食品構成コード = SKM.食品構成コード" + Environment.NewLine
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.使用量単位 = KZT.個付単位コード" + Environment.NewLine

                strRet += " {1} " + Environment.NewLine

                ' Every non-aggregated column the SELECT reads, including those inside the CASE
                ' expressions (単位1–4, 廃棄率, the pack unit name), must be in this list. A new SELECT
                ' column needs a matching entry here.
                strRet += " GROUP BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine
                strRet += "        , SM.食品構成コード" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.使用量単位" + Environment.NewLine
                strRet += "        , KS.使用量単価" + Environment.NewLine
                strRet += "        , SM.呼び名" + Environment.NewLine
                strRet += "        , SM.規格" + Environment.NewLine
                strRet += "        , SM.課税区分" + Environment.NewLine
                strRet += "        , SM.消費税率区分" + Environment.NewLine
                strRet += "        , SM.単位1" + Environment.NewLine
                strRet += "        , SM.単位2" + Environment.NewLine
                strRet += "        , SM.単位3" + Environment.NewLine
                strRet += "        , SM.単位4" + Environment.NewLine
                strRet += "        , SM.廃棄率" + Environment.NewLine
                strRet += "        , KZT.個付単位名" + Environment.NewLine
                strRet += "        , SKM.食品構成名" + Environment.NewLine

                ' The sort mirrors the leading grouping keys, with the composition code before the
                ' food key.
                strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine
                strRet += "        , SM.食品構成コード" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.使用量単位" + Environment.NewLine
                strRet += "        , KS.使用量単価" + Environment.NewLine

                ' Appended after the template is built but before Format, so it lands in {1}. A
                ' where must be supplied, since the filter begins with AND.
                strpub_Where += String.Format(" AND KS.ステータス IN ({0},{1}) ", Integer.Parse(clsEnum.e_Sakusei_kbn.wait), Integer.Parse(clsEnum.e_Sakusei_kbn.decision))
                ' This template contains no {0}, so the select field passed here is not used.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where)

            ' These are actual food rows per facility, time class, meal type and branch, with
            ' waste and net amounts computed per row. No totals are formed.
            Case clsEnum.e_data_kind.SisetuSize_sisyoku, clsEnum.e_data_kind.p_Print17_jsk
                strpub_Where = strpub_Where.Replace("M_食品", "SM")

                strRet = "SELECT KS.施設番号 " + Environment.NewLine
                strRet += ", KS.時間区分 " + Environment.NewLine
                strRet += ", KS.食種区分 " + Environment.NewLine
                strRet += ", KS.献立枝番 " + Environment.NewLine
                strRet += ", KS.献立日 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.個付内容量 " + Environment.NewLine

                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.使用量単位 " + Environment.NewLine
                strRet += ", KS.使用量1 [使用量] " + Environment.NewLine

                ' Waste and net amount are computed per row and rounded to 2 places; no totals are
                ' formed in this branch.
                strRet += ", ROUND((KS.使用量1 * ((CASE WHEN SM.廃棄率 IS NULL THEN 0 ELSE SM.廃棄率 END)/100)), 2) [廃棄量] " + Environment.NewLine
                strRet += ", ROUND((KS.使用量1 * ((100-CASE WHEN SM.廃棄率 IS NULL THEN 0 ELSE SM.廃棄率 END)/100)), 2) [純使用量] " + Environment.NewLine

                ' These constants give the detailed actual rows the same column names as the
                ' totals of SisetuSize_syokuhin.
                strRet += ", 0 [使用量単価] " + Environment.NewLine

                strRet += ", 0 [使用量合計] " + Environment.NewLine
                strRet += ", 0 [純使用量合計] " + Environment.NewLine
                ' The delivered unit price and delivered unit accompany the usage columns.
                strRet += ", KS.納品単価 " + Environment.NewLine
                strRet += ", KS.納品量単位 " + Environment.NewLine

                strRet += ", SM.呼び名 " + Environment.NewLine
                strRet += ", SM.規格 " + Environment.NewLine
                strRet += ", SM.課税区分 " + Environment.NewLine
                strRet += ", SM.消費税率区分 " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.使用量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [使用量単位名] " + Environment.NewLine

                strRet += ", SM.課税区分 " + Environment.NewLine

                ' Outside codes 1–4 this conversion gives -1, whereas Jissi_Syokuzi's conversions
                ' give '' for those codes.
                strRet += ", CASE WHEN KS.使用量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE -1 END [使用量換算] " + Environment.NewLine

                strRet += ", CASE WHEN KS.納品量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.納品量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE -1 END [納品量換算] " + Environment.NewLine

                strRet += ", SM.食品構成コード " + Environment.NewLine
                strRet += ", CASE WHEN SKM.食品構成名 IS NULL THEN '' ELSE SKM.食品構成名 END [食品構成名称]" + Environment.NewLine

                strRet += " FROM T_献立実績食品 KS " + Environment.NewLine
                strRet += " INNER JOIN T_献立実績 KT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                strRet += " INNER JOIN T_献立実績料理 KR " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += " INNER JOIN M_食品構成 SKM " + Environment.NewLine
                strRet += "       ON SM.食品構成コード = SKM.食品構成コード" + Environment.NewLine
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.使用量単位 = KZT.個付単位コード" + Environment.NewLine

                ' No status clause is appended for the actual tables.
                strRet += " {1} " + Environment.NewLine

                strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine

                ' "order:献立日" sorts each facility, time and meal type by branch and date. Any
                ' other value sorts by composition code and food.
                If strArrFlg(0) = "order:献立日" Then
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                Else
                    strRet += "        , SM.食品構成コード" + Environment.NewLine
                    strRet += "        , KS.食品群" + Environment.NewLine
                    strRet += "        , KS.食品コード" + Environment.NewLine
                    strRet += "        , KS.食品枝番" + Environment.NewLine
                    strRet += "        , KS.個付フラグ" + Environment.NewLine
                    strRet += "        , KS.個付内容量" + Environment.NewLine
                    strRet += "        , KS.使用量単位" + Environment.NewLine
                End If

                ' The template has no {0} here either.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where)

            ' These are plan food rows with usage, waste and composition data, one row per food
            ' row and no grouping.
            Case clsEnum.e_data_kind.KobetuSize_sisyoku, clsEnum.e_data_kind.p_Print18_yti
                strpub_Where = strpub_Where.Replace("M_食品", "SM")

                strRet = "SELECT KS.施設番号 " + Environment.NewLine
                strRet += ", KS.時間区分 " + Environment.NewLine
                strRet += ", KS.食種区分 " + Environment.NewLine
                strRet += ", KS.献立枝番 " + Environment.NewLine
                strRet += ", KS.献立日 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.個付内容量 " + Environment.NewLine

                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.使用量単価 " + Environment.NewLine
                strRet += ", KS.使用量単位 " + Environment.NewLine

                strRet += ", KS.使用量1 [使用量] " + Environment.NewLine

                ' Only the waste amount is computed here, not the net amount.
                strRet += ", ROUND((KS.使用量1 * ((CASE WHEN SM.廃棄率 IS NULL THEN 0 ELSE SM.廃棄率 END)/100)), 2) [廃棄量] " + Environment.NewLine

                strRet += ", SM.呼び名 " + Environment.NewLine
                strRet += ", SM.課税区分 " + Environment.NewLine
                strRet += ", SM.消費税率区分 " + Environment.NewLine

                strRet += ", CASE WHEN KS.使用量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 0 ELSE SM.換算1 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 0 ELSE SM.換算2 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 0 ELSE SM.換算3 END)" + Environment.NewLine
                strRet += "       WHEN KS.使用量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 0 ELSE SM.換算4 END)" + Environment.NewLine
                strRet += "  ELSE -1 END [使用量換算] " + Environment.NewLine

                strRet += ", SM.食品構成コード " + Environment.NewLine
                strRet += ", CASE WHEN SKM.食品構成名 IS NULL THEN '' ELSE SKM.食品構成名 END [食品構成名称]" + Environment.NewLine

                ' Despite the similar name, this branch reads plan tables and therefore applies
                ' the status filter below.
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN T_献立予定 KT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                strRet += " INNER JOIN T_献立予定料理 KR " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                ' Both master joins are INNER. Food rows missing from M_食品, or whose composition
                ' code has no M_食品構成 entry, are dropped.
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += " INNER JOIN M_食品構成 SKM " + Environment.NewLine
                strRet += "       ON SM.食品構成コード = SKM.食品構成コード" + Environment.NewLine

                strRet += " {1} " + Environment.NewLine

                strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine

                ' With "order:献立日" the usage price is not a sort key. With the default order it is
                ' the last key.
                If strArrFlg(0) = "order:献立日" Then
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                Else
                    strRet += "        , SM.食品構成コード" + Environment.NewLine
                    strRet += "        , KS.食品群" + Environment.NewLine
                    strRet += "        , KS.食品コード" + Environment.NewLine
                    strRet += "        , KS.食品枝番" + Environment.NewLine
                    strRet += "        , KS.個付フラグ" + Environment.NewLine
                    strRet += "        , KS.個付内容量" + Environment.NewLine
                    strRet += "        , KS.使用量単位" + Environment.NewLine
                    strRet += "        , KS.使用量単価" + Environment.NewLine
                End If

                strpub_Where += String.Format(" AND KS.ステータス IN ({0},{1}) ", Integer.Parse(clsEnum.e_Sakusei_kbn.wait), Integer.Parse(clsEnum.e_Sakusei_kbn.decision))
                ' The template has no {0}.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where)

            ' This splits wheat-related usage of actual foods into output classes. It is built as
            ' a UNION ALL of six SELECTs over the same join block.
            Case clsEnum.e_data_kind.KobetuSize_sisyokuTyuuBun, clsEnum.e_data_kind.p_Print19
                strpub_Where = strpub_Where.Replace("M_複合食品", "FS")
                ' trWhere holds the shared FROM and join block. Every UNION branch below receives
                ' it as {0} and the caller's where as {1}.
                Dim trWhere As String = ""

                ' Only the actual tables are read, with no table prefix.
                trWhere += " FROM T_献立実績食品 KS " + Environment.NewLine
                trWhere += " INNER JOIN T_献立実績 KT " + Environment.NewLine
                trWhere += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                trWhere += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                trWhere += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                trWhere += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                trWhere += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                trWhere += " INNER JOIN T_献立実績料理 KR " + Environment.NewLine
                trWhere += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                trWhere += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                trWhere += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                trWhere += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                trWhere += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                trWhere += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                ' The food master is INNER here, so a food without a master row appears in no
                ' class.
                trWhere += " INNER JOIN M_食品 SM " + Environment.NewLine
                trWhere += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                trWhere += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                trWhere += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                trWhere += " LEFT JOIN M_複合食品 FS " + Environment.NewLine
                trWhere += "       ON KS.食品群 = FS.食品群" + Environment.NewLine
                trWhere += "       AND KS.食品コード = FS.食品コード" + Environment.NewLine
                trWhere += "       AND KS.食品枝番 = FS.食品枝番" + Environment.NewLine
                ' SM2 is the constituent's master row. It is NULL for plain foods.
                trWhere += " LEFT JOIN M_食品 SM2 " + Environment.NewLine
                trWhere += "       ON FS.構成食品群 = SM2.食品群" + Environment.NewLine
                trWhere += "       AND FS.構成食品コード = SM2.食品コード" + Environment.NewLine
                trWhere += "       AND FS.構成食品枝番 = SM2.食品枝番" + Environment.NewLine
                ' SB is the weekly class of the food itself and SB2 that of the constituent. Each
                ' is a LEFT JOIN.
                trWhere += " LEFT JOIN M_週報分類 SB " + Environment.NewLine
                trWhere += "       ON SM.週報分類コード = SB.週報分類コード " + Environment.NewLine
                trWhere += " LEFT JOIN M_週報分類 SB2 " + Environment.NewLine
                trWhere += "       ON SM2.週報分類コード = SB2.週報分類コード " + Environment.NewLine
                trWhere += " LEFT JOIN M_施設 MS " + Environment.NewLine
                trWhere += "       ON MS.施設番号=KS.施設番号 " + Environment.NewLine
                trWhere += " LEFT JOIN M_学年クラス GC " + Environment.NewLine
                trWhere += "       ON GC.施設番号=MS.施設番号 " + Environment.NewLine
                trWhere += "       AND GC.学年番号 = MS.基準学年 " + Environment.NewLine
                trWhere += "       AND GC.クラス番号=1 " + Environment.NewLine 'クラス１
                trWhere += " LEFT JOIN T_献立実績食品 KS2 " + Environment.NewLine
                trWhere += "       ON KS.施設番号 = KS2.施設番号" + Environment.NewLine
                trWhere += "       AND KS.時間区分 = KS2.時間区分" + Environment.NewLine
                trWhere += "       AND KS.食種区分 = KS2.食種区分" + Environment.NewLine
                trWhere += "       AND KS.献立枝番 = KS2.献立枝番" + Environment.NewLine
                trWhere += "       AND KS.献立日   = KS2.献立日" + Environment.NewLine
                trWhere += "       AND KS.連番 = KS2.連番" + Environment.NewLine
                trWhere += "       AND KS2.個付番号= GC.個付番号" + Environment.NewLine '個付番号１を指定

                ' The six UNION ALL branches split wheat-related usage into output classes 1–4.
                ' 識別区分 1 marks a row for the food itself and 2 a row for one constituent of a
                ' composite food. Each branch appends AND after {1}, so the where must not be
                ' empty.
                strRet = "( " + Environment.NewLine

                strRet += "SELECT KT.献立日 " + Environment.NewLine
                strRet += ", KR.残食率" + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.一人分量g1 " + Environment.NewLine
                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.個付内容量 IS NULL THEN 0 ELSE KS2.個付内容量 END [個付内容量]" + Environment.NewLine
                ' Constituent rows report the constituent's key and name through SM2. The
                ' plain-food branches below report the food's own key and name through SM.
                strRet += ", SM2.食品群 " + Environment.NewLine
                strRet += ", SM2.食品コード" + Environment.NewLine
                strRet += ", SM2.食品枝番" + Environment.NewLine
                strRet += ", SM2.週報用食品名 " + Environment.NewLine
                strRet += ", FS.構成比率 " + Environment.NewLine
                ' Classes 1 to 3 fill the weekly class columns with 0 and '' so every UNION branch
                ' has the same column list.
                strRet += ", 0 [週報分類コード] " + Environment.NewLine
                strRet += ", '' [週報分類名] " + Environment.NewLine
                strRet += ", 2 [識別区分] " + Environment.NewLine
                strRet += ", 1 [出力分類] " + Environment.NewLine
                ' {0} is the shared FROM block and {1} the where, repeated in every branch.
                strRet += " {0} "
                strRet += " {1} "
                ' Class 1: flour constituents of composites of type 1, only in dishes whose major
                ' cooking class is 1 or 6.
                strRet += "AND KR.調理形態大分類 IN (1,6) " + Environment.NewLine
                strRet += "AND FS.複合食品区分=1 " + Environment.NewLine
                strRet += "AND SM2.小麦粉フラグ=1 " + Environment.NewLine
                strRet += ") " + Environment.NewLine

                strRet += "UNION ALL( " + Environment.NewLine
                strRet += "SELECT KT.献立日 " + Environment.NewLine
                strRet += ", KR.残食率" + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.一人分量g1 " + Environment.NewLine
                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.個付内容量 IS NULL THEN 0 ELSE KS2.個付内容量 END [個付内容量]" + Environment.NewLine
                strRet += ", SM2.食品群 " + Environment.NewLine
                strRet += ", SM2.食品コード" + Environment.NewLine
                strRet += ", SM2.食品枝番" + Environment.NewLine
                strRet += ", SM2.週報用食品名 " + Environment.NewLine
                strRet += ", FS.構成比率 " + Environment.NewLine
                strRet += ", 0 [週報分類コード] " + Environment.NewLine
                strRet += ", '' [週報分類名] " + Environment.NewLine
                strRet += ", 2 [識別区分] " + Environment.NewLine
                strRet += ", 2 [出力分類] " + Environment.NewLine
                strRet += " {0} "
                strRet += " {1} "
                strRet += "AND KR.調理形態大分類 IN (1,6) " + Environment.NewLine
                ' Class 2: the same as class 1, but for composites of type 2.
                strRet += "AND FS.複合食品区分=2 " + Environment.NewLine
                strRet += "AND SM2.小麦粉フラグ=1 " + Environment.NewLine
                strRet += ") " + Environment.NewLine

                strRet += "UNION ALL( " + Environment.NewLine
                strRet += "SELECT KT.献立日 " + Environment.NewLine
                strRet += ", KR.残食率" + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.一人分量g1 " + Environment.NewLine
                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.個付内容量 IS NULL THEN 0 ELSE KS2.個付内容量 END [個付内容量]" + Environment.NewLine
                strRet += ", SM.食品群 " + Environment.NewLine
                strRet += ", SM.食品コード" + Environment.NewLine
                strRet += ", SM.食品枝番" + Environment.NewLine
                strRet += ", SM.週報用食品名 " + Environment.NewLine
                strRet += ", 0 [構成比率] " + Environment.NewLine
                strRet += ", 0 [週報分類コード] " + Environment.NewLine
                strRet += ", '' [週報分類名] " + Environment.NewLine
                strRet += ", 1 [識別区分] " + Environment.NewLine
                strRet += ", 3 [出力分類] " + Environment.NewLine
                strRet += " {0} "
                strRet += " {1} "
                ' Class 3 for plain foods: FS is NULL when the food has no composite entry, and
                ' the food's own weekly class must be marked bread/noodle or flour product.
                strRet += "AND FS.複合食品区分 IS NULL " + Environment.NewLine
                strRet += "AND (SB.パン麺フラグ = 1 or SB.小麦粉製品フラグ = 1) " + Environment.NewLine
                strRet += ") " + Environment.NewLine

                strRet += "UNION ALL( " + Environment.NewLine
                strRet += "SELECT KT.献立日 " + Environment.NewLine
                strRet += ", KR.残食率" + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.一人分量g1 " + Environment.NewLine
                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.個付内容量 IS NULL THEN 0 ELSE KS2.個付内容量 END [個付内容量]" + Environment.NewLine
                strRet += ", SM2.食品群 " + Environment.NewLine
                strRet += ", SM2.食品コード" + Environment.NewLine
                strRet += ", SM2.食品枝番" + Environment.NewLine
                strRet += ", SM2.週報用食品名 " + Environment.NewLine
                strRet += ", FS.構成比率 [構成比率] " + Environment.NewLine
                strRet += ", 0 [週報分類コード] " + Environment.NewLine
                strRet += ", '' [週報分類名] " + Environment.NewLine
                strRet += ", 2 [識別区分] " + Environment.NewLine
                strRet += ", 3 [出力分類] " + Environment.NewLine
                strRet += " {0} "
                strRet += " {1} "
                ' Class 3 for constituents: non-flour constituents in a bread/noodle or
                ' flour-product class, and flour constituents either of type-0 composites in class
                ' 1 or 6 dishes or in any other dish.
                strRet += "AND FS.複合食品区分 IS NOT NULL " + Environment.NewLine
                strRet += "AND ((SM2.小麦粉フラグ=0 and (SB2.パン麺フラグ = 1 or SB2.小麦粉製品フラグ = 1)) " + Environment.NewLine
                strRet += "     OR (KR.調理形態大分類 IN (1,6) and SM2.小麦粉フラグ=1 and FS.複合食品区分=0) " + Environment.NewLine
                strRet += "     OR (KR.調理形態大分類 NOT IN (1,6) and SM2.小麦粉フラグ=1)) " + Environment.NewLine
                strRet += ") " + Environment.NewLine

                strRet += "UNION ALL( " + Environment.NewLine
                strRet += "SELECT KT.献立日 " + Environment.NewLine
                strRet += ", KR.残食率" + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.一人分量g1 " + Environment.NewLine
                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.個付内容量 IS NULL THEN 0 ELSE KS2.個付内容量 END [個付内容量]" + Environment.NewLine
                strRet += ", SM.食品群 " + Environment.NewLine
                strRet += ", SM.食品コード" + Environment.NewLine
                strRet += ", SM.食品枝番" + Environment.NewLine
                strRet += ", SM.週報用食品名 " + Environment.NewLine
                strRet += ", 0 [構成比率] " + Environment.NewLine
                strRet += ", SB.週報分類コード " + Environment.NewLine
                strRet += ", SB.週報分類名 " + Environment.NewLine
                strRet += ", 1 [識別区分] " + Environment.NewLine
                strRet += ", 4 [出力分類] " + Environment.NewLine
                strRet += " {0} "
                strRet += " {1} "
                ' Class 4: plain foods whose weekly class is neither bread/noodle nor flour
                ' product; their weekly class code and name are carried along.
                strRet += "AND FS.複合食品区分 IS NULL " + Environment.NewLine
                ' A plain food whose weekly class row is missing has NULL flags, so it matches
                ' neither class 3 nor class 4.
                strRet += "AND (SB.パン麺フラグ = 0 AND SB.小麦粉製品フラグ = 0) " + Environment.NewLine
                strRet += ") " + Environment.NewLine

                strRet += "UNION ALL( " + Environment.NewLine
                strRet += "SELECT KT.献立日 " + Environment.NewLine
                strRet += ", KR.残食率" + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.一人分量g1 " + Environment.NewLine
                strRet += ", CASE WHEN KS2.一人分量g1 IS NULL THEN 0 ELSE KS2.一人分量g1 END [個付一人分量g]" + Environment.NewLine
                strRet += ", CASE WHEN KS2.個付内容量 IS NULL THEN 0 ELSE KS2.個付内容量 END [個付内容量]" + Environment.NewLine
                strRet += ", SM2.食品群 " + Environment.NewLine
                strRet += ", SM2.食品コード" + Environment.NewLine
                strRet += ", SM2.食品枝番" + Environment.NewLine
                strRet += ", SM2.週報用食品名 " + Environment.NewLine
                strRet += ", FS.構成比率 " + Environment.NewLine
                strRet += ", SB2.週報分類コード " + Environment.NewLine
                strRet += ", SB2.週報分類名 " + Environment.NewLine
                strRet += ", 2 [識別区分] " + Environment.NewLine
                strRet += ", 4 [出力分類] " + Environment.NewLine
                strRet += " {0} "
                strRet += " {1} "
                ' Class 4 for non-flour constituents outside the bread/noodle and flour-product
                ' classes.
                strRet += "AND FS.複合食品区分 IS NOT NULL " + Environment.NewLine
                strRet += "AND SM2.小麦粉フラグ=0 " + Environment.NewLine
                strRet += "AND (SB2.パン麺フラグ = 0 AND SB2.小麦粉製品フラグ = 0) " + Environment.NewLine
                strRet += ") " + Environment.NewLine

                ' A UNION result can only be sorted by its output column names, so these keys are
                ' unqualified.
                strRet += " ORDER BY 出力分類" + Environment.NewLine
                strRet += "        , 週報分類コード" + Environment.NewLine
                strRet += "        , 食品群" + Environment.NewLine
                strRet += "        , 食品コード" + Environment.NewLine
                strRet += "        , 食品枝番" + Environment.NewLine
                strRet += "        , 献立日" + Environment.NewLine

                ' Each of the two arguments is inserted six times, once in every branch.
                strRet = String.Format(strRet, trWhere, strpub_Where)

            ' This is a dish list from the dish master M_料理, with per-dish totals from its detail
            ' lines computed in a grouped subquery.
            Case clsEnum.e_data_kind.Kobetu_ryouSisyoku, clsEnum.e_data_kind.p_Print20

                ' Only names followed by a dot are rewritten. "M_料理明細." does not match inside
                ' "M_料理明細2.", because the character after 明細 there is 2, so the order of these two
                ' lines does not matter.
                strpub_Where = Replace(strpub_Where, "M_料理明細.", "RD.")
                strpub_Where = Replace(strpub_Where, "M_料理明細2.", "RD2.")
                ' Food and cooking-style names are rewritten to SH and CK, the aliases used inside
                ' the subquery.
                strpub_Where = Replace(strpub_Where, "M_食品.", "SH.")
                strpub_Where = Replace(strpub_Where, "M_調理形態.", "CK.")

                ' Only RD and RD2 names are rewritten in the select text, and a text of one
                ' character or less is left alone.
                If strSelectr(0).Length > 1 Then
                    strSelectr(0) = Replace(strSelectr(0), "M_料理明細.", "RD.")
                    strSelectr(0) = Replace(strSelectr(0), "M_料理明細2.", "RD2.")
                End If

                ' The second where field is used only when exactly two fields were sent. It
                ' becomes the outer WHERE on M_料理 under the alias RM.
                Dim strWhere03 As String = ""
                If strWhejor.Length = 2 Then
                    strWhere03 = "WHERE " + Replace(strWhejor(1), "M_料理.", "RM.")
                End If

                ' RM.* and RI.* return every dish column and every subquery column, including the
                ' aggregates added through {0}.
                strRet = "SELECT RM.*, RI.*, " + Environment.NewLine
                ' 材料名 and 料理区分名 are unqualified. They come from ZR and FM, and a missing master
                ' row gives ''.
                strRet += "(CASE WHEN 材料名 IS NULL THEN '' ELSE 材料名 END) as 材料名," + Environment.NewLine
                strRet += "(CASE WHEN 料理区分名 IS NULL THEN '' ELSE 料理区分名 END) as 料理区分名" + Environment.NewLine
                strRet += "FROM M_料理 AS RM " + Environment.NewLine
                strRet += "INNER JOIN ( " + Environment.NewLine

                strRet += "     SELECT RD.調理形態大分類, RD.調理形態小分類, RD.食種区分, RD.代替番号, RD.料理番号,CK.調理形態名,CK.表示順,CK.調理形態表示名 " + Environment.NewLine
                strRet += "            {0} "
                strRet += "     FROM M_料理明細 AS RD " + Environment.NewLine
                strRet += "     LEFT JOIN M_食品 SH ON  RD.食品群 = SH.食品群 AND RD.食品コード = SH.食品コード AND RD.食品枝番 = SH.食品枝番 " + Environment.NewLine
                ' SS joins the food components so that aggregates in {0} can read them.
                strRet += "     LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " + Environment.NewLine
                strRet += "     LEFT JOIN M_調理形態 CK ON RD.調理形態大分類 = CK.調理形態大分類 AND RD.調理形態小分類 = CK.調理形態小分類 " + Environment.NewLine
                ' RD2 is the same detail line at the pack number given in the first flag field.
                ' That field must hold a value, or the join condition ends in "= ".
                strRet += "     " + vbTab + "LEFT JOIN M_料理明細 RD2 "
                ' {3} is the first flag field, inserted as raw SQL.
                strRet += "         ON RD.調理形態大分類 = RD2.調理形態大分類  AND RD.調理形態小分類 = RD2.調理形態小分類  AND RD.食種区分 = RD2.食種区分  AND RD.代替番号 = RD2.代替番号  AND RD.料理番号 = RD2.料理番号 AND RD.明細番号 = RD2.明細番号         AND RD2.個付番号= {3} "
                ' {1} is followed by AND, so a where is required. Only ordinary lines and pack
                ' base rows (個付番号 0) are kept, so each item counts once.
                strRet += "     {1} AND ((RD.個付フラグ = 0) or (RD.個付フラグ = 1 and RD.個付番号 = 0 )) "
                ' The detail subquery is grouped to one row per dish. Select text in {0} must be
                ' empty, or begin with a comma and contain only aggregates or grouped columns.
                strRet += "     GROUP BY RD.調理形態大分類, RD.調理形態小分類, RD.食種区分, RD.代替番号, RD.料理番号,CK.調理形態名,CK.表示順,CK.調理形態表示名 " + Environment.NewLine

                strRet += "     ) RI " + Environment.NewLine
                strRet += "ON  RM.調理形態大分類 = RI.調理形態大分類" + Environment.NewLine
                strRet += "AND RM.調理形態小分類 = RI.調理形態小分類" + Environment.NewLine
                strRet += "AND RM.食種区分 = RI.食種区分" + Environment.NewLine
                strRet += "AND RM.代替番号 = RI.代替番号" + Environment.NewLine
                strRet += "AND RM.料理番号 = RI.料理番号" + Environment.NewLine
                strRet += "LEFT JOIN M_材料 ZR ON ZR.材料区分 = RM.材料区分 " + Environment.NewLine
                strRet += "LEFT JOIN M_料理区分 FM ON FM.料理区分 = RM.料理区分 " + Environment.NewLine

                ' {2} is the outer WHERE built from the second where field, or nothing.
                strRet += "{2} "
                ' Dishes are listed in the display order of their cooking style, and then by dish
                ' number.
                strRet += " ORDER BY RI.表示順,RM.料理番号" + Environment.NewLine
                ' Four values are passed: the select field, the common where, the outer where and
                ' the pack number.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strWhere03, strArrFlg(0))


            ' These are delivered totals of actual food rows per facility, time class, meal type,
            ' supplier, date and food.
            Case clsEnum.e_data_kind.SisetsuSize_taika_syuukei, clsEnum.e_data_kind.p_Print21_jsk
                Dim blnNouhinRyou_Arari As Boolean
                ' Any first flag field other than "0", including an empty one, adds 献立枝番 to the
                ' grouping and sort, so totals are split per branch.
                If strArrFlg(0) = "0" Then
                    blnNouhinRyou_Arari = False
                Else
                    blnNouhinRyou_Arari = True
                End If

                strRet = "SELECT KS.施設番号 " + Environment.NewLine
                strRet += ", KS.時間区分 " + Environment.NewLine
                strRet += ", KS.食種区分 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                ' 献立日 is part of the grouping, so totals are per day.
                strRet += ", KS.献立日 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.納品単価 " + Environment.NewLine
                strRet += ", KS.納品量単位 " + Environment.NewLine
                strRet += ", KS.納品業者コード " + Environment.NewLine

                strRet += ", SUM(KS.納品量) [納品量合計] " + Environment.NewLine
                ' Each line amount is rounded to 2 places before the sum.
                strRet += ", SUM(ROUND(KS.納品量 * KS.納品単価, 2)) [金額合計] " + Environment.NewLine
                ' {0} here is the first select field, not a where clause, so callers of this kind
                ' pass the tax rate as a bare number in prm_strSelect. Each line amount is rounded
                ' to 2 places first; a non-zero third argument to ROUND then truncates the tax.
                ' For example, an amount of 123.45 at rate 10 gives 12.345, kept as 12.34 rather
                ' than 12.35.
                strRet += ", SUM(ROUND((ROUND(KS.納品量 * KS.納品単価, 2) * {0} / 100), 2, 1)) [消費税合計] " + Environment.NewLine

                strRet += ", SM.呼び名 " + Environment.NewLine
                strRet += ", SM.課税区分 " + Environment.NewLine
                strRet += ", SM.消費税率区分 " + Environment.NewLine
                strRet += ", SM.発注まるめ " + Environment.NewLine
                strRet += ", SM.発注まるめ桁 " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [納品量単位名] " + Environment.NewLine

                ' Unit code 1 reports 0, codes 2–4 report 換算2–4, and pack foods report their pack
                ' content.
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 1 THEN 0 " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 2 THEN SM.換算2" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 3 THEN SM.換算3" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.納品量単位 = 4 THEN SM.換算4" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN KS.個付内容量" + Environment.NewLine
                strRet += "  ELSE '' END [内容量] " + Environment.NewLine

                strRet += ", GYO.業者名 " + Environment.NewLine
                strRet += ", GYO.電話番号 " + Environment.NewLine
                strRet += ", GYO.FAX番号 " + Environment.NewLine

                ' Only T_献立実績食品 is read. No header or dish join is needed, because every grouped
                ' column lives on the food row.
                strRet += " FROM T_献立実績食品 KS " + Environment.NewLine
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                ' Foods whose 発注区分 equals SisetuOutSource are excluded by the inner join
                ' condition.
                strRet += "       AND SM.発注区分 <> " + CStr(clsEnum.e_hattyu_kbn.SisetuOutSource) + Environment.NewLine
                strRet += " LEFT JOIN M_業者 GYO " + Environment.NewLine
                strRet += "       ON KS.納品業者コード = GYO.業者コード" + Environment.NewLine
                ' KZT here is joined on 納品量単位, so pack unit names follow the delivered unit.
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.納品量単位 = KZT.個付単位コード" + Environment.NewLine

                strRet += " {1} " + Environment.NewLine

                ' Every non-aggregated column in the SELECT, including those read inside the CASE
                ' expressions, appears in this list.
                strRet += " GROUP BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine
                If blnNouhinRyou_Arari Then
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                End If
                ' The supplier comes before the date, so each supplier's days stay together within
                ' a facility, time class and meal type.
                strRet += "        , KS.納品業者コード" + Environment.NewLine
                strRet += "        , KS.献立日" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.納品量単位" + Environment.NewLine
                strRet += "        , KS.納品単価" + Environment.NewLine
                strRet += "        , SM.呼び名" + Environment.NewLine
                strRet += "        , SM.課税区分" + Environment.NewLine
                strRet += "        , SM.消費税率区分" + Environment.NewLine
                strRet += "        , SM.発注まるめ" + Environment.NewLine
                strRet += "        , SM.発注まるめ桁" + Environment.NewLine
                strRet += "        , SM.単位1" + Environment.NewLine
                strRet += "        , SM.単位2" + Environment.NewLine
                strRet += "        , SM.単位3" + Environment.NewLine
                strRet += "        , SM.単位4" + Environment.NewLine
                strRet += "        , SM.換算1" + Environment.NewLine
                strRet += "        , SM.換算2" + Environment.NewLine
                strRet += "        , SM.換算3" + Environment.NewLine
                strRet += "        , SM.換算4" + Environment.NewLine
                strRet += "        , KZT.個付単位名" + Environment.NewLine

                strRet += "        , GYO.業者名" + Environment.NewLine
                strRet += "        , GYO.電話番号" + Environment.NewLine
                strRet += "        , GYO.FAX番号" + Environment.NewLine

                strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine
                If blnNouhinRyou_Arari Then
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                End If
                strRet += "        , KS.納品業者コード" + Environment.NewLine
                strRet += "        , KS.献立日" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.納品量単位" + Environment.NewLine
                strRet += "        , KS.納品単価" + Environment.NewLine

                ' {0} is the tax rate from the first select field and {1} the where.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where)

            ' These are plan order totals. The structure matches the delivered kind, with order
            ' columns and the remark.
            Case clsEnum.e_data_kind.SisetuSize_taikaiKikan_syuukei, clsEnum.e_data_kind.p_Print21_yti
                Dim blnNouhinRyou_Arari As Boolean
                If strArrFlg(0) = "0" Then
                    blnNouhinRyou_Arari = False
                Else
                    blnNouhinRyou_Arari = True
                End If

                strRet = "SELECT KS.施設番号 " + Environment.NewLine
                strRet += ", KS.時間区分 " + Environment.NewLine
                strRet += ", KS.食種区分 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.献立日 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.発注量単価 " + Environment.NewLine
                strRet += ", KS.発注量単位 " + Environment.NewLine
                strRet += ", KS.発注業者コード " + Environment.NewLine
                ' 備考 is also grouped, so lines with different remarks stay separate rows.
                strRet += ", KS.備考 " + Environment.NewLine

                strRet += ", SUM(KS.発注量) [発注量合計] " + Environment.NewLine
                strRet += ", SUM(ROUND(KS.発注量 * KS.発注量単価, 2)) [金額合計] " + Environment.NewLine
                ' Same tax computation as the delivered-total kind, on plan order quantity and
                ' order price.
                strRet += ", SUM(ROUND((ROUND(KS.発注量 * KS.発注量単価, 2) * {0} / 100), 2, 1)) [消費税合計] " + Environment.NewLine

                strRet += ", SM.呼び名 " + Environment.NewLine
                strRet += ", SM.課税区分 " + Environment.NewLine
                strRet += ", SM.消費税率区分 " + Environment.NewLine
                strRet += ", SM.発注まるめ " + Environment.NewLine
                strRet += ", SM.発注まるめ桁 " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [発注量単位名] " + Environment.NewLine

                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN 0 " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN SM.換算2" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN SM.換算3" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN SM.換算4" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN KS.個付内容量" + Environment.NewLine
                strRet += "  ELSE '' END [内容量] " + Environment.NewLine

                strRet += ", GYO.業者名 " + Environment.NewLine
                strRet += ", GYO.電話番号 " + Environment.NewLine
                strRet += ", GYO.FAX番号 " + Environment.NewLine

                ' No status clause is appended here. Only the caller's where limits the plan rows.
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += "       AND SM.発注区分 <> " + CStr(clsEnum.e_hattyu_kbn.SisetuOutSource) + Environment.NewLine
                strRet += " LEFT JOIN M_業者 GYO " + Environment.NewLine
                ' The supplier and pack unit joins follow the order columns.
                strRet += "       ON KS.発注業者コード = GYO.業者コード" + Environment.NewLine
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.発注量単位 = KZT.個付単位コード" + Environment.NewLine

                strRet += " {1} " + Environment.NewLine

                ' The same "0" switch as the delivered kind decides whether 献立枝番 is grouped.
                strRet += " GROUP BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine
                If blnNouhinRyou_Arari Then
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                End If
                strRet += "        , KS.発注業者コード" + Environment.NewLine
                strRet += "        , KS.献立日" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.発注量単位" + Environment.NewLine
                strRet += "        , KS.発注量単価" + Environment.NewLine
                strRet += "        , KS.備考" + Environment.NewLine

                strRet += "        , SM.呼び名" + Environment.NewLine
                strRet += "        , SM.課税区分" + Environment.NewLine
                strRet += "        , SM.消費税率区分" + Environment.NewLine
                strRet += "        , SM.発注まるめ" + Environment.NewLine
                strRet += "        , SM.発注まるめ桁" + Environment.NewLine
                strRet += "        , SM.単位1" + Environment.NewLine
                strRet += "        , SM.単位2" + Environment.NewLine
                strRet += "        , SM.単位3" + Environment.NewLine
                strRet += "        , SM.単位4" + Environment.NewLine
                strRet += "        , SM.換算1" + Environment.NewLine
                strRet += "        , SM.換算2" + Environment.NewLine
                strRet += "        , SM.換算3" + Environment.NewLine
                strRet += "        , SM.換算4" + Environment.NewLine
                strRet += "        , KZT.個付単位名" + Environment.NewLine

                strRet += "        , GYO.業者名" + Environment.NewLine
                strRet += "        , GYO.電話番号" + Environment.NewLine
                strRet += "        , GYO.FAX番号" + Environment.NewLine

                strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.時間区分" + Environment.NewLine
                strRet += "        , KS.食種区分" + Environment.NewLine
                If blnNouhinRyou_Arari Then
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                End If
                strRet += "        , KS.発注業者コード" + Environment.NewLine
                strRet += "        , KS.献立日" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.発注量単位" + Environment.NewLine
                strRet += "        , KS.発注量単価" + Environment.NewLine

                ' {0} is the tax rate from the first select field and {1} the where.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where)

            Case clsEnum.e_data_kind.Kobetu_ryouSisyokuMeisai, clsEnum.e_data_kind.p_Print22

                ' Same alias rewrites as Kobetu_ryouSisyoku, minus RD2, because the select text is
                ' not rewritten in this branch.
                strpub_Where = Replace(strpub_Where, "M_料理明細.", "RD.")
                strpub_Where = Replace(strpub_Where, "M_食品.", "SH.")
                strpub_Where = Replace(strpub_Where, "M_調理形態.", "CK.")

                Dim strWhere04 As String = ""
                ' As in Kobetu_ryouSisyoku, the second where field is used only when exactly two
                ' fields were sent.
                If strWhejor.Length = 2 Then
                    strWhere04 = "WHERE " + Replace(strWhejor(1), "M_料理.", "RM.")
                End If

                strRet = "SELECT RM.*, RI.*, " + Environment.NewLine
                strRet += "(CASE WHEN 材料名 IS NULL THEN '' ELSE 材料名 END) as 材料名," + Environment.NewLine
                strRet += "(CASE WHEN 料理区分名 IS NULL THEN '' ELSE 料理区分名 END) as 料理区分名" + Environment.NewLine
                strRet += "FROM M_料理 AS RM " + Environment.NewLine
                strRet += "INNER JOIN ( " + Environment.NewLine
                ' The detail subquery lists columns directly and has no GROUP BY, so RI carries
                ' one row per kept detail line.
                strRet += "     SELECT RD.調理形態大分類, RD.調理形態小分類, RD.食種区分, RD.代替番号, RD.料理番号,CK.調理形態名,CK.調理形態表示名,CK.表示順,RD.明細番号,RD.熱損耗フラグ,RD.個付フラグ, " + Environment.NewLine
                strRet += "     RD.食品群,RD.食品コード,RD.食品枝番,RD.一人分量g1," + Environment.NewLine
                strRet += "     CASE WHEN SH.呼び名 IS NULL THEN '' ELSE SH.呼び名 END [呼び名]  , " + Environment.NewLine
                strRet += "     CASE WHEN SH.管理コード IS NULL THEN '' ELSE SH.管理コード END [管理コード]  , " + Environment.NewLine
                strRet += "     (CASE WHEN 切り方名 IS NULL THEN '' ELSE 切り方名 END) as [切り方名]," + Environment.NewLine
                ' Only the school edition gets 使用量単位名, so the set of result columns differs by
                ' edition.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.school Then
                    strRet += "     CASE WHEN RD.個付フラグ = 0 AND RD.使用量単位 = 1 THEN (CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END)" + Environment.NewLine
                    strRet += "           WHEN RD.個付フラグ = 0 AND RD.使用量単位 = 2 THEN (CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END)" + Environment.NewLine
                    strRet += "           WHEN RD.個付フラグ = 0 AND RD.使用量単位 = 3 THEN (CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END)" + Environment.NewLine
                    strRet += "           WHEN RD.個付フラグ = 0 AND RD.使用量単位 = 4 THEN (CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END)" + Environment.NewLine
                    strRet += "           WHEN RD.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                    strRet += "      ELSE '' END [使用量単位名],  " + Environment.NewLine
                End If
                ' The pack figures come from the row at the pack number in the first flag field,
                ' and fall back to 0 when no such row exists.
                strRet += "     CASE WHEN RD2.一人分量g1 IS NULL THEN 0 ELSE RD2.一人分量g1 END [個付一人分量g]  , " + Environment.NewLine
                strRet += "     CASE WHEN RD2.一人分量1 IS NULL THEN 0 ELSE RD2.一人分量1 END [個付一人分量]  " + Environment.NewLine
                ' {0} follows 個付一人分量, so it must be empty or begin with a comma.
                strRet += "     {0} "
                strRet += "     FROM M_料理明細 AS RD " + Environment.NewLine
                strRet += "     LEFT JOIN M_食品 SH ON  RD.食品群 = SH.食品群 AND RD.食品コード = SH.食品コード AND RD.食品枝番 = SH.食品枝番 " + Environment.NewLine
                strRet += "     LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " + Environment.NewLine
                strRet += "     LEFT JOIN M_調理形態 CK ON RD.調理形態大分類 = CK.調理形態大分類 AND RD.調理形態小分類 = CK.調理形態小分類 " + Environment.NewLine
                strRet += "     LEFT JOIN M_切り方 KM ON RD.切り方コード = KM.切り方コード " + Environment.NewLine
                strRet += "     LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "           ON RD.一人分量単位 = KZT.個付単位コード" + Environment.NewLine
                ' RD2 matches the same detail line at the pack number {3}, taken from the first
                ' flag field.
                strRet += "     LEFT JOIN M_料理明細 RD2          ON RD.調理形態大分類 = RD2.調理形態大分類  AND RD.調理形態小分類 = RD2.調理形態小分類  AND RD.食種区分 = RD2.食種区分  AND RD.代替番号 = RD2.代替番号  AND RD.料理番号 = RD2.料理番号 AND RD.明細番号 = RD2.明細番号         AND RD2.個付番号= {3}   " + Environment.NewLine
                ' There is no grouping here: one row per kept detail line, which the ORDER BY
                ' lists by 明細番号 within each dish.
                strRet += "     {1} AND ((RD.個付フラグ = 0) OR (RD.個付フラグ = 1 AND RD.個付番号 = 0))   "
                strRet += "     ) RI " + Environment.NewLine
                strRet += "ON  RM.調理形態大分類 = RI.調理形態大分類" + Environment.NewLine
                strRet += "AND RM.調理形態小分類 = RI.調理形態小分類" + Environment.NewLine
                strRet += "AND RM.食種区分 = RI.食種区分" + Environment.NewLine
                strRet += "AND RM.代替番号 = RI.代替番号" + Environment.NewLine
                strRet += "AND RM.料理番号 = RI.料理番号" + Environment.NewLine
                strRet += "LEFT JOIN M_材料 ZR ON ZR.材料区分 = RM.材料区分 " + Environment.NewLine
                strRet += "LEFT JOIN M_料理区分 FM ON FM.料理区分 = RM.料理区分 " + Environment.NewLine
                strRet += "{2} "
                strRet += " ORDER BY RI.表示順,RM.料理番号,明細番号 " + Environment.NewLine
                ' Same four values as Kobetu_ryouSisyoku.
                strRet = String.Format(strRet, strSelectr(0), strpub_Where, strWhere04, strArrFlg(0))

            Case clsEnum.e_data_kind.HukugouSyokuhinList, clsEnum.e_data_kind.p_Print23
                strpub_Where = strpub_Where.Replace("M_複合食品", "FS")

                ' Each composite produces a header row (種別 1), taken from its detail number 1 and
                ' named after the composite, plus one row per constituent (種別 2) named after the
                ' constituent.
                strRet = "SELECT 1 AS 種別 " + Environment.NewLine
                strRet += ", FS.* " + Environment.NewLine
                strRet += ",SM.呼び名 AS 食品名 " + Environment.NewLine
                strRet += ",'' AS 構成食品名 " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE FS.食品群 = MA.食品群 AND FS.食品コード = MA.食品コード AND FS.食品枝番 = MA.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine
                strRet += " FROM M_複合食品 FS " + Environment.NewLine
                strRet += " LEFT JOIN M_食品 SM " + Environment.NewLine
                strRet += "      ON FS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "      AND FS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "      AND FS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += " {0} "
                ' The header half appends AND to the where, so a where must be supplied.
                strRet += " AND 構成明細番号 = 1 "
                strRet += "UNION ALL " + Environment.NewLine
                strRet += "SELECT 2 AS 種別 " + Environment.NewLine
                strRet += ", FS.* " + Environment.NewLine
                strRet += ",'' AS 食品名 " + Environment.NewLine
                strRet += ",SM.呼び名 AS 構成食品名 " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS( " + Environment.NewLine
                strRet += "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA " + Environment.NewLine
                strRet += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
                strRet += "     WHERE FS.構成食品群 = MA.食品群 AND FS.構成食品コード = MA.食品コード AND FS.構成食品枝番 = MA.食品枝番) " + Environment.NewLine
                strRet += "     THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine
                strRet += " FROM M_複合食品 FS " + Environment.NewLine
                strRet += " LEFT JOIN M_食品 SM " + Environment.NewLine
                strRet += "      ON FS.構成食品群 = SM.食品群" + Environment.NewLine
                strRet += "      AND FS.構成食品コード = SM.食品コード" + Environment.NewLine
                strRet += "      AND FS.構成食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += " {1} "
                ' Sorting by food key and then 種別 places each header directly before its
                ' constituents.
                strRet += " ORDER BY FS.食品群, FS.食品コード, FS.食品枝番, 種別, FS.構成明細番号" + Environment.NewLine

                ' The same where text filters both halves.
                strRet = String.Format(strRet, strpub_Where, strpub_Where)

            ' blnSyuukei is False only for the exact text "0". An empty first flag field gives
            ' summary mode.
            Case clsEnum.e_data_kind.Hattyu_syuukei, clsEnum.e_data_kind.p_Print25
                Dim blnSyuukei As Boolean
                If strArrFlg(0) = "0" Then
                    blnSyuukei = False
                Else
                    blnSyuukei = True
                End If

                ' The second flag field adds columns, with T_献立予定食品 rewritten to KS. It must be
                ' present, since index 1 is read unconditionally.
                Dim strSelectAdd As String = ""
                If strArrFlg(1) <> "" Then
                    ' A comma is prefixed to the added text, so the field holds plain column
                    ' expressions.
                    strSelectAdd = "," + strArrFlg(1).Replace("T_献立予定食品", "KS")
                End If

                strRet = "SELECT KS.納品日 " + Environment.NewLine
                strRet += ", KS.納品時刻 " + Environment.NewLine
                strRet += ", KS.献立日 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.個付内容量 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.発注量単位 " + Environment.NewLine
                strRet += ", KS.発注量単価 " + Environment.NewLine
                strRet += ", KS.発注業者コード " + Environment.NewLine
                ' Origin code and abbreviation are grouped, so different origins stay separate
                ' rows.
                strRet += ", KS.産地コード " + Environment.NewLine
                strRet += ", SAN.産地略称 " + Environment.NewLine
                ' The extra columns are always selected. In summary mode they are also grouped and
                ' sorted below; in detail mode they are not grouped, so there they must be empty
                ' or aggregates.
                strRet += " {1} " + Environment.NewLine
                strRet += ", SUM(KS.発注量) [発注量合計] " + Environment.NewLine
                ' In detail mode each remark is listed and rows are further split by dish and
                ' display number.
                If Not blnSyuukei Then
                    strRet += ", KS.備考 " + Environment.NewLine
                End If
                strRet += ", SM.呼び名 " + Environment.NewLine
                strRet += ", SM.規格 " + Environment.NewLine
                strRet += ", SM.発注まるめ " + Environment.NewLine
                strRet += ", SM.発注まるめ桁 " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [発注量単位名] " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN 0 " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN SM.換算2" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN SM.換算3" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN SM.換算4" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN KS.個付内容量" + Environment.NewLine
                strRet += "  ELSE '' END [内容量] " + Environment.NewLine
                strRet += ", GYO.業者名 " + Environment.NewLine
                strRet += ", GYO.電話番号 " + Environment.NewLine
                strRet += ", GYO.FAX番号 " + Environment.NewLine
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += "       AND SM.発注区分 <> " + CStr(clsEnum.e_hattyu_kbn.SisetuOutSource) + Environment.NewLine
                strRet += " LEFT JOIN M_業者 GYO " + Environment.NewLine
                strRet += "       ON KS.発注業者コード = GYO.業者コード" + Environment.NewLine
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.発注量単位 = KZT.個付単位コード" + Environment.NewLine
                strRet += " LEFT JOIN M_産地 SAN " + Environment.NewLine
                strRet += "       ON KS.産地コード = SAN.産地コード" + Environment.NewLine
                ' Here {0} is the where, placed before GROUP BY.
                strRet += " {0} " + Environment.NewLine
                ' Summary mode groups by supplier, delivery, date, food, unit, price and origin,
                ' plus the extra columns. Detail mode adds dish, display position and remark
                ' instead.
                strRet += " GROUP BY KS.発注業者コード" + Environment.NewLine
                strRet += "        , KS.納品日" + Environment.NewLine
                strRet += "        , KS.納品時刻" + Environment.NewLine
                strRet += "        , KS.献立日" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.発注量単位" + Environment.NewLine
                strRet += "        , KS.発注量単価" + Environment.NewLine
                strRet += "        , KS.産地コード" + Environment.NewLine
                strRet += "        , SM.呼び名" + Environment.NewLine
                strRet += "        , SM.規格" + Environment.NewLine
                strRet += "        , SM.発注まるめ" + Environment.NewLine
                strRet += "        , SM.発注まるめ桁" + Environment.NewLine
                strRet += "        , SM.単位1" + Environment.NewLine
                strRet += "        , SM.単位2" + Environment.NewLine
                strRet += "        , SM.単位3" + Environment.NewLine
                strRet += "        , SM.単位4" + Environment.NewLine
                strRet += "        , SM.換算1" + Environment.NewLine
                strRet += "        , SM.換算2" + Environment.NewLine
                strRet += "        , SM.換算3" + Environment.NewLine
                strRet += "        , SM.換算4" + Environment.NewLine
                strRet += "        , KZT.個付単位名" + Environment.NewLine
                strRet += "        , GYO.業者名" + Environment.NewLine
                strRet += "        , GYO.電話番号" + Environment.NewLine
                strRet += "        , GYO.FAX番号" + Environment.NewLine
                strRet += "        , SAN.産地略称" + Environment.NewLine
                If blnSyuukei Then
                    strRet += " {1} " + Environment.NewLine
                Else
                    strRet += "        , KS.料理番号" + Environment.NewLine
                    strRet += "        , KS.料理内表示番号" + Environment.NewLine
                    strRet += "        , KS.備考" + Environment.NewLine
                End If
                strRet += " ORDER BY " + Environment.NewLine
                ' With exactly two flag fields, the array is extended so the sort option in index
                ' 2 can be read as empty. With only one field, index 1 above has already thrown.
                If strArrFlg.Length = 2 Then
                    ' ReDim Preserve keeps the two existing fields and adds an empty third.
                    ReDim Preserve strArrFlg(2)
                    strArrFlg(2) = ""
                End If
                ' "order:納品日" sorts by delivery date and time first, and by supplier last.
                ' Anything else sorts by supplier first.
                If strArrFlg(2) = "order:納品日" Then
                    strRet += "          KS.納品日" + Environment.NewLine
                    strRet += "        , KS.納品時刻" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KS.発注業者コード" + Environment.NewLine
                Else
                    strRet += "          KS.発注業者コード" + Environment.NewLine
                    strRet += "        , KS.納品日" + Environment.NewLine
                    strRet += "        , KS.納品時刻" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                End If
                If blnSyuukei Then
                    strRet += "        , KS.食品群" + Environment.NewLine
                    strRet += "        , KS.食品コード" + Environment.NewLine
                    strRet += "        , KS.食品枝番" + Environment.NewLine
                    strRet += "        , KS.個付フラグ" + Environment.NewLine
                    strRet += "        , KS.個付内容量" + Environment.NewLine
                    strRet += "        , KS.発注量単位" + Environment.NewLine
                    strRet += "        , KS.発注量単価" + Environment.NewLine
                    strRet += "        , KS.産地コード" + Environment.NewLine
                    ' In summary mode the extra columns are also sort keys.
                    strRet += " {1} " + Environment.NewLine
                Else
                    ' The detail sort runs by dish and display position within each date and
                    ' supplier; the food key is not a sort key in this mode.
                    strRet += "        , KS.料理番号" + Environment.NewLine
                    strRet += "        , KS.料理内表示番号" + Environment.NewLine
                    strRet += "        , KS.個付フラグ" + Environment.NewLine
                    strRet += "        , KS.個付内容量" + Environment.NewLine
                End If

                ' {0} is the where and {1} the extra columns taken from the second flag field.
                strRet = String.Format(strRet, strpub_Where, strSelectAdd)

            Case clsEnum.e_data_kind.Hattyu_syuukeiBikou, clsEnum.e_data_kind.p_Print26
                ' After grouping, TOP(1) returns the remark of the first group in the ORDER BY
                ' order, or no row at all when nothing matches.
                strRet = "SELECT TOP(1) KS.備考 " + Environment.NewLine
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += "       AND SM.発注区分 <> " + CStr(clsEnum.e_hattyu_kbn.SisetuOutSource) + Environment.NewLine
                strRet += " LEFT JOIN M_業者 GYO " + Environment.NewLine
                strRet += "       ON KS.発注業者コード = GYO.業者コード" + Environment.NewLine
                ' {0} is the where. This remark lookup takes no select or flag fields.
                strRet += " {0} " + Environment.NewLine
                ' Grouping on all the keys plus 備考 reduces identical remarks within a food line to
                ' one group.
                strRet += " GROUP BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.献立枝番" + Environment.NewLine
                strRet += "        , KS.料理番号" + Environment.NewLine
                strRet += "        , KS.料理内表示番号" + Environment.NewLine
                strRet += "        , KS.個付番号" + Environment.NewLine
                strRet += "        , KS.備考" + Environment.NewLine
                strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.献立枝番" + Environment.NewLine
                strRet += "        , KS.料理番号" + Environment.NewLine
                strRet += "        , KS.料理内表示番号" + Environment.NewLine
                strRet += "        , KS.個付番号" + Environment.NewLine

                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.Hattyu_ichiran, clsEnum.e_data_kind.p_Print27
                ' Dates are not grouped, so 初回使用日 is the earliest menu date and the quantity sum
                ' covers the whole where range.
                strRet = "SELECT MIN(KS.献立日) [初回使用日] " + Environment.NewLine
                ' Rows are grouped per supplier, food, unit, price and origin.
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.個付内容量 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.発注量単位 " + Environment.NewLine
                strRet += ", KS.発注量単価 " + Environment.NewLine
                strRet += ", KS.発注業者コード " + Environment.NewLine
                strRet += ", KS.産地コード " + Environment.NewLine
                strRet += ", SUM(KS.発注量) [発注量合計] " + Environment.NewLine
                strRet += ", SM.呼び名 " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [発注量単位名] " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN 0 " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN SM.換算2" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN SM.換算3" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN SM.換算4" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN KS.個付内容量" + Environment.NewLine
                strRet += "  ELSE '' END [内容量] " + Environment.NewLine
                ' Supplier and origin names default to ''.
                strRet += ", (CASE WHEN GYO.業者略称 IS NULL THEN '' ELSE GYO.業者略称 END) as 業者略称" + Environment.NewLine
                strRet += ", (CASE WHEN SAN.産地略称 IS NULL THEN '' ELSE SAN.産地略称 END) as 産地略称" + Environment.NewLine
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += "       AND SM.発注区分 <> " + CStr(clsEnum.e_hattyu_kbn.SisetuOutSource) + Environment.NewLine
                strRet += " LEFT JOIN M_業者 GYO " + Environment.NewLine
                strRet += "       ON KS.発注業者コード = GYO.業者コード" + Environment.NewLine
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.発注量単位 = KZT.個付単位コード" + Environment.NewLine
                strRet += " LEFT JOIN M_産地 SAN " + Environment.NewLine
                strRet += "       ON KS.産地コード = SAN.産地コード" + Environment.NewLine
                strRet += " {0} " + Environment.NewLine
                strRet += " GROUP BY KS.発注業者コード" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.発注量単位" + Environment.NewLine
                strRet += "        , KS.発注量単価" + Environment.NewLine
                strRet += "        , KS.産地コード" + Environment.NewLine
                strRet += "        , SM.呼び名" + Environment.NewLine
                strRet += "        , SM.単位1" + Environment.NewLine
                strRet += "        , SM.単位2" + Environment.NewLine
                strRet += "        , SM.単位3" + Environment.NewLine
                strRet += "        , SM.単位4" + Environment.NewLine
                strRet += "        , SM.換算1" + Environment.NewLine
                strRet += "        , SM.換算2" + Environment.NewLine
                strRet += "        , SM.換算3" + Environment.NewLine
                strRet += "        , SM.換算4" + Environment.NewLine
                strRet += "        , KZT.個付単位名" + Environment.NewLine
                strRet += "        , GYO.業者略称" + Environment.NewLine
                strRet += "        , SAN.産地略称" + Environment.NewLine
                strRet += " ORDER BY KS.発注業者コード" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.発注量単位" + Environment.NewLine
                strRet += "        , KS.発注量単価" + Environment.NewLine
                strRet += "        , KS.産地コード" + Environment.NewLine

                ' Only the where is used.
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.Hattyu_ichiranBikou, clsEnum.e_data_kind.p_Print28
                ' Same single-remark lookup as Hattyu_syuukeiBikou, without the supplier join.
                strRet = "SELECT TOP(1) KS.備考 " + Environment.NewLine
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += "       AND SM.発注区分 <> " + CStr(clsEnum.e_hattyu_kbn.SisetuOutSource) + Environment.NewLine
                ' {0} is the where.
                strRet += " {0} " + Environment.NewLine
                strRet += " GROUP BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.献立枝番" + Environment.NewLine
                strRet += "        , KS.料理番号" + Environment.NewLine
                strRet += "        , KS.料理内表示番号" + Environment.NewLine
                strRet += "        , KS.個付番号" + Environment.NewLine
                strRet += "        , KS.備考" + Environment.NewLine
                strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                strRet += "        , KS.献立枝番" + Environment.NewLine
                strRet += "        , KS.料理番号" + Environment.NewLine
                strRet += "        , KS.料理内表示番号" + Environment.NewLine
                strRet += "        , KS.個付番号" + Environment.NewLine

                ' Only the where is used.
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.Nouhin_syuukei, clsEnum.e_data_kind.p_Print29
                ' Same "0" rule as Hattyu_syuukei, but the sort option comes from the second flag
                ' field here, not the third, so at least two fields are required.
                Dim blnSyuukei As Boolean
                If strArrFlg(0) = "0" Then
                    blnSyuukei = False
                Else
                    blnSyuukei = True
                End If

                ' The columns follow Hattyu_syuukei, without the extra-column slot and with the
                ' supplier abbreviation added.
                strRet = "SELECT KS.納品日 " + Environment.NewLine
                strRet += ", KS.納品時刻 " + Environment.NewLine
                strRet += ", KS.献立日 " + Environment.NewLine
                strRet += ", KS.個付フラグ " + Environment.NewLine
                strRet += ", KS.個付内容量 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", KS.発注量単位 " + Environment.NewLine
                strRet += ", KS.発注業者コード " + Environment.NewLine
                ' 発注量合計 sums the order quantity of the plan food rows.
                strRet += ", SUM(KS.発注量) [発注量合計] " + Environment.NewLine
                strRet += ", SM.呼び名 " + Environment.NewLine
                strRet += ", SM.規格 " + Environment.NewLine
                strRet += ", SM.発注まるめ " + Environment.NewLine
                strRet += ", SM.発注まるめ桁 " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END)" + Environment.NewLine
                strRet += "  ELSE '' END [発注量単位名] " + Environment.NewLine
                strRet += ", CASE WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 1 THEN 0 " + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 2 THEN SM.換算2" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 3 THEN SM.換算3" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 0 AND KS.発注量単位 = 4 THEN SM.換算4" + Environment.NewLine
                strRet += "       WHEN KS.個付フラグ = 1 THEN KS.個付内容量" + Environment.NewLine
                strRet += "  ELSE '' END [内容量] " + Environment.NewLine
                strRet += ", GYO.業者名 " + Environment.NewLine
                strRet += ", GYO.業者略称 " + Environment.NewLine
                strRet += ", SAN.産地略称 " + Environment.NewLine
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN M_食品 SM " + Environment.NewLine
                strRet += "       ON KS.食品群 = SM.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = SM.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = SM.食品枝番" + Environment.NewLine
                strRet += "       AND SM.発注区分 <> " + CStr(clsEnum.e_hattyu_kbn.SisetuOutSource) + Environment.NewLine
                strRet += " LEFT JOIN M_業者 GYO " + Environment.NewLine
                strRet += "       ON KS.発注業者コード = GYO.業者コード" + Environment.NewLine
                strRet += " LEFT JOIN M_個付単位 KZT " + Environment.NewLine
                strRet += "       ON KS.発注量単位 = KZT.個付単位コード" + Environment.NewLine
                strRet += " LEFT JOIN M_産地 SAN " + Environment.NewLine
                strRet += "       ON KS.産地コード = SAN.産地コード" + Environment.NewLine
                strRet += " {0} " + Environment.NewLine
                ' 発注量単価 is grouped though not selected, so different prices stay separate rows.
                strRet += " GROUP BY KS.発注業者コード" + Environment.NewLine
                strRet += "        , KS.納品日" + Environment.NewLine
                strRet += "        , KS.納品時刻" + Environment.NewLine
                strRet += "        , KS.献立日" + Environment.NewLine
                strRet += "        , KS.食品群" + Environment.NewLine
                strRet += "        , KS.食品コード" + Environment.NewLine
                strRet += "        , KS.食品枝番" + Environment.NewLine
                strRet += "        , KS.個付フラグ" + Environment.NewLine
                strRet += "        , KS.個付内容量" + Environment.NewLine
                strRet += "        , KS.発注量単位" + Environment.NewLine
                strRet += "        , KS.発注量単価" + Environment.NewLine
                strRet += "        , KS.産地コード" + Environment.NewLine
                strRet += "        , SM.呼び名" + Environment.NewLine
                strRet += "        , SM.規格" + Environment.NewLine
                strRet += "        , SM.発注まるめ" + Environment.NewLine
                strRet += "        , SM.発注まるめ桁" + Environment.NewLine
                strRet += "        , SM.単位1" + Environment.NewLine
                strRet += "        , SM.単位2" + Environment.NewLine
                strRet += "        , SM.単位3" + Environment.NewLine
                strRet += "        , SM.単位4" + Environment.NewLine
                strRet += "        , SM.換算1" + Environment.NewLine
                strRet += "        , SM.換算2" + Environment.NewLine
                strRet += "        , SM.換算3" + Environment.NewLine
                strRet += "        , SM.換算4" + Environment.NewLine
                strRet += "        , KZT.個付単位名" + Environment.NewLine
                strRet += "        , GYO.業者名" + Environment.NewLine
                strRet += "        , GYO.業者略称" + Environment.NewLine
                strRet += "        , SAN.産地略称" + Environment.NewLine
                ' Detail mode splits rows by dish, display position and remark without selecting
                ' those columns.
                If Not blnSyuukei Then
                    strRet += "        , KS.料理番号" + Environment.NewLine
                    strRet += "        , KS.料理内表示番号" + Environment.NewLine
                    strRet += "        , KS.備考" + Environment.NewLine
                End If
                strRet += " ORDER BY " + Environment.NewLine
                If strArrFlg(1) = "order:納品日" Then
                    strRet += "        KS.納品日" + Environment.NewLine
                    strRet += "        , KS.納品時刻" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KS.発注業者コード" + Environment.NewLine
                Else
                    strRet += "        KS.発注業者コード" + Environment.NewLine
                    strRet += "        , KS.納品日" + Environment.NewLine
                    strRet += "        , KS.納品時刻" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                End If
                If blnSyuukei Then
                    strRet += "        , KS.食品群" + Environment.NewLine
                    strRet += "        , KS.食品コード" + Environment.NewLine
                    strRet += "        , KS.食品枝番" + Environment.NewLine
                    strRet += "        , KS.個付フラグ" + Environment.NewLine
                    strRet += "        , KS.個付内容量" + Environment.NewLine
                    strRet += "        , KS.発注量単位" + Environment.NewLine
                    strRet += "        , KS.発注量単価" + Environment.NewLine
                    strRet += "        , KS.産地コード" + Environment.NewLine
                Else
                    strRet += "        , KS.料理番号" + Environment.NewLine
                    strRet += "        , KS.料理内表示番号" + Environment.NewLine
                    strRet += "        , KS.個付フラグ" + Environment.NewLine
                    strRet += "        , KS.個付内容量" + Environment.NewLine
                End If

                ' Only the where is used; there are no select or table fields.
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.SisetuSyokuzaiLot, clsEnum.e_data_kind.p_Print30
                ' The flag sums 1000 per milk row and 1 per other row, so 1 milk row and 2 others
                ' give 1002. With no matching rows SUM returns NULL, not 0.
                strRet = String.Format("SELECT SUM(CASE WHEN 食品群={0} AND 食品コード={1} THEN 1000 ELSE 1 END) [食品牛乳フラグ] ", _
                      clsShard.pub_strMilkShnCode.Split(CChar("-"))(0), _
                      clsShard.pub_strMilkShnCode.Split(CChar("-"))(1)) + Environment.NewLine
                ' Only plan foods are read, with no header or dish join.
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine

                strRet += " {0} " + Environment.NewLine
                ' The status filter is appended after the template is built and before Format
                ' fills {0}.
                strpub_Where += String.Format(" AND KS.ステータス IN ({0},{1}) ", Integer.Parse(clsEnum.e_Sakusei_kbn.wait), Integer.Parse(clsEnum.e_Sakusei_kbn.decision))

                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.Plan_kaihiSyokuzaiLot, clsEnum.e_data_kind.p_Print31_yti
                strRet = "SELECT KS.施設番号 " + Environment.NewLine
                strRet += ", KS.時間区分 " + Environment.NewLine
                strRet += ", KS.食種区分 " + Environment.NewLine
                strRet += ", KS.献立枝番 " + Environment.NewLine
                strRet += ", KS.献立日 " + Environment.NewLine
                strRet += ", KS.料理番号" + Environment.NewLine
                strRet += ", KS.連番 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", CASE WHEN FS.複合食品数 IS NULL THEN 0 ELSE FS.複合食品数 END [複合食品数] " + Environment.NewLine

                ' The menu joins are INNER, so only food rows with a header and dish are returned.
                strRet += " FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += " INNER JOIN T_献立予定 KT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                strRet += " INNER JOIN T_献立予定料理 KR " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                strRet += " LEFT JOIN "
                ' 複合食品数 is the number of constituent rows of a composite; plain foods get 0
                ' through the NULL check.
                strRet += "       (SELECT 食品群, 食品コード, 食品枝番, COUNT(*) [複合食品数]" + Environment.NewLine
                strRet += "         FROM M_複合食品" + Environment.NewLine
                strRet += "         GROUP BY 食品群,食品コード,食品枝番) FS " + Environment.NewLine
                strRet += "       ON KS.食品群 = FS.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = FS.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = FS.食品枝番" + Environment.NewLine
                ' {0} is the where, with the status clause appended further down.
                strRet += " {0} "

                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KS.食種区分" + Environment.NewLine
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.時間区分" + Environment.NewLine
                    strRet += "        , KS.料理番号 " + Environment.NewLine
                    strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                    strRet += "        , KS.個付番号" + Environment.NewLine
                    ' Only the sisetsu edition of the plan query sorts by lot number as the final
                    ' key.
                    strRet += "        , KS.ロット番号" + Environment.NewLine
                Else
                    strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                    strRet += "        , KS.時間区分" + Environment.NewLine
                    strRet += "        , KS.食種区分" + Environment.NewLine
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KS.料理番号 " + Environment.NewLine
                    strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                    strRet += "        , KS.個付番号" + Environment.NewLine
                End If
                ' Plan rows are limited to the two status values; the actual version below applies
                ' no status filter.
                strpub_Where += String.Format(" AND KS.ステータス IN ({0},{1}) ", Integer.Parse(clsEnum.e_Sakusei_kbn.wait), Integer.Parse(clsEnum.e_Sakusei_kbn.decision))

                strRet = String.Format(strRet, strpub_Where)

            ' This is the actual counterpart of Plan_kaihiSyokuzaiLot.
            Case clsEnum.e_data_kind.Jissi_kaihiSyokuzaiLot, clsEnum.e_data_kind.p_Print31_jsk
                strRet = "SELECT KS.施設番号 " + Environment.NewLine
                strRet += ", KS.時間区分 " + Environment.NewLine
                strRet += ", KS.食種区分 " + Environment.NewLine
                strRet += ", KS.献立枝番 " + Environment.NewLine
                strRet += ", KS.献立日 " + Environment.NewLine
                strRet += ", KS.料理番号" + Environment.NewLine
                strRet += ", KS.連番 " + Environment.NewLine
                strRet += ", KS.食品群 " + Environment.NewLine
                strRet += ", KS.食品コード " + Environment.NewLine
                strRet += ", KS.食品枝番 " + Environment.NewLine
                strRet += ", CASE WHEN FS.複合食品数 IS NULL THEN 0 ELSE FS.複合食品数 END [複合食品数] " + Environment.NewLine

                strRet += " FROM T_献立実績食品 KS " + Environment.NewLine
                strRet += " INNER JOIN T_献立実績 KT " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KT.献立日" + Environment.NewLine
                strRet += " INNER JOIN T_献立実績料理 KR " + Environment.NewLine
                strRet += "       ON KS.施設番号 = KR.施設番号" + Environment.NewLine
                strRet += "       AND KS.時間区分 = KR.時間区分" + Environment.NewLine
                strRet += "       AND KS.食種区分 = KR.食種区分" + Environment.NewLine
                strRet += "       AND KS.献立枝番 = KR.献立枝番" + Environment.NewLine
                strRet += "       AND KS.献立日   = KR.献立日" + Environment.NewLine
                strRet += "       AND KS.料理番号 = KR.料理番号" + Environment.NewLine
                strRet += " LEFT JOIN "
                strRet += "       (SELECT 食品群, 食品コード, 食品枝番, COUNT(*) [複合食品数]" + Environment.NewLine
                strRet += "         FROM M_複合食品" + Environment.NewLine
                strRet += "         GROUP BY 食品群,食品コード,食品枝番) FS " + Environment.NewLine
                strRet += "       ON KS.食品群 = FS.食品群" + Environment.NewLine
                strRet += "       AND KS.食品コード = FS.食品コード" + Environment.NewLine
                strRet += "       AND KS.食品枝番 = FS.食品枝番" + Environment.NewLine
                strRet += " {0} "

                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KS.食種区分" + Environment.NewLine
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.時間区分" + Environment.NewLine
                    strRet += "        , KS.料理番号 " + Environment.NewLine
                    strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                    strRet += "        , KS.個付番号" + Environment.NewLine
                Else
                    strRet += " ORDER BY KS.施設番号" + Environment.NewLine
                    strRet += "        , KS.時間区分" + Environment.NewLine
                    strRet += "        , KS.食種区分" + Environment.NewLine
                    strRet += "        , KS.献立枝番" + Environment.NewLine
                    strRet += "        , KS.献立日" + Environment.NewLine
                    strRet += "        , KS.料理番号 " + Environment.NewLine
                    strRet += "        , KS.料理内表示番号 " + Environment.NewLine
                    strRet += "        , KS.個付番号" + Environment.NewLine
                End If

                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.KaihiKikanMemo, clsEnum.e_data_kind.p_Print32_yti
                ' Unlike PlanKikanMemo this does not join the dishes, so headers without any dish
                ' are returned as well.
                strRet = "SELECT * "
                strRet += "FROM T_献立予定 KT "
                strRet += "{0}  "
                ' The sort keys are unqualified because only one table is in the FROM.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += "ORDER BY 施設番号, 献立日, 食種区分, 献立枝番, 時間区分"
                Else
                    strRet += "ORDER BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日"
                End If
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.JissiKikanMemo, clsEnum.e_data_kind.p_Print4_jsk
                ' Same as PlanKikanMemo but on actual records, with 献立区分 included in both the
                ' grouping and the sort.
                strRet = "SELECT KT.施設番号 " + Environment.NewLine
                strRet += ", KT.献立枝番 " + Environment.NewLine
                strRet += ", KT.献立日 " + Environment.NewLine
                strRet += ", KT.時間区分 " + Environment.NewLine
                ' 献立区分 is grouped along with the keys, so a header appears once for each distinct
                ' 献立区分 value.
                strRet += ", KT.献立区分 " + Environment.NewLine
                strRet += " FROM T_献立実績 KT " + Environment.NewLine
                strRet += " INNER JOIN T_献立実績料理 KR " + Environment.NewLine
                strRet += "       ON KR.施設番号 = KT.施設番号" + Environment.NewLine
                strRet += "       AND KR.時間区分 = KT.時間区分" + Environment.NewLine
                strRet += "       AND KR.食種区分 = KT.食種区分" + Environment.NewLine
                strRet += "       AND KR.献立枝番 = KT.献立枝番" + Environment.NewLine
                strRet += "       AND KR.献立日   = KT.献立日" + Environment.NewLine
                strRet += " {0} "
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strRet += " GROUP BY KT.施設番号" + Environment.NewLine
                    strRet += "        , KT.献立日" + Environment.NewLine
                    strRet += "        , KT.食種区分" + Environment.NewLine
                    strRet += "        , KT.献立枝番" + Environment.NewLine
                    strRet += "        , KT.時間区分" + Environment.NewLine
                    strRet += "        , KT.献立区分" + Environment.NewLine
                    strRet += " ORDER BY KT.施設番号" + Environment.NewLine
                    strRet += "        , KT.献立日" + Environment.NewLine
                    strRet += "        , KT.食種区分" + Environment.NewLine
                    strRet += "        , KT.献立枝番" + Environment.NewLine
                    strRet += "        , KT.時間区分" + Environment.NewLine
                    strRet += "        , KT.献立区分" + Environment.NewLine
                Else
                    strRet += " GROUP BY KT.施設番号" + Environment.NewLine
                    strRet += "        , KT.時間区分" + Environment.NewLine
                    strRet += "        , KT.食種区分" + Environment.NewLine
                    strRet += "        , KT.献立枝番" + Environment.NewLine
                    strRet += "        , KT.献立日" + Environment.NewLine
                    strRet += "        , KT.献立区分" + Environment.NewLine
                    strRet += " ORDER BY KT.施設番号" + Environment.NewLine
                    strRet += "        , KT.時間区分" + Environment.NewLine
                    strRet += "        , KT.食種区分" + Environment.NewLine
                    strRet += "        , KT.献立枝番" + Environment.NewLine
                    strRet += "        , KT.献立日" + Environment.NewLine
                    strRet += "        , KT.献立区分" + Environment.NewLine
                End If

                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print106_khn
                ' The base-menu name (献立名) of a draft number; KBT is M_献立原案番号 here.
                strRet = "SELECT KBT.*, KBT.献立原案名 [献立名] FROM M_献立原案番号 KBT {0} ORDER BY KBT.献立原案番号" + Environment.NewLine
                ' Only the where is used.
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print109_yti
                ' Meal types of the facilities in an order group that serve the given time slots.
                strRet = "SELECT DISTINCT M_施設食種.食種区分, M_施設食種.食種名 FROM M_施設 " + Environment.NewLine
                strRet += "INNER JOIN M_施設時間 ON M_施設時間.施設番号 = M_施設.施設番号 " + Environment.NewLine
                strRet += "INNER JOIN M_施設食種 ON M_施設食種.施設番号 = M_施設.施設番号 " + Environment.NewLine
                ' The where names these tables by their full names, since none of them is aliased
                ' here.
                strRet += "{0} ORDER BY M_施設食種.食種区分" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print141
                ' History changes of one day with the resident and master names; JR is T_個人履歴.
                strRet = "SELECT JR.*, JJ.個人ID [個人情報_個人ID], JJ.氏名, JS.処理名, JS.処理種別, MJ.時間区分名 " + Environment.NewLine
                '並べ替え用：個人コード・氏名の読み・部屋の表示順
                strRet += ", JJ.個人コード [個人情報_個人コード], JJ.フリガナ, CASE WHEN TH.部屋番号 IS NULL THEN 0 ELSE TH.表示順 END [出力順] " + Environment.NewLine
                strRet += ", CASE WHEN SY.食種区分 IS NULL THEN '' ELSE SY.食種名 END [食種名] " + Environment.NewLine
                strRet += ", CASE WHEN TK.調理形状番号 IS NULL THEN '' ELSE TK.調理形状名 END [調理形状名] " + Environment.NewLine
                strRet += ", CASE WHEN NY.入所者区分 IS NULL THEN '' ELSE NY.入所者区分名 END [入所者区分名] " + Environment.NewLine
                strRet += ", CASE WHEN NY.入所者区分 IS NULL THEN '' ELSE NY.入所者区分名 END [入所区分名] " + Environment.NewLine
                strRet += ", CASE WHEN TT.名称 IS NULL THEN '' ELSE TT.名称 END [棟名] " + Environment.NewLine
                strRet += ", CASE WHEN TH.名称 IS NULL THEN '' ELSE TH.名称 END [部屋名] " + Environment.NewLine
                strRet += ", CASE WHEN SP.疾病番号 IS NULL THEN '' ELSE SP.疾病名 END [疾病名] " + Environment.NewLine
                strRet += ", CASE WHEN MNGS.料理名 IS NULL THEN '' ELSE MNGS.料理名 END [主食朝] " + Environment.NewLine
                strRet += ", CASE WHEN LNCS.料理名 IS NULL THEN '' ELSE LNCS.料理名 END [主食昼] " + Environment.NewLine
                strRet += ", CASE WHEN DNRS.料理名 IS NULL THEN '' ELSE DNRS.料理名 END [主食夕] " + Environment.NewLine
                ' Values outside 0–4 fall through the CASE, which has no ELSE, and give NULL.
                strRet += ", CASE JR.献立枝番 WHEN 0 THEN '基本ﾒﾆｭｰ' WHEN 1 THEN '選択１' WHEN 2 THEN '選択２' WHEN 3 THEN '選択３' WHEN 4 THEN '選択４' END [選択メニュー] " + Environment.NewLine
                ' Likewise, levels outside 0–3 give NULL.
                strRet += ", CASE JR.身体活動レベル WHEN 0 THEN '' WHEN 1 THEN '低い' WHEN 2 THEN '普通' WHEN 3 THEN '高い' END [身体活動レベル名] " + Environment.NewLine
                'アレルギー項目コード1～6の名称
                For intAlr As Integer = 1 To 6
                    ' For intAlr 2 this emits "... AK2.アレルギー項目名 END [アレルギー項目名2]".
                    strRet += String.Format(", CASE WHEN AK{0}.アレルギー項目コード IS NULL THEN '' ELSE AK{0}.アレルギー項目名 END [アレルギー項目名{0}] ", intAlr) + Environment.NewLine
                Next
                strRet += "FROM T_個人履歴 JR " + Environment.NewLine
                ' The personal-info join is INNER, so history rows with no M_個人情報 row are dropped.
                strRet += "INNER JOIN M_個人情報 JJ ON JJ.施設番号 = JR.施設番号 AND JJ.個人コード = JR.個人コード " + Environment.NewLine
                strRet += "INNER JOIN M_個人処理区分 JS ON JS.個人処理区分 = JR.個人処理区分 " + Environment.NewLine
                For intAlr As Integer = 1 To 6
                    ' The "> 0" condition means code 0 never matches, so an empty allergy slot
                    ' yields ''.
                    strRet += String.Format("LEFT JOIN M_アレルギー項目 AK{0} ON AK{0}.アレルギー項目コード = JR.アレルギー項目コード{0} AND AK{0}.アレルギー項目コード > 0 ", intAlr) + Environment.NewLine
                Next
                ' The time-class join is also INNER, so history rows with an unknown time class
                ' are dropped.
                strRet += "INNER JOIN M_時間区分 MJ ON MJ.時間区分 = JR.時間区分 " + Environment.NewLine
                strRet += "LEFT JOIN M_食種 SY ON SY.食種区分 = JR.食種区分 " + Environment.NewLine
                strRet += "LEFT JOIN M_調理形状 TK ON TK.調理形状番号 = JR.調理形状番号 " + Environment.NewLine
                strRet += "LEFT JOIN M_入所者区分 NY ON NY.入所者区分 = JR.入所者区分 " + Environment.NewLine
                ' The building name comes from the M_棟 row with 部屋番号 0. The room name comes from
                ' the row with the history's room number.
                strRet += "LEFT JOIN M_棟 TT ON TT.棟番号 = JR.棟番号 AND TT.部屋番号 = 0 " + Environment.NewLine
                strRet += "LEFT JOIN M_棟 TH ON TH.棟番号 = JR.棟番号 AND TH.部屋番号 = JR.部屋番号 " + Environment.NewLine
                strRet += "LEFT JOIN M_疾病 SP ON SP.疾病番号 = JR.疾病番号 " + Environment.NewLine
                ' Staple dishes are looked up in M_料理 at 食種区分 0 and 代替番号 0, once for each meal.
                strRet += "LEFT JOIN M_料理 MNGS ON MNGS.調理形態大分類 = JR.調理形態大分類朝 AND MNGS.調理形態小分類 = JR.調理形態小分類朝 AND MNGS.食種区分 = 0 AND MNGS.代替番号 = 0 AND MNGS.料理番号 = JR.料理番号朝 " + Environment.NewLine
                strRet += "LEFT JOIN M_料理 LNCS ON LNCS.調理形態大分類 = JR.調理形態大分類昼 AND LNCS.調理形態小分類 = JR.調理形態小分類昼 AND LNCS.食種区分 = 0 AND LNCS.代替番号 = 0 AND LNCS.料理番号 = JR.料理番号昼 " + Environment.NewLine
                strRet += "LEFT JOIN M_料理 DNRS ON DNRS.調理形態大分類 = JR.調理形態大分類夕 AND DNRS.調理形態小分類 = JR.調理形態小分類夕 AND DNRS.食種区分 = 0 AND DNRS.代替番号 = 0 AND DNRS.料理番号 = JR.料理番号夕 " + Environment.NewLine
                strRet += "{0} ORDER BY JR.施設番号, JR.時間区分, JR.棟番号, JR.部屋番号, JJ.フリガナ, JR.個人コード, JR.個人処理区分" + Environment.NewLine
                ' Only "T_個人履歴." with the trailing dot is rewritten to "JR.".
                strRet = String.Format(strRet, strpub_Where.Replace("T_個人履歴.", "JR."))

            Case clsEnum.e_data_kind.p_Print101_yti
                ' The (time class, branch) pairs of the planned menus; rows of one pair arrive together.
                strRet = "SELECT KT.時間区分, KT.献立枝番, KT.献立日 FROM T_献立予定 KT {0} ORDER BY KT.時間区分, KT.献立枝番, KT.献立日" + Environment.NewLine
                ' Only the where is used.
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print102_yti
                ' Planned dishes with the time and branch names, grouped by time class, branch and date.
                strRet = "SELECT KR.献立日, KR.時間区分, KR.献立枝番, KR.料理番号, KR.料理名, JKN.時間区分略称, ED.献立枝番名 " + Environment.NewLine
                strRet += "FROM T_献立予定料理 KR " + Environment.NewLine
                ' The name joins are LEFT JOINs, so a missing name gives NULL.
                strRet += "LEFT JOIN M_時間区分 JKN ON JKN.時間区分 = KR.時間区分 " + Environment.NewLine
                strRet += "LEFT JOIN M_献立枝番 ED ON ED.献立枝番 = KR.献立枝番 " + Environment.NewLine
                strRet += "{0} ORDER BY KR.時間区分, KR.献立枝番, KR.献立日, KR.料理番号" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print103_yti, clsEnum.e_data_kind.p_Print103_jsk
                ' Foods per day and time class with the composition code of the group in the first
                ' flag field and the total amount used over the five classes.
                strRet = "SELECT KS.献立日, KS.時間区分, KS.食品群, KS.食品コード, KS.食品枝番, KS.一人分量g1 [一人分量g], KS.使用量単価 " + Environment.NewLine
                ' Total usage adds the five usage columns of the food row.
                strRet += ", KS.使用量1 + KS.使用量2 + KS.使用量3 + KS.使用量4 + KS.使用量5 [合計使用量] " + Environment.NewLine
                ' The code is -1 when the food has no assignment in the chosen group.
                strRet += ", CASE WHEN SKW.食品構成コード IS NULL THEN -1 ELSE SKW.食品構成コード END [食品構成コード] " + Environment.NewLine
                strRet += ", CASE WHEN SM.戻し率 IS NULL THEN 1 ELSE SM.戻し率 END [戻し率] " + Environment.NewLine
                strRet += ", CASE WHEN SM.課税区分 IS NULL THEN 0 ELSE SM.課税区分 END [課税区分] " + Environment.NewLine
                strRet += ", CASE WHEN SM.消費税率区分 IS NULL THEN 0 ELSE SM.消費税率区分 END [消費税率区分] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS(SELECT FS.食品群 FROM M_複合食品 FS WHERE KS.食品群 = FS.食品群 AND KS.食品コード = FS.食品コード AND KS.食品枝番 = FS.食品枝番) THEN '1' ELSE '0' END [複合食品存在フラグ] " + Environment.NewLine
                ' {1} is the plan or actual food table, chosen by kind.
                strRet += "FROM {1} KS " + Environment.NewLine
                strRet += "LEFT JOIN M_食品 SM ON KS.食品群 = SM.食品群 AND KS.食品コード = SM.食品コード AND KS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                ' {2} is Val of the first flag field. "3" gives 3, and an empty field gives 0.
                strRet += "LEFT JOIN M_食品構成割当 SKW ON KS.食品群 = SKW.食品群 AND KS.食品コード = SKW.食品コード AND KS.食品枝番 = SKW.食品枝番 AND SKW.食品構成グループコード = {2} " + Environment.NewLine
                strRet += "{0} ORDER BY KS.献立日, KS.時間区分, KS.食種区分, KS.料理番号, KS.連番" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where, IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print103_jsk, "T_献立実績食品", "T_献立予定食品"), Val(strArrFlg(0)))

            Case clsEnum.e_data_kind.p_Print104_yti, clsEnum.e_data_kind.p_Print104_jsk
                ' Meal-count rows of the facility's meal types; the caller only tests for any row.
                strRet = "SELECT {1}.献立日, {1}.時間区分 FROM {2} {1} " + Environment.NewLine
                ' The where follows the INNER JOIN directly and becomes the statement's WHERE. It
                ' may name the meal-count table by its full name, because that name was already
                ' rewritten to SY or SJ.
                strRet += "INNER JOIN M_施設食種 ON M_施設食種.施設番号 = {1}.施設番号 AND M_施設食種.食種区分 = {1}.食種区分 {0}" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where, IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print104_jsk, "SJ", "SY"), IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print104_jsk, "T_食数実績", "T_食数予定"))

            Case clsEnum.e_data_kind.p_Print105_khn
                ' Base-menu foods with the dish, food and meal-type names, the first portion and its unit name and the allergy flags.
                strRet = "SELECT KBS.*, KBR.料理名, SM.呼び名, SKS.食種名, KBS.一人分量1 [一人分量], KBS.一人分量g1 [一人分量g] " + Environment.NewLine
                ' There is no ELSE, so a non-pack row with a unit code outside 1–4 gets NULL.
                strRet += ", CASE WHEN KBS.個付フラグ = 1 THEN KZT.個付単位名 WHEN KBS.一人分量単位 = 1 THEN SM.単位1 WHEN KBS.一人分量単位 = 2 THEN SM.単位2 " + Environment.NewLine
                strRet += "  WHEN KBS.一人分量単位 = 3 THEN SM.単位3 WHEN KBS.一人分量単位 = 4 THEN SM.単位4 END [一人分量単位名] " + Environment.NewLine
                ' This allergy flag does not consult M_アレルギー項目, so every allergen row counts,
                ' unlike the allergy flags of the food queries above.
                strRet += ", CASE WHEN EXISTS (SELECT * FROM M_アレルギー食品 AL WHERE AL.食品群 = KBS.食品群 AND AL.食品コード = KBS.食品コード AND AL.食品枝番 = KBS.食品枝番) THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS (SELECT * FROM M_複合食品 FS INNER JOIN M_アレルギー食品 AL ON AL.食品群 = FS.構成食品群 AND AL.食品コード = FS.構成食品コード AND AL.食品枝番 = FS.構成食品枝番 " + Environment.NewLine
                strRet += "  WHERE FS.食品群 = KBS.食品群 AND FS.食品コード = KBS.食品コード AND FS.食品枝番 = KBS.食品枝番) THEN '1' ELSE '0' END [複合食品アレルギーフラグ] FROM T_献立基本食品 KBS " + Environment.NewLine
                ' The dish join is INNER, so foods without a dish row are dropped.
                strRet += "INNER JOIN T_献立基本料理 KBR ON KBR.献立原案番号 = KBS.献立原案番号 AND KBR.献立年月 = KBS.献立年月 AND KBR.時間区分 = KBS.時間区分 AND KBR.食種区分 = KBS.食種区分 AND KBR.献立枝番 = KBS.献立枝番 AND KBR.献立番号 = KBS.献立番号 AND KBR.料理番号 = KBS.料理番号 " + Environment.NewLine
                strRet += "LEFT JOIN M_食品 SM ON KBS.食品群 = SM.食品群 AND KBS.食品コード = SM.食品コード AND KBS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "LEFT JOIN M_食種 SKS ON SKS.食種区分 = KBS.食種区分 LEFT JOIN M_個付単位 KZT ON KZT.個付単位コード = KBS.一人分量単位 " + Environment.NewLine
                strRet += "{0} ORDER BY KBS.献立番号, KBS.食種区分, KBS.時間区分, KBS.献立枝番, KBS.料理番号, KBS.料理内表示番号, KBS.連番" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print112_yti, clsEnum.e_data_kind.p_Print133
                ' Deliveries per supplier and date of the facilities in an order group; MS is M_施設.
                strRet = "SELECT KS.納品日, KS.納品業者コード, GYO.業者名, SM.呼び名 [食品名], KS.食品群, KS.食品コード, KS.食品枝番 " + Environment.NewLine
                ' The five delivered quantities are returned side by side.
                strRet += ", KS.納品量, KS.納品量2, KS.納品量3, KS.納品量4, KS.納品量5, KS.納品量単位, KS.納品単価, SM.課税区分, SM.消費税率区分 " + Environment.NewLine
                strRet += ", CASE KS.納品量単位 WHEN 1 THEN SM.単位1 WHEN 2 THEN SM.単位2 WHEN 3 THEN SM.単位3 WHEN 4 THEN SM.単位4 ELSE '' END [納品量単位名] " + Environment.NewLine
                strRet += ", CASE KS.納品量単位 WHEN 1 THEN SM.換算1 WHEN 2 THEN SM.換算2 WHEN 3 THEN SM.換算3 WHEN 4 THEN SM.換算4 ELSE 0 END [納品量換算] " + Environment.NewLine
                ' M_施設 is an INNER JOIN aliased MS, so the where can restrict rows by facility
                ' columns.
                strRet += "FROM T_献立予定食品 KS INNER JOIN M_施設 MS ON MS.施設番号 = KS.施設番号 " + Environment.NewLine
                strRet += "INNER JOIN M_食品 SM ON KS.食品群 = SM.食品群 AND KS.食品コード = SM.食品コード AND KS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "LEFT JOIN M_業者 GYO ON GYO.業者コード = KS.納品業者コード " + Environment.NewLine
                ' No status clause is added.
                strRet += "{0} ORDER BY KS.納品業者コード, KS.納品日, KS.食品群, KS.食品コード, KS.食品枝番" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print127
                ' Carry-over (day 00) and stocktake (day 99) rows of T_在庫 with the daily movements of
                ' the work table between them, per food in date order.
                strRet = "SELECT Z.*, SM.呼び名, SM.単位1, SM.単位2, SM.単位3, SM.単位4, SM.換算1, SM.換算2, SM.換算3, SM.換算4 " + Environment.NewLine
                strRet += ", SM.単価1, SM.単価2, SM.単価3, SM.単価4, SM.ロット単位1, SM.ロット単位2, SM.ロット単位3, SM.ロット単位4 FROM ( " + Environment.NewLine
                ' The first part of the UNION reads T_在庫 filtered by {0}. Its purchase and issue
                ' columns are fixed at 0.
                strRet += "SELECT T_在庫.食品群, T_在庫.食品コード, T_在庫.食品枝番, T_在庫.年月日, T_在庫.在庫単位, T_在庫.在庫量g [在庫調整量g] " + Environment.NewLine
                strRet += ", 0 [購入量g_入所者], 0 [購入量g_職員], 0 [払出量g_入所者], 0 [払出量g_職員] FROM T_在庫 {0} " + Environment.NewLine
                ' The second part reads the work table under the pub_strWkPlace prefix, with no
                ' filter. UNION column names come from the first SELECT, so 在庫調整量 appears under
                ' the name 在庫調整量g.
                strRet += "UNION ALL SELECT 食品群, 食品コード, 食品枝番, 年月日, 在庫単位, 在庫調整量, 購入量g_入所者, 購入量g_職員, 払出量g_入所者, 払出量g_職員 FROM {1}W_在庫集計 " + Environment.NewLine
                ' The food master join is INNER, so stock rows without a master row are dropped.
                strRet += ") Z INNER JOIN M_食品 SM ON Z.食品群 = SM.食品群 AND Z.食品コード = SM.食品コード AND Z.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "ORDER BY Z.食品群, Z.食品コード, Z.食品枝番, Z.年月日" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where, clsShard.pub_strWkPlace)

            Case clsEnum.e_data_kind.p_Print147
                ' Cooking counts per resident class of one facility for every cooking form
                ' (小分類 <> 0), with the major and minor form names; a form without a row counts 0.
                strRet = "SELECT CK.調理形態大分類, CK.調理形態小分類, CK.表示順, CKD.調理形態表示名 [大分類名], CK.調理形態表示名 [小分類名] " + Environment.NewLine
                ' For intNo 3 this emits "CASE WHEN SC.食数3 IS NULL THEN 0 ELSE SC.食数3 END [食数3]".
                For intNo As Integer = 1 To 5
                    strRet += ", CASE WHEN SC.食数" & intNo & " IS NULL THEN 0 ELSE SC.食数" & intNo & " END [食数" & intNo & "] " + Environment.NewLine
                Next
                strRet += "FROM M_調理形態 CK " + Environment.NewLine
                strRet += "LEFT JOIN M_調理形態 CKD ON CKD.調理形態大分類 = CK.調理形態大分類 AND CKD.調理形態小分類 = 0 " + Environment.NewLine
                ' {0} follows "SC." directly. The first where field, trimmed, must be one
                ' condition naming an SC column without its alias; "施設番号 = 1" gives "SC.施設番号 = 1".
                ' It sits in the ON clause, so forms without a count row still appear.
                strRet += "LEFT JOIN M_施設調理食数 SC ON SC.調理形態大分類 = CK.調理形態大分類 AND SC.調理形態小分類 = CK.調理形態小分類 AND SC.{0} " + Environment.NewLine
                strRet += "WHERE CK.調理形態小分類 <> 0 ORDER BY CK.表示順, CK.調理形態大分類, CK.調理形態小分類" + Environment.NewLine
                ' The raw first where field is used, not strpub_Where, so no "WHERE" keyword and
                ' no alias rewrite apply.
                strRet = String.Format(strRet, strWhejor(0).Trim)

            Case clsEnum.e_data_kind.p_Print113_yti, clsEnum.e_data_kind.p_Print113_jsk, clsEnum.e_data_kind.p_Print132_yti, clsEnum.e_data_kind.p_Print132_jsk
                ' Cost (使用量n × 使用量単価) per resident class n, per day, time, meal type and tax class.
                ' For 113, 食種 is 0 for every meal type but the one in the first flag field.
                strRet = "SELECT KS.献立日, KS.献立枝番, KS.時間区分, {1} [食種], SM.課税区分, SM.消費税率区分 " + Environment.NewLine
                For intNo As Integer = 1 To 5
                    ' Each line cost is rounded to 2 places before the sum.
                    strRet += ", SUM(ROUND(KS.使用量" & intNo & " * KS.使用量単価, 2)) [使用量集計" & intNo & "] " + Environment.NewLine
                Next
                strRet += "FROM {2} KS INNER JOIN M_食品 SM ON KS.食品群 = SM.食品群 AND KS.食品コード = SM.食品コード AND KS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                ' KS.食種区分 is grouped even when 食種 shows 0, so the 113 kinds still return one row
                ' per meal type.
                strRet += "{0} GROUP BY KS.献立日, KS.献立枝番, KS.時間区分, KS.食種区分, SM.課税区分, SM.消費税率区分 ORDER BY KS.献立日, KS.食種区分" + Environment.NewLine
                ' For p_Print113 with a first flag of "2", 食種 becomes "CASE WHEN KS.食種区分 = 2 THEN
                ' KS.食種区分 ELSE 0 END".
                strRet = String.Format(strRet, strpub_Where, _
                    IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print113_yti OrElse emGyoumuKind = clsEnum.e_data_kind.p_Print113_jsk, "CASE WHEN KS.食種区分 = " & Val(strArrFlg(0)) & " THEN KS.食種区分 ELSE 0 END", "KS.食種区分"), _
                    IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print113_jsk OrElse emGyoumuKind = clsEnum.e_data_kind.p_Print132_jsk, "T_献立実績食品", "T_献立予定食品"))

            Case clsEnum.e_data_kind.p_Print116_yti, clsEnum.e_data_kind.p_Print116_jsk
                ' Food rows per day and time with the usage and cost (使用量計算n) of each resident class.
                strRet = "SELECT KS.献立日, KS.時間区分, KS.食種区分, KS.食品群, KS.食品コード, KS.食品枝番, KS.使用量単位, SM.呼び名, SM.課税区分, SM.消費税率区分 " + Environment.NewLine
                ' fncTaniCase("KS.使用量単位", "単位", "''") yields "CASE KS.使用量単位 WHEN 1 THEN SM.単位1 ...
                ' WHEN 4 THEN SM.単位4 ELSE '' END".
                strRet += ", " + fncTaniCase("KS.使用量単位", "単位", "''") + " [使用量単位名] " + Environment.NewLine
                For intNo As Integer = 1 To 5
                    ' Each of the five classes gets its raw usage and its rounded cost.
                    strRet += ", KS.使用量" & intNo & ", ROUND(KS.使用量" & intNo & " * KS.使用量単価, 2) [使用量計算" & intNo & "] " + Environment.NewLine
                Next
                strRet += "FROM {1} KS INNER JOIN M_食品 SM ON KS.食品群 = SM.食品群 AND KS.食品コード = SM.食品コード AND KS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "{0} ORDER BY KS.献立日, KS.時間区分, KS.食種区分, KS.料理番号, KS.連番" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where, IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print116_jsk, "T_献立実績食品", "T_献立予定食品"))

            Case clsEnum.e_data_kind.p_Print131_yti, clsEnum.e_data_kind.p_Print131_jsk
                ' Total usage per food, usage unit and unit price over the period; the plan where
                ' names the food table UC, the actual one T_献立実績食品 (KS here).
                strRet = "SELECT U.*, SM.呼び名 [食品名], SM.規格, SM.廃棄率, " + fncTaniCase("U.使用量単位", "単位", "''") + " [使用量単位名] " + Environment.NewLine
                ' 内容量 picks 換算1–4 by unit, and 0 for any other code.
                strRet += ", " + fncTaniCase("U.使用量単位", "換算", "0") + " [内容量] FROM ( " + Environment.NewLine
                strRet += "SELECT {2}.食品群, {2}.食品コード, {2}.食品枝番, {2}.使用量単位, {2}.使用量単価 " + Environment.NewLine
                ' {1} is the table and {2} the alias (KS or UC), so the where must use the alias
                ' expected for the kind.
                strRet += ", SUM({2}.使用量1 + {2}.使用量2 + {2}.使用量3 + {2}.使用量4 + {2}.使用量5) [合計使用量] FROM {1} {2} {0} " + Environment.NewLine
                strRet += "GROUP BY {2}.食品群, {2}.食品コード, {2}.食品枝番, {2}.使用量単位, {2}.使用量単価) U " + Environment.NewLine
                strRet += "INNER JOIN M_食品 SM ON U.食品群 = SM.食品群 AND U.食品コード = SM.食品コード AND U.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "ORDER BY U.食品群, U.食品コード, U.食品枝番, U.使用量単位" + Environment.NewLine
                ' The table and alias are chosen by the same kind test.
                strRet = String.Format(strRet, strpub_Where, IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print131_jsk, "T_献立実績食品", "T_献立予定食品"), _
                                       IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print131_jsk, "KS", "UC"))

            Case clsEnum.e_data_kind.p_Print138, clsEnum.e_data_kind.p_Print140
                ' One resident's meals from the day work table (WK) with the names of building,
                ' room, meal type, staple dish and allergy items.
                strRet = "SELECT WK.献立日, WK.時間区分, WK.食種区分, WK.棟番号, WK.部屋番号, WK.主食特記事項, CASE WHEN SY.表示順 IS NULL THEN 0 ELSE SY.表示順 END [食種表示順] " + Environment.NewLine
                strRet += ", CASE WHEN TT.名称 IS NULL THEN '' ELSE TT.名称 END [棟名], CASE WHEN TH.名称 IS NULL THEN '' ELSE TH.名称 END [部屋名] " + Environment.NewLine
                strRet += ", CASE WHEN SY.食種名 IS NULL THEN '' ELSE SY.食種名 END [食種名], CASE WHEN RM.料理名 IS NULL THEN '' ELSE RM.料理名 END [主食料理名] " + Environment.NewLine
                For intNo As Integer = 1 To 6
                    strRet += ", WK.特記事項" & intNo & ", CASE WHEN A" & intNo & ".アレルギー項目名 IS NULL THEN '' ELSE A" & intNo & ".アレルギー項目名 END [アレルギー項目" & intNo & "] " + Environment.NewLine
                Next
                ' The work-table prefix sits inside the brackets together with the table name.
                strRet += "FROM [{1}W_個人献立] WK " + Environment.NewLine
                strRet += "LEFT JOIN M_棟 TT ON TT.施設番号 = WK.施設番号 AND TT.棟番号 = WK.棟番号 AND TT.部屋番号 = 0 " + Environment.NewLine
                strRet += "LEFT JOIN M_棟 TH ON TH.施設番号 = WK.施設番号 AND TH.棟番号 = WK.棟番号 AND TH.部屋番号 = WK.部屋番号 " + Environment.NewLine
                ' Meal-type names come from the facility-specific M_施設食種.
                strRet += "LEFT JOIN M_施設食種 SY ON SY.施設番号 = WK.施設番号 AND SY.食種区分 = WK.食種区分 " + Environment.NewLine
                strRet += "LEFT JOIN M_料理 RM ON RM.調理形態大分類 = WK.調理形態大分類 AND RM.調理形態小分類 = WK.調理形態小分類 AND RM.食種区分 = 0 AND RM.代替番号 = 0 AND RM.料理番号 = WK.料理番号 " + Environment.NewLine
                For intNo As Integer = 1 To 6
                    strRet += "LEFT JOIN M_アレルギー項目 A" & intNo & " ON A" & intNo & ".アレルギー項目コード = WK.アレルギー項目コード" & intNo & " AND A" & intNo & ".アレルギー項目コード > 0 " + Environment.NewLine
                Next
                strRet += "{0} ORDER BY WK.献立日, WK.時間区分" + Environment.NewLine
                ' {1} is the work-table prefix.
                strRet = String.Format(strRet, strpub_Where, clsShard.pub_strWkPlace)

            Case clsEnum.e_data_kind.p_Print136
                ' Height and weight of one resident by date; the where fields (resident, months) are
                ' joined with AND.
                strRet = "SELECT A.* FROM M_個人測定結果 A WHERE {0} ORDER BY A.年月日" + Environment.NewLine
                ' Blank fields are dropped and the rest are joined with AND, so fields " ", "a"
                ' and "b" give "a AND b". WHERE is always emitted, so at least one field must be
                ' non-blank. These are raw fields, not the alias-rewritten common where.
                strRet = String.Format(strRet, String.Join(" AND ", Array.FindAll(strWhejor, Function(w) w.Trim <> "")))

            Case clsEnum.e_data_kind.p_Print146_yti
                ' Planned foods (pack base rows) with dish, food and meal-type names and allergy flags.
                strRet = "SELECT KS.献立日, KS.時間区分, KS.食種区分, KS.料理番号, KR.料理名, SM.呼び名, KS.一人分量1 [一人分量], KS.一人分量g1 [一人分量g] " + Environment.NewLine
                strRet += ", CASE WHEN SKS.食種名 IS NULL THEN '' ELSE SKS.食種名 END [食種名] " + Environment.NewLine
                ' Pack rows take the pack unit name. Other rows use fncTaniCase, which gives ''
                ' for any other code.
                strRet += ", CASE WHEN KS.個付フラグ = 1 THEN (CASE WHEN KZT.個付単位名 IS NULL THEN '' ELSE KZT.個付単位名 END) ELSE " + fncTaniCase("KS.一人分量単位", "単位", "''") + " END [一人分量単位名] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS(SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード = MA.アレルギー項目コード AND AK.表示フラグ = 1 " + Environment.NewLine
                strRet += "  WHERE KS.食品群 = MA.食品群 AND KS.食品コード = MA.食品コード AND KS.食品枝番 = MA.食品枝番) THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS(SELECT MA.アレルギー項目コード FROM M_複合食品 FS INNER JOIN M_アレルギー食品 MA ON MA.食品群 = FS.構成食品群 AND MA.食品コード = FS.構成食品コード AND MA.食品枝番 = FS.構成食品枝番 " + Environment.NewLine
                strRet += "  INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード = MA.アレルギー項目コード AND AK.表示フラグ = 1 " + Environment.NewLine
                strRet += "  WHERE KS.食品群 = FS.食品群 AND KS.食品コード = FS.食品コード AND KS.食品枝番 = FS.食品枝番) THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " + Environment.NewLine
                strRet += "FROM T_献立予定食品 KS " + Environment.NewLine
                strRet += "INNER JOIN T_献立予定料理 KR ON KR.施設番号 = KS.施設番号 AND KR.時間区分 = KS.時間区分 AND KR.食種区分 = KS.食種区分 AND KR.献立枝番 = KS.献立枝番 AND KR.献立日 = KS.献立日 AND KR.料理番号 = KS.料理番号 " + Environment.NewLine
                strRet += "LEFT JOIN M_食品 SM ON KS.食品群 = SM.食品群 AND KS.食品コード = SM.食品コード AND KS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "LEFT JOIN M_食種 SKS ON SKS.食種区分 = KS.食種区分 " + Environment.NewLine
                strRet += "LEFT JOIN M_個付単位 KZT ON KZT.個付単位コード = KS.一人分量単位 " + Environment.NewLine
                ' A where must be supplied, because the pack filter follows it with AND.
                strRet += "{0} AND KS.個付番号 = 0 ORDER BY KS.献立日, KS.食種区分, KS.時間区分, KS.料理番号, KS.料理内表示番号, KS.連番" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print148_yti, clsEnum.e_data_kind.p_Print149_yti
                ' Planned menus (148) or dishes (149) with the facility's meal-type order; the first
                ' flag field "order:食種区分" sorts by meal type first, anything else by time class.
                Dim strTbl As String = IIf(emGyoumuKind = clsEnum.e_data_kind.p_Print148_yti, "KT", "KR")
                strRet = "SELECT {1}.*, CASE WHEN SSY.表示順 IS NULL THEN 0 ELSE SSY.表示順 END [表示順] " + Environment.NewLine
                If strTbl = "KT" Then
                    strRet += "FROM T_献立予定 KT " + Environment.NewLine
                Else
                    strRet += ", CASE WHEN SSY.食種名 IS NULL THEN '' ELSE SSY.食種名 END [食種名], JKN.時間区分略称, JKN.時間区分名正式, ED.献立枝番名 FROM T_献立予定料理 KR " + Environment.NewLine
                    strRet += "LEFT JOIN M_時間区分 JKN ON JKN.時間区分 = KR.時間区分 LEFT JOIN M_献立枝番 ED ON ED.献立枝番 = KR.献立枝番 " + Environment.NewLine
                End If
                strRet += "LEFT JOIN M_施設食種 SSY ON SSY.施設番号 = {1}.施設番号 AND SSY.食種区分 = {1}.食種区分 " + Environment.NewLine
                ' Dish rows get 料理番号 as the final key.
                strRet += "{0} ORDER BY {2}, {1}.献立枝番, {1}.献立日" + IIf(strTbl = "KR", ", KR.料理番号", "") + Environment.NewLine
                ' For 149 with "order:食種区分", {2} becomes "SSY.表示順, KR.食種区分, KR.時間区分". Otherwise it
                ' becomes "KR.時間区分, SSY.表示順, KR.食種区分".
                strRet = String.Format(strRet, strpub_Where, strTbl, String.Format(IIf(strArrFlg(0) = "order:食種区分", "SSY.表示順, {0}.食種区分, {0}.時間区分", "{0}.時間区分, SSY.表示順, {0}.食種区分"), strTbl))

            Case clsEnum.e_data_kind.p_Print150_yti
                ' Planned servings per dish and day, summed over the resident classes listed in the
                ' flag fields, with the display name of the major cooking form.
                Dim strSks As String = ""
                ' Each flag field from 1 to 5 adds a term. Flags "1" and "3" give " + KR.食数1 +
                ' KR.食数3", so the sum reads SUM(0 + KR.食数1 + KR.食数3). Out-of-range or non-numeric
                ' fields add nothing, and no such flags gives SUM(0).
                For Each strNo As String In strArrFlg
                    If Val(strNo) >= 1 AndAlso Val(strNo) <= 5 Then strSks += " + KR.食数" & Val(strNo)
                Next
                strRet = "SELECT KR.献立日, KR.調理形態大分類, KR.調理形態小分類, KR.料理名, MAX(CKD.調理形態表示名) [調理形態表示名], SUM(0{1}) [食数] " + Environment.NewLine
                strRet += "FROM T_献立予定料理 KR LEFT JOIN M_調理形態 CKD ON CKD.調理形態大分類 = KR.調理形態大分類 AND CKD.調理形態小分類 = 0 " + Environment.NewLine
                ' A dish is identified by its cooking class and name. The same dish on two days
                ' gives two rows, with the date as the last sort key.
                strRet += "{0} GROUP BY KR.献立日, KR.調理形態大分類, KR.調理形態小分類, KR.料理名 ORDER BY KR.調理形態大分類, KR.調理形態小分類, KR.料理名, KR.献立日" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where, strSks)

            Case clsEnum.e_data_kind.p_Print119_khn
                ' Base-menu foods per menu number with the composition code of the group in the
                ' first flag field.
                strRet = "SELECT KBS.献立番号, KBS.食品群, KBS.食品コード, KBS.食品枝番, KBS.一人分量g1 [一人分量g] " + Environment.NewLine
                strRet += ", CASE WHEN SKW.食品構成コード IS NULL THEN -1 ELSE SKW.食品構成コード END [食品構成コード], CASE WHEN SM.戻し率 IS NULL THEN 1 ELSE SM.戻し率 END [戻し率] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS(SELECT FS.食品群 FROM M_複合食品 FS WHERE KBS.食品群 = FS.食品群 AND KBS.食品コード = FS.食品コード AND KBS.食品枝番 = FS.食品枝番) THEN '1' ELSE '0' END [複合食品存在フラグ] " + Environment.NewLine
                strRet += "FROM T_献立基本食品 KBS " + Environment.NewLine
                strRet += "LEFT JOIN M_食品 SM ON KBS.食品群 = SM.食品群 AND KBS.食品コード = SM.食品コード AND KBS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "LEFT JOIN M_食品構成割当 SKW ON KBS.食品群 = SKW.食品群 AND KBS.食品コード = SKW.食品コード AND KBS.食品枝番 = SKW.食品枝番 AND SKW.食品構成グループコード = {1} " + Environment.NewLine
                strRet += "{0} ORDER BY KBS.献立番号, KBS.時間区分, KBS.料理番号, KBS.連番" + Environment.NewLine
                ' {1} is Val of the first flag field, the group code.
                strRet = String.Format(strRet, strpub_Where, Val(strArrFlg(0)))

            Case clsEnum.e_data_kind.p_Print120_khn
                ' The base-menu numbers that have dishes.
                strRet = "SELECT DISTINCT KBR.献立番号 FROM T_献立基本料理 KBR {0} ORDER BY KBR.献立番号" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print121
                ' Foods of the dishes with energy (栄養価1) and diabetic exchange units (80 kcal
                ' each). Flags: the date range after 献立日, the dish table, the food table.
                strRet = "SELECT KR.施設番号, KR.献立日, KR.時間区分, KR.食種区分, KR.献立枝番, KR.料理番号, KR.料理名, JKN.時間区分名正式, SM.呼び名, SM.糖尿区分 " + Environment.NewLine
                strRet += ", ROUND(KS.一人分量g1, 2) [ROUND一人分量g1], ROUND(KS.一人分量g1, 1) [ROUND一人分量g1表] " + Environment.NewLine
                ' Energy is 栄養価1 scaled by grams × 0.01. For 栄養価1 350 and 60 g: 350 × 60 × 0.01 =
                ' 210 kcal. The exchange column divides by 80 and rounds to one place, so 2.625
                ' becomes 2.6.
                strRet += ", ROUND(CASE WHEN SS.栄養価1 IS NULL THEN 0 ELSE SS.栄養価1 END * KS.一人分量g1 * 0.01, 0) [ROUNDエネルギーkcal] " + Environment.NewLine
                strRet += ", ROUND(CASE WHEN SS.栄養価1 IS NULL THEN 0 ELSE SS.栄養価1 END * KS.一人分量g1 * 0.01 / 80, 1) [ROUNDエネルギーkcal表] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS(SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード = MA.アレルギー項目コード AND AK.表示フラグ = 1 " + Environment.NewLine
                strRet += "  WHERE KS.食品群 = MA.食品群 AND KS.食品コード = MA.食品コード AND KS.食品枝番 = MA.食品枝番) THEN '1' ELSE '0' END [アレルギーフラグ] " + Environment.NewLine
                strRet += ", CASE WHEN EXISTS(SELECT MA.アレルギー項目コード FROM M_複合食品 FS INNER JOIN M_アレルギー食品 MA ON MA.食品群 = FS.構成食品群 AND MA.食品コード = FS.構成食品コード AND MA.食品枝番 = FS.構成食品枝番 " + Environment.NewLine
                strRet += "  INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード = MA.アレルギー項目コード AND AK.表示フラグ = 1 " + Environment.NewLine
                strRet += "  WHERE KS.食品群 = FS.食品群 AND KS.食品コード = FS.食品コード AND KS.食品枝番 = FS.食品枝番) THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " + Environment.NewLine
                ' {2} and {3} are the dish and food table names from the second and third flag
                ' fields, trimmed. All three flag fields must be sent.
                strRet += "FROM {2} KR INNER JOIN {3} KS ON KS.施設番号 = KR.施設番号 AND KS.時間区分 = KR.時間区分 AND KS.食種区分 = KR.食種区分 AND KS.献立枝番 = KR.献立枝番 AND KS.献立日 = KR.献立日 AND KS.料理番号 = KR.料理番号 " + Environment.NewLine
                strRet += "LEFT JOIN M_食品 SM ON KS.食品群 = SM.食品群 AND KS.食品コード = SM.食品コード AND KS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SM.食品成分群 AND SS.食品成分コード = SM.食品成分コード AND SS.食品成分枝番 = SM.食品成分枝番 " + Environment.NewLine
                strRet += "LEFT JOIN M_時間区分 JKN ON JKN.時間区分 = KR.時間区分 " + Environment.NewLine
                ' {1} is pasted after KR.献立日, so the first flag field must be a complete predicate
                ' tail, such as a BETWEEN range. Only pack base rows are kept.
                strRet += "{0} AND KR.献立日 {1} AND KS.個付番号 = 0 ORDER BY KR.献立日, KR.時間区分, KR.料理番号, KS.料理内表示番号, KS.連番" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where, strArrFlg(0), strArrFlg(1).Trim, strArrFlg(2).Trim)

            Case clsEnum.e_data_kind.p_Print137
                ' One resident's planned foods from the day work table (WK), with the staple dish
                ' and, per allergy item n of the resident, アレルギー有無n = 1 when the food or a
                ' component of it carries that item. Callers cut the text at "ORDER".
                strRet = "SELECT WK.施設番号, WK.献立日, WK.時間区分, WK.食種区分, WK.献立枝番, KR.料理番号 [献立料理番号], KR.料理名, SM.呼び名 " + Environment.NewLine
                strRet += ", KS.食品群, KS.食品コード, KS.食品枝番, KS.一人分量1 [一人分量], KS.一人分量g1 [一人分量g], KS.一人分量単位, " + fncTaniCase("KS.一人分量単位", "単位", "''") + " [一人分量単位名] " + Environment.NewLine
                strRet += ", JKN.時間区分略称, JKN.時間区分名正式, ED.献立枝番名, SKS.食種名, SKS.食種略称, CASE WHEN RM.料理名 IS NULL THEN '' ELSE RM.料理名 END [主食料理名] " + Environment.NewLine
                For intNo As Integer = 1 To 6
                    strRet += ", WK.アレルギー項目コード" & intNo & " " + Environment.NewLine
                    ' アレルギー有無n is 1 when M_アレルギー食品 lists the resident's item n for the food
                    ' itself, or for any of its constituents in M_複合食品.
                    strRet += ", CASE WHEN EXISTS(SELECT MA.食品群 FROM M_アレルギー食品 MA WHERE MA.アレルギー項目コード = WK.アレルギー項目コード" & intNo & " AND ((MA.食品群 = KS.食品群 AND MA.食品コード = KS.食品コード AND MA.食品枝番 = KS.食品枝番) " + Environment.NewLine
                    strRet += "  OR EXISTS(SELECT FS.食品群 FROM M_複合食品 FS WHERE FS.食品群 = KS.食品群 AND FS.食品コード = KS.食品コード AND FS.食品枝番 = KS.食品枝番 AND FS.構成食品群 = MA.食品群 AND FS.構成食品コード = MA.食品コード AND FS.構成食品枝番 = MA.食品枝番))) THEN 1 ELSE 0 END [アレルギー有無" & intNo & "] " + Environment.NewLine
                Next
                strRet += "FROM [{1}W_個人献立] WK " + Environment.NewLine
                strRet += "INNER JOIN T_献立予定料理 KR ON KR.施設番号 = WK.施設番号 AND KR.時間区分 = WK.時間区分 AND KR.食種区分 = WK.食種区分 AND KR.献立枝番 = WK.献立枝番 AND KR.献立日 = WK.献立日 " + Environment.NewLine
                ' The food join keeps only rows with 個付番号 0, one per food line.
                strRet += "INNER JOIN T_献立予定食品 KS ON KS.施設番号 = KR.施設番号 AND KS.時間区分 = KR.時間区分 AND KS.食種区分 = KR.食種区分 AND KS.献立枝番 = KR.献立枝番 AND KS.献立日 = KR.献立日 AND KS.料理番号 = KR.料理番号 AND KS.個付番号 = 0 " + Environment.NewLine
                strRet += "LEFT JOIN M_食品 SM ON KS.食品群 = SM.食品群 AND KS.食品コード = SM.食品コード AND KS.食品枝番 = SM.食品枝番 " + Environment.NewLine
                strRet += "LEFT JOIN M_時間区分 JKN ON JKN.時間区分 = WK.時間区分 LEFT JOIN M_献立枝番 ED ON ED.献立枝番 = WK.献立枝番 LEFT JOIN M_食種 SKS ON SKS.食種区分 = WK.食種区分 " + Environment.NewLine
                ' The staple dish lookup works as in p_Print138.
                strRet += "LEFT JOIN M_料理 RM ON RM.調理形態大分類 = WK.調理形態大分類 AND RM.調理形態小分類 = WK.調理形態小分類 AND RM.食種区分 = 0 AND RM.代替番号 = 0 AND RM.料理番号 = WK.料理番号 " + Environment.NewLine
                strRet += "{0} ORDER BY WK.献立日, WK.時間区分, KR.料理番号, KS.料理内表示番号" + Environment.NewLine
                ' {1} is the work-table prefix.
                strRet = String.Format(strRet, strpub_Where, clsShard.pub_strWkPlace)

            Case clsEnum.e_data_kind.p_Print117
                ' Residents (M_個人情報) with their history rows (JR) in the period and those of the last
                ' change date before it, or one row without 変更日 when none. The header columns come
                ' from the latest admission or change (LH), admission (NY) and measurement (SK) up to
                ' the last day. Flags: " BETWEEN 's' AND 'e' " after 変更日, and " 's' ".
                Dim strUpTo As String = "({0}.{1} " & strArrFlg(0) & " OR {0}.{1} < " & strArrFlg(1) & ")"
                strRet = "SELECT M_個人情報.施設番号, M_個人情報.個人コード, M_個人情報.個人ID, M_個人情報.氏名, M_個人情報.生年月日, NY.入所日 " + Environment.NewLine
                ' 性別 1 and 2 map to labels, and any other value maps to ''.
                strRet += ", CASE M_個人情報.性別 WHEN 1 THEN '男性' WHEN 2 THEN '女性' ELSE '' END [性別名], CASE WHEN SK.身長 IS NULL THEN 0 ELSE SK.身長 END [測定身長], CASE WHEN SK.体重 IS NULL THEN 0 ELSE SK.体重 END [測定体重] " + Environment.NewLine
                strRet += ", LTT.名称 [棟名0], LTH.名称 [部屋名0], LNY.入所者区分名 [入所者区分名0], LTK.調理形状名, CASE LH.身体活動レベル WHEN 1 THEN '低い' WHEN 2 THEN '普通' WHEN 3 THEN '高い' ELSE '' END [身体活動レベル] " + Environment.NewLine
                ' 給食時間毎 is '毎日' only when all seven day flags are '1'.
                strRet += ", CASE WHEN LH.給食曜日 = '1111111' THEN '毎日' ELSE '' END [給食時間毎], JR.変更日, JR.個人処理区分, MJ.時間区分略称, JS.処理名, JS.処理種別, ED.献立枝番名 " + Environment.NewLine
                strRet += ", JNY.入所者区分名, SY.食種名, TT.名称 [棟名], TH.名称 [部屋名], JR.特記事項1, JR.特記事項2, JR.特記事項3, JR.特記事項4, JR.特記事項5, JR.特記事項6 " + Environment.NewLine
                For intNo As Integer = 1 To 7
                    ' For intNo 2 this reads character 2 of LH.給食曜日 into the column [給食時間月], which
                    ' holds '月' when set. It also reads character 2 of JR.給食時間 into [給食時間10].
                    strRet += String.Format(", CASE WHEN SUBSTRING(LH.給食曜日, {0}, 1) = '1' THEN '{1}' ELSE '' END [給食時間{1}], CASE WHEN SUBSTRING(JR.給食時間, {0}, 1) = '1' THEN '{2}' ELSE '' END [給食時間{2}] ", intNo, "日月火水木金土".Substring(intNo - 1, 1), Split("朝,10,昼,３,夕,軽,そ", ",")(intNo - 1)) + Environment.NewLine
                Next
                For intNo As Integer = 1 To 6
                    strRet += ", A" & intNo & ".アレルギー項目名 [アレルギー項目名" & intNo & "]"
                Next
                For Each strTm As String In New String() {"朝", "昼", "夕"}
                    strRet += ", R" & strTm & ".料理名 [主食" & strTm & "], JR.特記事項" & strTm
                Next
                ' NY is the latest admission (区分 1) up to the last day, and its date is returned
                ' as 入所日.
                strRet += Environment.NewLine + "FROM M_個人情報 LEFT JOIN (SELECT N.施設番号, N.個人コード, MAX(N.変更日) [入所日] FROM T_個人履歴 N WHERE N.個人処理区分 = 1 AND " + String.Format(strUpTo, "N", "変更日") + " GROUP BY N.施設番号, N.個人コード) NY " + Environment.NewLine
                strRet += "  ON NY.施設番号 = M_個人情報.施設番号 AND NY.個人コード = M_個人情報.個人コード " + Environment.NewLine
                ' SKD finds the latest measurement date up to the last day, and SK reads that row.
                strRet += "LEFT JOIN (SELECT M.施設番号, M.個人コード, MAX(M.年月日) [年月日] FROM M_個人測定結果 M WHERE " + String.Format(strUpTo, "M", "年月日") + " GROUP BY M.施設番号, M.個人コード) SKD " + Environment.NewLine
                strRet += "  ON SKD.施設番号 = M_個人情報.施設番号 AND SKD.個人コード = M_個人情報.個人コード " + Environment.NewLine
                strRet += "LEFT JOIN M_個人測定結果 SK ON SK.施設番号 = SKD.施設番号 AND SK.個人コード = SKD.個人コード AND SK.年月日 = SKD.年月日 " + Environment.NewLine
                ' For each resident, LH keeps the 区分 1 or 2 row that no other such row in range
                ' follows, comparing by date, then time class, then processing class.
                strRet += "LEFT JOIN (SELECT N.* FROM T_個人履歴 N WHERE N.個人処理区分 IN (1, 2) AND " + String.Format(strUpTo, "N", "変更日") + Environment.NewLine
                strRet += "  AND NOT EXISTS(SELECT P.個人コード FROM T_個人履歴 P WHERE P.施設番号 = N.施設番号 AND P.個人コード = N.個人コード AND P.個人処理区分 IN (1, 2) AND " + String.Format(strUpTo, "P", "変更日") + Environment.NewLine
                strRet += "  AND (P.変更日 > N.変更日 OR (P.変更日 = N.変更日 AND (P.時間区分 > N.時間区分 OR (P.時間区分 = N.時間区分 AND P.個人処理区分 > N.個人処理区分)))))) LH " + Environment.NewLine
                strRet += "  ON LH.施設番号 = M_個人情報.施設番号 AND LH.個人コード = M_個人情報.個人コード " + Environment.NewLine
                strRet += "LEFT JOIN M_棟 LTT ON LTT.施設番号 = LH.施設番号 AND LTT.棟番号 = LH.棟番号 AND LTT.部屋番号 = 0 LEFT JOIN M_棟 LTH ON LTH.施設番号 = LH.施設番号 AND LTH.棟番号 = LH.棟番号 AND LTH.部屋番号 = LH.部屋番号 " + Environment.NewLine
                strRet += "LEFT JOIN M_入所者区分 LNY ON LNY.入所者区分 = LH.入所者区分 LEFT JOIN M_調理形状 LTK ON LTK.調理形状番号 = LH.調理形状番号 " + Environment.NewLine
                ' JR holds the rows of the period and every row on the last change date before it.
                strRet += "LEFT JOIN (SELECT N.* FROM T_個人履歴 N WHERE N.変更日 " + strArrFlg(0) + " OR N.変更日 = (SELECT MAX(P.変更日) FROM T_個人履歴 P WHERE P.施設番号 = N.施設番号 AND P.個人コード = N.個人コード AND P.変更日 < " + strArrFlg(1) + ")) JR " + Environment.NewLine
                strRet += "  ON JR.施設番号 = M_個人情報.施設番号 AND JR.個人コード = M_個人情報.個人コード " + Environment.NewLine
                strRet += "LEFT JOIN M_個人処理区分 JS ON JS.個人処理区分 = JR.個人処理区分 LEFT JOIN M_時間区分 MJ ON MJ.時間区分 = JR.時間区分 LEFT JOIN M_献立枝番 ED ON ED.献立枝番 = JR.献立枝番 " + Environment.NewLine
                strRet += "LEFT JOIN M_入所者区分 JNY ON JNY.入所者区分 = JR.入所者区分 LEFT JOIN M_食種 SY ON SY.食種区分 = JR.食種区分 " + Environment.NewLine
                strRet += "LEFT JOIN M_棟 TT ON TT.施設番号 = JR.施設番号 AND TT.棟番号 = JR.棟番号 AND TT.部屋番号 = 0 LEFT JOIN M_棟 TH ON TH.施設番号 = JR.施設番号 AND TH.棟番号 = JR.棟番号 AND TH.部屋番号 = JR.部屋番号 " + Environment.NewLine
                For intNo As Integer = 1 To 6
                    strRet += "LEFT JOIN M_アレルギー項目 A" & intNo & " ON A" & intNo & ".アレルギー項目コード = JR.アレルギー項目コード" & intNo & " AND A" & intNo & ".アレルギー項目コード > 0 "
                Next
                For Each strTm As String In New String() {"朝", "昼", "夕"}
                    strRet += Environment.NewLine + String.Format("LEFT JOIN M_料理 R{0} ON R{0}.調理形態大分類 = JR.調理形態大分類{0} AND R{0}.調理形態小分類 = JR.調理形態小分類{0} AND R{0}.食種区分 = 0 AND R{0}.代替番号 = 0 AND R{0}.料理番号 = JR.料理番号{0} ", strTm)
                Next
                ' strUpTo was already formatted when it was pasted in, so {0} here is the only
                ' placeholder left.
                strRet += Environment.NewLine + "{0} ORDER BY M_個人情報.個人コード, JR.変更日, JR.時間区分, JR.個人処理区分" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where)

            Case clsEnum.e_data_kind.p_Print118, clsEnum.e_data_kind.p_Print139, clsEnum.e_data_kind.p_Print144
                ' Residents (M_個人情報) with their history rows (JH) up to the last day, or one row with
                ' 履歴存在フラグ 0 when none; 範囲外 is 1 before the first day. Where fields: resident
                ' condition, the same again, first day, last day, 入所者区分 clause. Flag: the ORDER BY.
                strRet = "SELECT JR.* FROM (SELECT M_個人情報.施設番号, M_個人情報.個人コード [個人情報_個人コード], M_個人情報.個人ID [個人情報_個人ID], M_個人情報.氏名, M_個人情報.フリガナ, M_個人情報.性別 " + Environment.NewLine
                ' With 8-digit year-month-day text, the integer difference divided by 10000 gives
                ' whole years, since month and day occupy the last four digits. An empty birth
                ' date gives 0.
                strRet += ", CASE WHEN M_個人情報.生年月日 = '' THEN 0 ELSE (CAST('{1}' AS int) - CAST(M_個人情報.生年月日 AS int)) / 10000 END [年齢] " + Environment.NewLine
                ' 範囲外 flags history rows dated before the first day ({1}).
                strRet += ", CASE WHEN JH.個人コード IS NULL THEN 0 ELSE 1 END [履歴存在フラグ], CASE WHEN JH.変更日 < '{1}' THEN 1 ELSE 0 END [範囲外] " + Environment.NewLine
                strRet += ", JH.変更日, JH.時間区分, JH.食種区分, JH.献立枝番, JH.給食曜日, JH.給食時間, JS.処理名, SY.食種名, SY.食種略称, TK.調理形状名 " + Environment.NewLine
                strRet += ", CASE WHEN JH.個人処理区分 IS NULL THEN 0 ELSE JH.個人処理区分 END [個人処理区分], CASE WHEN JH.調理形状番号 IS NULL THEN 0 ELSE JH.調理形状番号 END [調理形状番号], CASE WHEN SY.治療食 IS NULL THEN 0 ELSE SY.治療食 END [治療食] " + Environment.NewLine
                strRet += ", R朝.料理名 [料理名朝], R昼.料理名 [料理名昼], R夕.料理名 [料理名夕] " + Environment.NewLine
                ' JH holds the rows up to the last day ({2}) that meet the clause from the fifth
                ' where field ({3}). Residents with no such rows still appear through the LEFT
                ' JOIN.
                strRet += "FROM M_個人情報 LEFT JOIN (SELECT * FROM T_個人履歴 WHERE 変更日 <= '{2}' AND {3}) JH ON JH.施設番号 = M_個人情報.施設番号 AND JH.個人コード = M_個人情報.個人コード " + Environment.NewLine
                strRet += "LEFT JOIN M_個人処理区分 JS ON JS.個人処理区分 = JH.個人処理区分 LEFT JOIN M_食種 SY ON SY.食種区分 = JH.食種区分 LEFT JOIN M_調理形状 TK ON TK.調理形状番号 = JH.調理形状番号 "
                For Each strTm As String In New String() {"朝", "昼", "夕"}
                    strRet += Environment.NewLine + String.Format("LEFT JOIN M_料理 R{0} ON R{0}.調理形態大分類 = JH.調理形態大分類{0} AND R{0}.調理形態小分類 = JH.調理形態小分類{0} AND R{0}.食種区分 = 0 AND R{0}.代替番号 = 0 AND R{0}.料理番号 = JH.料理番号{0} ", strTm)
                Next
                strRet += Environment.NewLine + "WHERE {0}) JR {4}" + Environment.NewLine
                ' strWhejor(1) is not used, but indices 0 and 2 to 4 are, so five where fields
                ' must be sent. An empty flag gives the default sort.
                strRet = String.Format(strRet, strWhejor(0).Replace("T_個人履歴.", "JH."), strWhejor(2), strWhejor(3), strWhejor(4).Trim, _
                                       IIf(strArrFlg(0).Trim = "", "ORDER BY JR.個人情報_個人コード, JR.変更日, JR.時間区分", strArrFlg(0)))

            Case clsEnum.e_data_kind.p_Print143
                ' Planned dishes by date and menu branch; 大分類No is the major cooking form (1 = staple).
                strRet = "SELECT KR.献立日, KR.献立枝番, KR.料理番号, KR.料理名, KR.調理形態大分類 [大分類No] FROM T_献立予定料理 KR {0} ORDER BY KR.献立日, KR.献立枝番, KR.料理番号" + Environment.NewLine
                strRet = String.Format(strRet, strpub_Where)

            Case Else

                ' The sisetsu edition passes every other kind, with the already split and
                ' alias-replaced parts, to fncGetSqlSisetu. In other editions an unmatched kind
                ' returns an empty string.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' The arrays and strpub_Where are passed as they stand after the alias
                    ' rewriting above.
                    strRet = fncGetSqlSisetu(emGyoumuKind, strSelectr, strWhejor, strFromr, strArrFlg, strpub_Where)
                End If

        End Select
        Return strRet
    End Function

    ''' <summary>
    ''' 単位別項目の CASE 式（使用量単位などの値 1～4 で M_食品 SM の 単位n・換算n などを選ぶ）
    ''' </summary>
    Private Function fncTaniCase(ByVal prm_strTani As String, ByVal prm_strCol As String, ByVal prm_strElse As String) As String
        ' fncTaniCase("U.使用量単位", "換算", "0") gives "CASE U.使用量単位 WHEN 1 THEN SM.換算1 WHEN 2 THEN
        ' SM.換算2 WHEN 3 THEN SM.換算3 WHEN 4 THEN SM.換算4 ELSE 0 END". The CASE always reads SM, so
        ' the calling query must alias M_食品 as SM.
        Return String.Format("CASE {0} WHEN 1 THEN SM.{1}1 WHEN 2 THEN SM.{1}2 WHEN 3 THEN SM.{1}3 WHEN 4 THEN SM.{1}4 ELSE {2} END", prm_strTani, prm_strCol, prm_strElse)
    End Function

    ''' <summary>
    ''' 施設版SQL取得
    ''' 処理概要 : 個別のSQLを持たない種類は、指定の項目・テーブル・条件から SELECT 文を組み立てる（テーブル指定が無ければ空文字）
    ''' </summary>
    ''' <param name="prm_data_kind">データ種類</param>
    ''' <param name="strPrmSelect">項目（タブ区切りを分けたもの、先頭を使う）</param>
    ''' <param name="strPrmWhere">Where条件（同上）</param>
    ''' <param name="strPrmTblNm">テーブル名（同上）</param>
    ''' <param name="strPrmFlg">フラグ</param>
    ''' <param name="prm_work_where">別名置換済みの共通Where句</param>
    Protected Overridable Function fncGetSqlSisetu(ByVal prm_data_kind As clsEnum.e_data_kind, ByVal strPrmSelect() As String, ByVal strPrmWhere() As String, _
                                                   ByVal strPrmTblNm() As String, ByVal strPrmFlg() As String, ByVal prm_work_where As String) As String
        ' The function is Overridable, so a derived class can supply further kinds.
        Select Case prm_data_kind
            Case clsEnum.e_data_kind.p_Print125, clsEnum.e_data_kind.t_eiyou
                '年齢別摂取平均(9098はclsHPrintNenreibetuSessyuAvg_1が渡す値) フラグ(0)=栄養価列(先頭カンマ、8列目から読む) フラグ(1)=並び順
                Return "SELECT M_栄養所要量.施設番号, M_栄養所要量.食種区分, M_栄養所要量.身体活動レベル, M_栄養所要量.登録日, M_栄養所要量.年齢区分, M_栄養所要量.性別, M_栄養所要量.年齢名, M_栄養所要量.人数" & Environment.NewLine & _
                       strPrmFlg(0) & ", M_栄養所要量.栄養価1 [栄養価1_KCAL], M_栄養所要量.基準値区分 FROM M_栄養所要量 " & prm_work_where & "ORDER BY " & strPrmFlg(1)
            Case clsEnum.e_data_kind.vw_List_ksn_eiyoka_keisan_sub_menu, clsEnum.e_data_kind.vw_List_ksn_eiyoka_keisan_sub_subGr_menu, clsEnum.e_data_kind.v_shokuji_keisiki_m, clsEnum.e_data_kind.v_shokuji_keisiki_s
                '食品構成(献立:荷重平均の栄養価を4列目から/構成食品:割当食品の成分を可食量比率付きで9列目から) Where(0)はWHERE付き フラグ(0)=栄養価列 フラグ(1)=基準値の結合条件
                Dim blnSub As Boolean = (prm_data_kind = clsEnum.e_data_kind.vw_List_ksn_eiyoka_keisan_sub_subGr_menu OrElse prm_data_kind = clsEnum.e_data_kind.v_shokuji_keisiki_s)
                ' In the sub form, M_食品成分 is aliased M_食品構成荷重平均基本マスタ, the same name as the table
                ' joined in the menu form. One nutrient column list in the first flag field
                ' therefore works for both forms. strPrmWhere(0) is used raw and must carry its
                ' own WHERE. The second flag field extends the 基準値 join.
                Return "SELECT M_食品構成.食品構成グループコード, M_食品構成.食品構成コード, M_食品構成.食品構成名, CASE WHEN M_食品構成基準値.基準値 IS NULL THEN 0 ELSE M_食品構成基準値.基準値 END [基準値]" & _
                       If(blnSub, ", KW.食品群, KW.食品コード, KW.食品枝番, SH.献立表用食品名 [食品名], KW.可食量比率", "") & Environment.NewLine & strPrmFlg(0) & _
                       "FROM M_食品構成 LEFT JOIN M_食品構成基準値 ON M_食品構成基準値.食品構成グループコード = M_食品構成.食品構成グループコード AND M_食品構成基準値.食品構成コード = M_食品構成.食品構成コード " & strPrmFlg(1) & Environment.NewLine & _
                       If(blnSub, "INNER JOIN M_食品構成割当 KW ON KW.食品構成グループコード = M_食品構成.食品構成グループコード AND KW.食品構成コード = M_食品構成.食品構成コード " & _
                                  "LEFT JOIN M_食品 SH ON SH.食品群 = KW.食品群 AND SH.食品コード = KW.食品コード AND SH.食品枝番 = KW.食品枝番 " & _
                                  "LEFT JOIN M_食品成分 M_食品構成荷重平均基本マスタ ON M_食品構成荷重平均基本マスタ.食品成分群 = SH.食品成分群 AND M_食品構成荷重平均基本マスタ.食品成分コード = SH.食品成分コード AND M_食品構成荷重平均基本マスタ.食品成分枝番 = SH.食品成分枝番 ", _
                                  "LEFT JOIN M_食品構成荷重平均基本マスタ ON M_食品構成荷重平均基本マスタ.施設番号 = M_食品構成基準値.施設番号 AND M_食品構成荷重平均基本マスタ.食品構成グループコード = M_食品構成.食品構成グループコード AND M_食品構成荷重平均基本マスタ.食品構成コード = M_食品構成.食品構成コード ") & _
                       Environment.NewLine & strPrmWhere(0) & " ORDER BY M_食品構成.食品構成グループコード, M_食品構成.食品構成コード"
        End Select
        ' With no table name nothing can be built, so "" is returned.
        If strPrmTblNm(0) = "" Then Return ""
        ' The select defaults to *. WHERE is added only for a non-empty where field, which is
        ' taken raw rather than alias-rewritten.
        Return "SELECT " & If(strPrmSelect(0) = "", "*", strPrmSelect(0)) & " FROM " & strPrmTblNm(0) & Environment.NewLine & _
               If(strPrmWhere(0) = "", "", "WHERE " & strPrmWhere(0) & Environment.NewLine)
    End Function

End Class
