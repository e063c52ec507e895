Option Explicit On

''' <summary>
''' Builds SQL SELECT text for menu-draft records from a data-kind value, using a header table
''' (alias KBT), a dish table (KBR), a food table (KBS) and a memo table (KBM), and returns the text
''' without running it. fncGetSqlString splits each optional argument on tab characters into
''' positional fields. It turns where field 0 into a WHERE clause and rewrites full table names in
''' the where and select fields to those aliases. It then fills a fixed template for the data kind
''' with String.Format. The k_gen7 kind calls fncGetSqlString again to use the k_gen5 query as a
''' derived table. Kinds not handled there go to the overridable fncGetSqlSisetu only when the
''' shared package kind is sisetsu; that method gets the split arrays and the rewritten WHERE.
''' </summary>
Public Class clsDbSqlGen

    ''' <summary>
    ''' SQL文字列生成処理
    ''' </summary>
    ''' <param name="prm_data_kind">取得データ種類</param>
    ''' <param name="prm_strSelect">Select文</param>
    ''' <param name="prm_strWhere">Where条件</param>
    ''' <param name="prm_strTblNm">テーブル名</param>
    Public Function fncGetSqlString(ByVal prm_data_kind As ComCalLib.clsEnum.e_data_kind, _
                                    Optional ByVal prm_strSelect As String = "", _
                                    Optional ByVal prm_strWhere As String = "", _
                                    Optional ByVal prm_strTblNm As String = "", _
                                    Optional ByVal prm_strFlg As String = "") As String

        ' Stays empty when no branch assigns it, so a data kind nothing handles makes the method
        ' return an empty string.
        Dim strSql As String = ""
        Dim strWhere As String = ""

        Dim objDb As clsDbMain

        objDb = New clsDbMain

        'パラメータからリスト作成
        Dim arrSelect() As String = prm_strSelect.Split(vbTab)
        ' Each argument is a tab-separated list of positional fields. Splitting a non-null empty
        ' string gives one empty element, so index 0 exists for any non-null argument. Index 1
        ' exists only when the caller put a tab in the argument: k_gen2 and
        ' k_gen_disp_meal_base_food need one in the table names, and k_gen5 and k_gen7 need one in
        ' the where.
        Dim arrWhere() As String = prm_strWhere.Split(vbTab)
        Dim arrTblNm() As String = prm_strTblNm.Split(vbTab)
        Dim arrFlg() As String = prm_strFlg.Split(vbTab)

        ' where条件
        strWhere = If(arrWhere(0).Length > 0, "WHERE " + arrWhere(0), "")

        ' テーブル名差し替え
        strWhere = strWhere.Replace("T_献立基本料理", "KBR")
        ' Order matters: T_献立基本 is a prefix of the other three names. Replaced first, it would
        ' turn T_献立基本料理.料理名 into KBT料理.料理名; in this order the result is KBR.料理名. Only where field
        ' 0 goes through this rewrite, and field 1 is used as given.
        strWhere = strWhere.Replace("T_献立基本食品", "KBS")
        strWhere = strWhere.Replace("T_献立基本メモ", "KBM")
        strWhere = strWhere.Replace("T_献立基本", "KBT")

        ' SELECT条件
        If prm_strSelect <> "" Then
            ' Every select field gets the same alias rewrite as the WHERE clause, so callers may
            ' name columns by full table name. For an empty argument the loop is skipped and the
            ' single empty field is left as it is.
            For i As Integer = 0 To UBound(arrSelect)
                ' テーブル名差し替え
                arrSelect(i) = arrSelect(i).Replace("T_献立基本料理", "KBR")
                arrSelect(i) = arrSelect(i).Replace("T_献立基本食品", "KBS")
                arrSelect(i) = arrSelect(i).Replace("T_献立基本メモ", "KBM")
                arrSelect(i) = arrSelect(i).Replace("T_献立基本", "KBT")
            Next i
        End If

        Select Case prm_data_kind
            ' Reads header rows. Table field 0 can point the query at another table with the same
            ' columns. That table is still aliased KBT, so a WHERE that was rewritten to KBT still
            ' matches it.
            Case clsEnum.e_data_kind.k_gen1

                Dim TableName As String = "T_献立基本"
                If arrTblNm(0).Length > 0 Then
                    TableName = arrTblNm(0)
                End If

                strSql = "SELECT KBT.* "
                strSql = strSql & "FROM {0} KBT "
                strSql = strSql & "{1} "
                strSql = strSql & "ORDER BY 献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号"
                ' {0} is the table and {1} the WHERE clause. When there is no WHERE clause, {1} is
                ' empty and the text goes straight to ORDER BY.
                strSql = String.Format(strSql, TableName, strWhere)

            ' Returns dish rows with a menu date and short names from the meal-type and time
            ' masters. The LEFT JOINs keep dishes that have no header or master row, and their
            ' names become ''.
            Case clsEnum.e_data_kind.k_gen9, clsEnum.e_data_kind.k_gen10, clsEnum.e_data_kind.k_gen29
                '原案一覧(料理単位) k_gen10:献立日(反映年月日)付き k_gen29:食種略称・時間区分略称付き
                Dim TableName As String = If(arrTblNm(0).Length > 0, arrTblNm(0), "T_献立基本料理")
                strSql = "SELECT KBR.* "
                ' 献立日 is the header's 反映年月日 when that value has at least 8 characters. Otherwise
                ' the dish's 献立年月 gets '01' appended, so a YYYYMM value with a missing header
                ' becomes YYYYMM01.
                strSql = strSql & ", CASE WHEN KBT.反映年月日 IS NULL OR LEN(KBT.反映年月日) < 8 THEN KBR.献立年月 + '01' ELSE KBT.反映年月日 END [献立日] "
                strSql = strSql & ", CASE WHEN SY.食種略称 IS NULL THEN '' ELSE SY.食種略称 END [食種略称] "
                strSql = strSql & ", CASE WHEN TK.時間区分略称 IS NULL THEN '' ELSE TK.時間区分略称 END [時間区分略称] "
                strSql = strSql & "FROM {0} KBR "
                ' Joins on the full six-column menu key that is shared by the header, dish and
                ' food tables throughout this class.
                strSql = strSql & "LEFT JOIN T_献立基本 KBT ON KBT.献立原案番号 = KBR.献立原案番号 AND KBT.献立年月 = KBR.献立年月 AND KBT.時間区分 = KBR.時間区分 "
                strSql = strSql & " AND KBT.食種区分 = KBR.食種区分 AND KBT.献立枝番 = KBR.献立枝番 AND KBT.献立番号 = KBR.献立番号 "
                strSql = strSql & "LEFT JOIN M_食種 SY ON SY.食種区分 = KBR.食種区分 "
                strSql = strSql & "LEFT JOIN M_時間区分 TK ON TK.時間区分 = KBR.時間区分 "
                strSql = strSql & "{1} "
                strSql = strSql & "ORDER BY KBR.献立年月, KBR.時間区分, KBR.食種区分, KBR.献立枝番, KBR.献立番号, KBR.料理番号"
                strSql = String.Format(strSql, TableName, strWhere)

            ' Gives per-dish price totals: food rows are summed per dish, and the caller may add
            ' more aggregates through select field 0.
            Case clsEnum.e_data_kind.k_gen2
                '原案料理別栄養価 Tbl:基本料理<TAB>基本食品 Flg:個付番号<TAB>換算率(一人分量gに掛ける)
                Dim strKozuke As String = If(arrFlg(0).Length > 0, " WHERE 個付フラグ = 0 OR 個付番号 = " & arrFlg(0), "")
                ' strKozuke comes from flag field 0 and filters food rows inside the derived
                ' table. A field 0 of 3 adds WHERE 個付フラグ = 0 OR 個付番号 = 3, which keeps unflagged
                ' foods plus those of set 3. strKanzan comes from flag field 1, defaults to 1, and
                ' multiplies 一人分量g1, so a value of 0.5 halves every quantity before the outer
                ' query sees it.
                Dim strKanzan As String = If(arrFlg.Length > 1 AndAlso arrFlg(1).Length > 0, arrFlg(1), "1")
                ' {0} is select field 0 and sits right after KBR.料理番号. A non-empty value must
                ' therefore begin with a comma, e.g. ", SUM(KBS.一人分量g1) [g]".
                strSql = "SELECT KBR.料理番号 {0} "
                strSql = strSql & ", SUM(KBS.単価) [単価] "
                strSql = strSql & "FROM {1} KBR "
                strSql = strSql & "INNER JOIN (SELECT 献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号, 食品群, 食品コード, 食品枝番 "
                strSql = strSql & "  , 熱損耗フラグ, 単価, 一人分量g1 * {3} [一人分量g1] FROM {2}{4}) KBS "
                strSql = strSql & " ON KBS.献立原案番号 = KBR.献立原案番号 AND KBS.献立年月 = KBR.献立年月 AND KBS.時間区分 = KBR.時間区分 AND KBS.食種区分 = KBR.食種区分 "
                strSql = strSql & " AND KBS.献立枝番 = KBR.献立枝番 AND KBS.献立番号 = KBR.献立番号 AND KBS.料理番号 = KBR.料理番号 "
                strSql = strSql & "LEFT JOIN M_食品 SH ON KBS.食品群 = SH.食品群 AND KBS.食品コード = SH.食品コード AND KBS.食品枝番 = SH.食品枝番 "
                strSql = strSql & "LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 "
                strSql = strSql & "{5} "
                strSql = strSql & "GROUP BY KBR.献立原案番号, KBR.献立年月, KBR.時間区分, KBR.食種区分, KBR.献立枝番, KBR.献立番号, KBR.料理番号"
                ' Table field 0 is the dish table and field 1 the food table, so prm_strTblNm must
                ' hold two tab-separated names. The GROUP BY covers the whole dish key, so the
                ' result has one row per dish even when the same 料理番号 appears under several menus.
                strSql = String.Format(strSql, arrSelect(0), arrTblNm(0), arrTblNm(1), strKanzan, strKozuke, strWhere)

            ' Returns one row per food line of each dish, from the fixed base tables, with no
            ' table override. Master lookups are LEFT JOINs whose NULLs become '' or 0, so a food
            ' code missing from M_食品 still yields a row.
            Case clsEnum.e_data_kind.k_gen3

                '食品成分を除き、同一の食品の考え方を使用しない
                strSql = "SELECT KBR.料理番号, KBS.連番, KBS.個付番号 "
                strSql = strSql & "    , KBT.料理数 [料理数] "
                strSql = strSql & "    , KBR.明細数 [明細数] "
                strSql = strSql & "    , KBR.調理形態大分類 [調理形態大分類] "
                strSql = strSql & "    , KBR.調理形態小分類 [調理形態小分類] "
                strSql = strSql & "    , KBR.料理名 [料理名] "
                strSql = strSql & "    , KBR.料理名かな [料理名かな] "
                strSql = strSql & "    , KBR.調理指示 "
                strSql = strSql & "    , KBS.一人分量単位 [一人分量単位] "
                strSql = strSql & "    , KBS.一人分量1 [一人分量1], KBS.一人分量g1 [一人分量g1] "
                strSql = strSql & "    , KBS.一人分量2 [一人分量2], KBS.一人分量g2 [一人分量g2] "
                strSql = strSql & "    , KBS.一人分量3 [一人分量3], KBS.一人分量g3 [一人分量g3] "
                strSql = strSql & "    , KBS.一人分量4 [一人分量4], KBS.一人分量g4 [一人分量g4] "
                strSql = strSql & "    , KBS.一人分量5 [一人分量5], KBS.一人分量g5 [一人分量g5] "
                strSql = strSql & "    , KBS.使用量単位 "
                strSql = strSql & "    , KBS.単価 "
                strSql = strSql & "    , KBS.熱損耗フラグ [熱損耗フラグ] "
                strSql = strSql & "    , KBS.料理内表示番号 "
                strSql = strSql & "    , KBS.個付フラグ, KBS.個付内容量, KBS.食品群, KBS.食品コード, KBS.食品枝番 "
                strSql = strSql & "    , KBS.業者コード, KBS.切り方コード  "

                strSql = strSql & "	   , CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称] "
                strSql = strSql & "	   , CASE WHEN K.切り方名 IS NULL THEN '' ELSE K.切り方名 END [切り方名] "
                strSql = strSql & "	   , CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] "
                strSql = strSql & "	   , CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] "
                strSql = strSql & "	   , CASE WHEN SH.課税区分  IS NULL THEN 0  ELSE SH.課税区分  END [課税区分] "
                strSql = strSql & "	   , CASE WHEN SH.消費税率区分  IS NULL THEN 0  ELSE SH.消費税率区分  END [消費税率区分] "

                ''アレルギーフラグ(登録されているアレルギー項目が一件でもあればtrue)
                strSql = strSql & "    , CASE WHEN EXISTS( "
                ' '1' when M_アレルギー食品 lists the food under an item whose 表示フラグ is 1. A food with no
                ' M_食品 row has NULL SH keys, matches nothing and gets '0'.
                strSql = strSql & "                 SELECT AL.アレルギー項目コード FROM M_アレルギー食品 AL "
                strSql = strSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSql = strSql & "                 WHERE SH.食品群 = AL.食品群 AND SH.食品コード = AL.食品コード AND SH.食品枝番 = AL.食品枝番) "
                strSql = strSql & "         THEN '1' ELSE '0' END [アレルギーフラグ] "
                ''複合食品のアレルギーフラグ
                strSql = strSql & "    , CASE WHEN EXISTS( "
                ' The same test is applied to the component foods listed for this food in M_複合食品.
                ' A composite food is flagged when any of its components has a displayed allergy
                ' item.
                strSql = strSql & "                 SELECT AL.アレルギー項目コード "
                strSql = strSql & "                 FROM M_複合食品 FS "
                strSql = strSql & "                 INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番  "
                strSql = strSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSql = strSql & "                 WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番 ) "
                strSql = strSql & "         THEN '1' ELSE '0' END [複合食品アレルギーフラグ] "

                strSql = strSql & "	   , CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1]" & _
                                         ", CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2]" & _
                                         ", CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3]" & _
                                         ", CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]"
                strSql = strSql & "	   , CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1]" & _
                                         ", CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2]" & _
                                         ", CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3]" & _
                                         ", CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]"
                strSql = strSql & "	   , CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1]" & _
                                         ", CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2]" & _
                                         ", CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3]" & _
                                         ", CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]"
                ' {1} is select field 0 and is appended after the fixed columns, so a non-empty
                ' value must begin with a comma.
                strSql = strSql & "    {1} "
                strSql = strSql & "FROM T_献立基本 KBT "
                strSql = strSql & "INNER JOIN T_献立基本料理 KBR "
                strSql = strSql & "ON  KBR.献立原案番号 = KBT.献立原案番号 "
                strSql = strSql & "    AND KBR.献立年月 = KBT.献立年月 "
                strSql = strSql & "    AND KBR.時間区分 = KBT.時間区分 "
                strSql = strSql & "    AND KBR.食種区分 = KBT.食種区分 "
                strSql = strSql & "    AND KBR.献立枝番 = KBT.献立枝番 "
                strSql = strSql & "    AND KBR.献立番号 = KBT.献立番号 "
                strSql = strSql & "INNER JOIN T_献立基本食品 KBS "
                strSql = strSql & "ON  KBS.献立原案番号 = KBR.献立原案番号 "
                strSql = strSql & "    AND KBS.献立年月 = KBR.献立年月 "
                strSql = strSql & "    AND KBS.時間区分 = KBR.時間区分 "
                strSql = strSql & "    AND KBS.食種区分 = KBR.食種区分 "
                strSql = strSql & "    AND KBS.献立枝番 = KBR.献立枝番 "
                strSql = strSql & "    AND KBS.献立番号 = KBR.献立番号 "
                strSql = strSql & "    AND KBS.料理番号 = KBR.料理番号 "
                strSql = strSql & "LEFT JOIN M_食品 SH ON  KBS.食品群 = SH.食品群 AND KBS.食品コード = SH.食品コード AND KBS.食品枝番 = SH.食品枝番 "
                strSql = strSql & "LEFT JOIN M_食品成分 SS ON  SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 "
                strSql = strSql & "LEFT JOIN M_業者 G ON G.業者コード = KBS.業者コード "
                strSql = strSql & "LEFT JOIN M_切り方 K ON K.切り方コード = KBS.切り方コード "

                ' {0} is the rewritten WHERE. It comes after every join, so it can filter on any
                ' alias, including SH, G and K.
                strSql = strSql & "	{0}  "

                strSql = strSql & "ORDER BY KBR.料理番号, KBS.料理内表示番号 , KBS.個付番号 "
                strSql = String.Format(strSql, strWhere, arrSelect(0))

            Case clsEnum.e_data_kind.k_gen4

                ' Returns 献立枝番 plus the columns in select field 0, which must not be empty; with
                ' an empty field the text reads "SELECT 献立枝番,  FROM". No ORDER BY is added.
                strSql = "SELECT 献立枝番, {0} "
                strSql = strSql & "FROM T_献立基本 KBT "
                strSql = strSql & "{1} "
                strSql = String.Format(strSql, arrSelect(0), strWhere)

            ' Returns food lines with dish and master details, optionally limited to one allergy
            ' item. After the table-name rewrite, M_食品 in the WHERE is also changed to SH, because
            ' this query joins the food master under that alias.
            Case clsEnum.e_data_kind.k_gen5

                'strWhereは、M_食品をSHにしないと、エラー。
                strWhere = strWhere.Replace("M_食品", "SH")

                ''前処理時に取得する献立枝番0の食品取得用
                strSql = "SELECT KBS.献立原案番号, KBS.献立年月, KBS.時間区分, KBS.食種区分, KBS.献立枝番, KBS.献立番号, KBS.連番 " & Environment.NewLine
                strSql = strSql & " , KBS.食品群, KBS.食品コード, KBS.食品枝番 " & Environment.NewLine
                strSql = strSql & " , KBS.料理番号, KBS.料理内表示番号 " & Environment.NewLine
                strSql = strSql & " , KBR.調理形態大分類 , KBR.調理形態小分類 , KBR.料理名 , KBR.料理名かな, KBR.明細数 " & Environment.NewLine
                ' 使用量単位 here, and 選択メニュー further down, are constant columns (0 and ''), not stored
                ' values. k_gen7 selects 選択メニュー from this query.
                strSql = strSql & " , KBS.一人分量単位 , 0 [使用量単位] " & Environment.NewLine
                strSql = strSql & " , KBS.一人分量1 [一人分量1], KBS.一人分量g1 [一人分量g1] " & Environment.NewLine
                strSql = strSql & " , KBS.熱損耗フラグ " & Environment.NewLine

                strSql = strSql & "	, CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] " & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] " & Environment.NewLine

                strSql = strSql & "	, CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1]" & _
                                         ", CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2]" & _
                                         ", CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3]" & _
                                         ", CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]" & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1]" & _
                                         ", CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2]" & _
                                         ", CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3]" & _
                                         ", CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]" & Environment.NewLine
                strSql = strSql & "	, CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1]" & _
                                         ", CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2]" & _
                                         ", CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3]" & _
                                         ", CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]" & Environment.NewLine
                strSql = strSql & " , CASE WHEN SY.食種略称 IS NULL THEN '' ELSE SY.食種略称 END [食種略称]" & Environment.NewLine
                strSql = strSql & " , CASE WHEN TM.時間区分略称 IS NULL THEN '' ELSE TM.時間区分略称 END [時間区分略称]" & Environment.NewLine
                strSql = strSql & " , '' [選択メニュー]"
                strSql = strSql & "FROM T_献立基本 KBT "
                strSql = strSql & "INNER JOIN T_献立基本料理 KBR "
                strSql = strSql & "ON  KBR.献立原案番号 = KBT.献立原案番号 "
                strSql = strSql & "    AND KBR.献立年月 = KBT.献立年月 "
                strSql = strSql & "    AND KBR.時間区分 = KBT.時間区分 "
                strSql = strSql & "    AND KBR.食種区分 = KBT.食種区分 "
                strSql = strSql & "    AND KBR.献立枝番 = KBT.献立枝番 "
                strSql = strSql & "    AND KBR.献立番号 = KBT.献立番号 " & Environment.NewLine
                strSql = strSql & "INNER JOIN T_献立基本食品 KBS "
                strSql = strSql & "ON  KBS.献立原案番号 = KBR.献立原案番号 "
                strSql = strSql & "    AND KBS.献立年月 = KBR.献立年月 "
                strSql = strSql & "    AND KBS.時間区分 = KBR.時間区分 "
                strSql = strSql & "    AND KBS.食種区分 = KBR.食種区分 "
                strSql = strSql & "    AND KBS.献立枝番 = KBR.献立枝番 "
                strSql = strSql & "    AND KBS.献立番号 = KBR.献立番号 "
                strSql = strSql & "    AND KBS.料理番号 = KBR.料理番号 " & Environment.NewLine
                strSql = strSql & "LEFT JOIN M_食品 SH ON  KBS.食品群 = SH.食品群 AND KBS.食品コード = SH.食品コード AND KBS.食品枝番 = SH.食品枝番 "
                strSql = strSql & "LEFT JOIN M_時間区分 TM ON KBR.時間区分=TM.時間区分 " & Environment.NewLine
                strSql = strSql & "LEFT JOIN M_食種 SY ON KBR.食種区分=SY.食種区分 " & Environment.NewLine
                ' {0} is the WHERE from where field 0. The allergy block below starts with AND, so
                ' it depends on that clause being present.
                strSql = strSql & "	{0} " & Environment.NewLine

                ' Where field 1 is an allergy item code and is compared as a number. When it is
                ' above 0, only foods that carry that code are kept, whether directly or through a
                ' component in M_複合食品. Unlike the k_gen3 flags, this test does not check
                ' M_アレルギー項目.表示フラグ.
                If (Not (IsNothing(arrWhere(1))) AndAlso arrWhere(1) > 0) Then


                    strSql = strSql & "AND ( " & Environment.NewLine
                    strSql = strSql & " EXISTS(" & Environment.NewLine
                    strSql = strSql & "     SELECT AL.アレルギー項目コード  " & Environment.NewLine
                    strSql = strSql & "     FROM M_アレルギー食品 AL " & Environment.NewLine
                    strSql = strSql & "     WHERE SH.食品群=AL.食品群 AND SH.食品コード=AL.食品コード AND SH.食品枝番=AL.食品枝番 " & Environment.NewLine
                    ' The code is written straight into the SQL text and is added before
                    ' String.Format runs, so it has to be a plain number.
                    strSql = strSql & "       AND AL.アレルギー項目コード=" & arrWhere(1) & ")" & Environment.NewLine
                    strSql = strSql & " OR EXISTS( " & Environment.NewLine
                    strSql = strSql & "     SELECT AL.アレルギー項目コード " & Environment.NewLine
                    strSql = strSql & "     FROM M_複合食品 FS " & Environment.NewLine
                    strSql = strSql & "     INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番 " & Environment.NewLine
                    strSql = strSql & "     WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番 " & Environment.NewLine
                    strSql = strSql & "       AND AL.アレルギー項目コード=" & arrWhere(1) & ")" & Environment.NewLine
                    strSql = strSql & ") " & Environment.NewLine
                End If

                ' Flag field 0 is appended as written after the filters, for example an ORDER BY
                ' clause; without it the rows come in no set order. It is joined to the text
                ' before String.Format, so any { or } in it would be read as a placeholder.
                If (Not (IsNothing(arrFlg(0))) AndAlso arrFlg(0).Length > 0) Then
                    strSql = strSql & arrFlg(0)
                End If
                strSql = String.Format(strSql, strWhere)


            Case clsEnum.e_data_kind.k_gen7

                Dim strSqlBase As String

                ' Calls this method again for k_gen5, passing only the where argument. The inner
                ' query gets both where fields, including the allergy code, but no flag text. Its
                ' own String.Format has already run, and the result is passed below as a format
                ' argument, so braces in it are not read again.
                strSqlBase = fncGetSqlString(clsEnum.e_data_kind.k_gen5, , prm_strWhere)

                ' DISTINCT over the dish key and display columns reduces the food lines of k_gen5
                ' to one row per dish.
                strSql = "SELECT DISTINCT 献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号, 料理番号 " & Environment.NewLine
                strSql = strSql & ", 料理名, 食種略称, 時間区分略称, 選択メニュー " & Environment.NewLine
                strSql = strSql & "FROM ({0}) KBS " & Environment.NewLine
                ' This call's flag field 0, such as an ORDER BY on the outer columns, is appended
                ' after the derived table, with the same placeholder rule as in k_gen5.
                If (Not (IsNothing(arrFlg(0))) AndAlso arrFlg(0).Length > 0) Then
                    strSql = strSql & arrFlg(0)
                End If
                strSql = String.Format(strSql, strSqlBase)

            ' Returns memo rows from the fixed memo table, ordered by the six-column menu key.
            Case clsEnum.e_data_kind.k_gen8
                strSql = "SELECT * "
                strSql = strSql & "FROM T_献立基本メモ "
                strSql = strSql & "{0} "
                strSql = strSql & "ORDER BY 献立原案番号, 献立年月, 時間区分, 食種区分, 献立枝番, 献立番号 "
                strSql = String.Format(strSql, strWhere)

            Case clsEnum.e_data_kind.k_gen_attestation

                ' Returns dish rows from the table named in table field 0, which has no default
                ' here, so the caller must supply it.
                strSql = "SELECT KBR.* "
                strSql = strSql & " FROM {0} KBR "
                strSql = strSql & " {1} "
                strSql = strSql & " ORDER BY KBR.献立原案番号"
                strSql = strSql & "        , KBR.献立年月"
                strSql = strSql & "        , KBR.時間区分"
                strSql = strSql & "        , KBR.食種区分"
                strSql = strSql & "        , KBR.献立枝番"
                strSql = strSql & "        , KBR.献立番号"
                strSql = strSql & "        , KBR.料理番号"

                strSql = String.Format(strSql, arrTblNm(0), strWhere)

            Case clsEnum.e_data_kind.k_gen_attestation2

                strSql = "SELECT KBR.* "

                ' 献立表参照方法追加
                If arrFlg(0) > "0" And arrFlg(0) < "9" Then
                    ' Flag field 0 picks a numbered header date column by string comparison, so
                    ' "3" gives KBT.反映年月日3 as 献立日. Any string between "0" and "9" in that order
                    ' passes, so "12" would pick 反映年月日12. An empty string or "9" goes to the else
                    ' branch, where 献立日 is ''.
                    strSql = strSql & ", KBT.反映年月日" & arrFlg(0) & " AS [献立日] " & Environment.NewLine
                Else
                    strSql = strSql & ", '' AS [献立日] " & Environment.NewLine
                End If

                strSql = strSql & " FROM {0} KBR " & Environment.NewLine
                strSql = strSql & "  INNER JOIN T_献立基本 KBT " & Environment.NewLine
                strSql = strSql & "        ON KBR.献立原案番号 = KBT.献立原案番号" & Environment.NewLine
                strSql = strSql & "        AND KBR.献立年月 = KBT.献立年月" & Environment.NewLine
                strSql = strSql & "        AND KBR.時間区分 = KBT.時間区分" & Environment.NewLine
                strSql = strSql & "        AND KBR.食種区分 = KBT.食種区分" & Environment.NewLine
                strSql = strSql & "        AND KBR.献立枝番 = KBT.献立枝番" & Environment.NewLine
                strSql = strSql & "        AND KBR.献立番号   = KBT.献立番号" & Environment.NewLine
                ' When a date column is chosen, headers whose date is empty are dropped by this
                ' inner join condition.
                If arrFlg(0) > "0" And arrFlg(0) < "9" Then
                    strSql = strSql & " AND KBT.反映年月日" & arrFlg(0) & " <> ''" & Environment.NewLine
                End If
                strSql = strSql & " {1} " & Environment.NewLine
                strSql = strSql & " ORDER BY KBR.献立原案番号" & Environment.NewLine
                strSql = strSql & "        , KBR.献立年月" & Environment.NewLine
                strSql = strSql & "        , KBR.時間区分" & Environment.NewLine
                strSql = strSql & "        , KBR.食種区分" & Environment.NewLine
                strSql = strSql & "        , KBR.献立枝番" & Environment.NewLine

                ' The chosen date column takes the place of 献立番号 in the ordering, so within a
                ' branch, dishes are ordered by that date.
                If arrFlg(0) > "0" And arrFlg(0) < "9" Then
                    strSql = strSql & "        , KBT.反映年月日" & arrFlg(0) & Environment.NewLine
                Else
                    strSql = strSql & "        , KBR.献立番号" & Environment.NewLine
                End If

                strSql = strSql & "        , KBR.料理番号" & Environment.NewLine

                strSql = String.Format(strSql, arrTblNm(0), strWhere)

            Case Else

                ' Kinds not handled above reach fncGetSqlSisetu only for the sisetsu package kind
                ' in clsShard.pub_PkgInfo. For any other package kind, strSql stays empty.
                Select Case clsShard.pub_PkgInfo.pkg_shohin_kind

                    Case clsEnum.e_shohin_kind.sisetsu

                        ' Passes the split arrays and the already rewritten WHERE, so an override
                        ' gets the same alias conventions as the cases above.
                        strSql = Me.fncGetSqlSisetu(prm_data_kind, arrSelect, arrWhere, arrTblNm, arrFlg, strWhere)

                End Select

        End Select

        Return strSql

    End Function

    ''' <summary>
    ''' SQL文字列生成処理　施設仕様
    ''' </summary>
    ''' <param name="prm_data_kind">取得データ種類</param>
    ''' <param name="strPrmSelect">Select文</param>
    ''' <param name="strPrmWhere">Where条件</param>
    ''' <param name="strPrmTblNm">テーブル名</param>
    Protected Overridable Function fncGetSqlSisetu(ByVal prm_data_kind As ComCalLib.clsEnum.e_data_kind, _
                                                   ByVal strPrmSelect() As String, _
                                                   ByVal strPrmWhere() As String, _
                                                   ByVal strPrmTblNm() As String, _
                                                   ByVal strPrmFlg() As String, _
                                                   ByVal prm_work_where As String) As String

        Dim strSql As String = ""
        Dim strWork_Where As String = prm_work_where

        Select Case prm_data_kind

            ' Gives per-dish totals from a food table joined back to a dish table, both named by
            ' the caller: table field 0 is the dish table and field 1 the food table.
            Case clsEnum.e_data_kind.k_gen_disp_meal_base_food '施設用_献立毎食品出力

                Dim strFrom As String

                strFrom = ""
                ' The incoming WHERE uses dish columns. Swapping every KBR. for KBS.
                ' (case-sensitive) lets it filter the food rows inside the derived table, which is
                ' the only place a condition is applied.
                strFrom = Replace(strWork_Where, "KBR.", "KBS.", , -1, CompareMethod.Binary)

                strSql = "SELECT KBR2.* " & Environment.NewLine
                strSql = strSql & ", KBR.調理形態大分類 " & Environment.NewLine
                strSql = strSql & ", KBR.調理形態小分類 " & Environment.NewLine
                strSql = strSql & ", KBR.料理名 " & Environment.NewLine
                strSql = strSql & ", KBR.明細数 " & Environment.NewLine
                strSql = strSql & ", KBR.食数1, KBR.食数2, KBR.食数3, KBR.食数4, KBR.食数5 " & Environment.NewLine
                strSql = strSql & " FROM {0} KBR " & Environment.NewLine
                strSql = strSql & " INNER JOIN (" & Environment.NewLine
                strSql = strSql & "   SELECT KBS.献立原案番号, KBS.献立年月, KBS.時間区分, KBS.食種区分, KBS.献立枝番, KBS.献立番号, KBS.料理番号 " & Environment.NewLine
                ' {3} is select field 0, placed before the price sum, so a non-empty value must
                ' begin with a comma.
                strSql = strSql & "   {3} "
                ' Each food row adds ROUND(単価 / (換算 / grams), 2), where 一人分量単位 picks the 換算 column
                ' and units 0 and 1 both use 換算1. Rows with zero price, zero grams or no M_食品
                ' match add 0. A unit outside 0 to 4 gives NULL, which SUM skips. Example with
                ' unit 1: 単価 200, 換算1 100 and g1 50 give 100 * 1.0 / 50 = 2, so the row adds 200 /
                ' 2 = 100.
                strSql = strSql & ", SUM(ROUND(CASE WHEN KBS.単価 =0 OR KBS.一人分量g1=0 OR SH.食品群 IS NULL THEN 0 " & Environment.NewLine
                strSql = strSql & "                 ELSE KBS.単価 / " & Environment.NewLine
                strSql = strSql & "                     (CASE KBS.一人分量単位 WHEN 0 THEN 換算1 "
                strSql = strSql & "											   WHEN 1 THEN 換算1 " & Environment.NewLine
                strSql = strSql & "											   WHEN 2 THEN 換算2 " & Environment.NewLine
                strSql = strSql & "											   WHEN 3 THEN 換算3 " & Environment.NewLine
                strSql = strSql & "											   WHEN 4 THEN 換算4 END * 1.0 " & Environment.NewLine
                strSql = strSql & "                           / (CASE WHEN KBS.一人分量単位 = 0 THEN " & Environment.NewLine
                ' For unit 0, grams are raised for waste by dividing g1 by (100 - 廃棄率) / 100 and
                ' rounding to 2 places. A 廃棄率 of 100 is treated as 0, so the divisor becomes 1
                ' rather than 0.
                strSql = strSql & "                                     (ROUND(KBS.一人分量g1 / ((100-(CASE WHEN 廃棄率=100 THEN 0 ELSE 廃棄率 END)) / 100), 2)) " & Environment.NewLine
                strSql = strSql & "                                   ELSE KBS.一人分量g1 END)" & Environment.NewLine
                strSql = strSql & "            )END, 2)) 単価 "
                ' {1} is the food table from table field 1, so prm_strTblNm must contain a tab.
                strSql = strSql & "   FROM {1} KBS " & Environment.NewLine
                strSql = strSql & "   LEFT JOIN M_食品 SH ON  SH.食品群 = KBS.食品群 AND SH.食品コード = KBS.食品コード AND SH.食品枝番 = KBS.食品枝番 " & Environment.NewLine
                strSql = strSql & "   LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " & Environment.NewLine
                ' {2} is the WHERE after the KBR-to-KBS swap. Only food rows that pass it are
                ' summed, and a dish with no passing food row drops out of the inner join.
                strSql = strSql & "   {2} "
                strSql = strSql & "   GROUP BY KBS.献立原案番号, KBS.献立年月, KBS.時間区分, KBS.食種区分, KBS.献立枝番, KBS.献立番号, KBS.料理番号 " & Environment.NewLine
                strSql = strSql & " ) KBR2 " & Environment.NewLine
                strSql = strSql & " ON   KBR2.献立原案番号 = KBR.献立原案番号 "
                strSql = strSql & "  AND KBR2.献立年月 = KBR.献立年月 "
                strSql = strSql & "  AND KBR2.時間区分 = KBR.時間区分 "
                strSql = strSql & "  AND KBR2.食種区分 = KBR.食種区分 "
                strSql = strSql & "  AND KBR2.献立枝番 = KBR.献立枝番 "
                strSql = strSql & "  AND KBR2.献立番号 = KBR.献立番号 "
                strSql = strSql & "  AND KBR2.料理番号 = KBR.料理番号 " & Environment.NewLine
                ' Here 時間区分 comes after 献立番号, so all time slots of one menu number sit together.
                strSql = strSql & "ORDER BY KBR.献立原案番号, KBR.献立年月, KBR.食種区分, KBR.献立枝番, KBR.献立番号, KBR.時間区分, KBR.料理番号"

                strSql = String.Format(strSql, strPrmTblNm(0), strPrmTblNm(1), strFrom, strPrmSelect(0))

            ' Uses the same food-line layout as k_gen3. It adds the full menu key, per-dish meal
            ' counts and the 糖尿区分 and 腎臓区分 classes, and leaves out 使用量単位 and 消費税率区分.
            Case clsEnum.e_data_kind.k_getListMealData '食事料理リスト情報取得

                Dim strKBT_Base As String = "T_献立基本"
                Dim strKBR_Base As String = "T_献立基本料理"
                Dim strKBS_Base As String = "T_献立基本食品"

                Dim objDb As clsDbMain

                ' A non-empty flag field 0 passes all three base table names through
                ' clsDbMain.fncChgWkTblNm. The names are joined straight into the text, not passed
                ' through String.Format.
                If strPrmFlg(0).Length > 0 Then
                    ' 食事区分設定後の食事料理リスト
                    objDb = New clsDbMain
                    strKBT_Base = objDb.fncChgWkTblNm(strKBT_Base)
                    strKBR_Base = objDb.fncChgWkTblNm(strKBR_Base)
                    strKBS_Base = objDb.fncChgWkTblNm(strKBS_Base)
                End If

                strSql = "SELECT KBR.献立原案番号, KBR.献立年月, KBR.時間区分, KBR.食種区分, KBR.献立枝番, KBR.献立番号 "
                strSql = strSql & "    , KBR.料理番号, KBS.連番, KBS.個付番号 "
                strSql = strSql & "    , KBT.料理数 [料理数] "
                strSql = strSql & "    , KBR.明細数 [明細数] "
                strSql = strSql & "    , KBR.調理形態大分類 [調理形態大分類] "
                strSql = strSql & "    , KBR.調理形態小分類 [調理形態小分類] "
                strSql = strSql & "    , KBR.料理名 [料理名] "
                strSql = strSql & "    , KBR.料理名かな [料理名かな] "
                strSql = strSql & "    , KBR.調理指示 "
                strSql = strSql & "    , KBR.料理毎食数設定フラグ, KBR.食数1, KBR.食数2, KBR.食数3, KBR.食数4, KBR.食数5 " & Environment.NewLine
                strSql = strSql & "    , KBS.一人分量単位 [一人分量単位] "
                strSql = strSql & "    , KBS.一人分量1 [一人分量1], KBS.一人分量g1 [一人分量g1] "
                strSql = strSql & "    , KBS.一人分量2 [一人分量2], KBS.一人分量g2 [一人分量g2] "
                strSql = strSql & "    , KBS.一人分量3 [一人分量3], KBS.一人分量g3 [一人分量g3] "
                strSql = strSql & "    , KBS.一人分量4 [一人分量4], KBS.一人分量g4 [一人分量g4] "
                strSql = strSql & "    , KBS.一人分量5 [一人分量5], KBS.一人分量g5 [一人分量g5] "
                strSql = strSql & "    , KBS.単価 "
                strSql = strSql & "    , KBS.熱損耗フラグ [熱損耗フラグ] "
                strSql = strSql & "    , KBS.料理内表示番号 "
                strSql = strSql & "    , KBS.個付フラグ, KBS.個付内容量, KBS.食品群, KBS.食品コード, KBS.食品枝番 "
                strSql = strSql & "    , KBS.業者コード, KBS.切り方コード  "

                strSql = strSql & "	   , CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称] "
                strSql = strSql & "	   , CASE WHEN K.切り方名 IS NULL THEN '' ELSE K.切り方名 END [切り方名] "
                strSql = strSql & "	   , CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] "
                strSql = strSql & "	   , CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] "
                strSql = strSql & "	   , CASE WHEN SH.課税区分  IS NULL THEN 0  ELSE SH.課税区分  END [課税区分] "

                ''アレルギーフラグ(登録されているアレルギー項目が一件でもあればtrue)
                strSql = strSql & "    , CASE WHEN EXISTS( "
                strSql = strSql & "                 SELECT AL.アレルギー項目コード FROM M_アレルギー食品 AL "
                strSql = strSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSql = strSql & "                 WHERE SH.食品群 = AL.食品群 AND SH.食品コード = AL.食品コード AND SH.食品枝番 = AL.食品枝番) "
                strSql = strSql & "         THEN '1' ELSE '0' END [アレルギーフラグ] "
                ''複合食品のアレルギーフラグ
                strSql = strSql & "    , CASE WHEN EXISTS( "
                strSql = strSql & "                 SELECT AL.アレルギー項目コード "
                strSql = strSql & "                 FROM M_複合食品 FS "
                strSql = strSql & "                 INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番  "
                strSql = strSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSql = strSql & "                 WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番 ) "
                strSql = strSql & "         THEN '1' ELSE '0' END [複合食品アレルギーフラグ] "

                strSql = strSql & "	   , CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1]" & _
                                         ", CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2]" & _
                                         ", CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3]" & _
                                         ", CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]"
                strSql = strSql & "	   , CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1]" & _
                                         ", CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2]" & _
                                         ", CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3]" & _
                                         ", CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]"
                strSql = strSql & "	   , CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1]" & _
                                         ", CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2]" & _
                                         ", CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3]" & _
                                         ", CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]"
                strSql = strSql & "    , CASE WHEN SH.糖尿区分 IS NULL THEN 0 ELSE SH.糖尿区分 END [糖尿区分] "
                strSql = strSql & "    , CASE WHEN SH.腎臓区分 IS NULL THEN 0 ELSE SH.腎臓区分 END [腎臓区分] "
                ' {1} is select field 0 and is appended after the fixed columns, so a non-empty
                ' value must begin with a comma.
                strSql = strSql & "    {1} "
                strSql = strSql & "FROM " & strKBT_Base & " KBT "
                strSql = strSql & "INNER JOIN " & strKBR_Base & " KBR "
                strSql = strSql & "ON  KBR.献立原案番号 = KBT.献立原案番号 "
                strSql = strSql & "    AND KBR.献立年月 = KBT.献立年月 "
                strSql = strSql & "    AND KBR.時間区分 = KBT.時間区分 "
                strSql = strSql & "    AND KBR.食種区分 = KBT.食種区分 "
                strSql = strSql & "    AND KBR.献立枝番 = KBT.献立枝番 "
                strSql = strSql & "    AND KBR.献立番号 = KBT.献立番号 "
                strSql = strSql & "INNER JOIN " & strKBS_Base & " KBS "
                strSql = strSql & "ON  KBS.献立原案番号 = KBR.献立原案番号 "
                strSql = strSql & "    AND KBS.献立年月 = KBR.献立年月 "
                strSql = strSql & "    AND KBS.時間区分 = KBR.時間区分 "
                strSql = strSql & "    AND KBS.食種区分 = KBR.食種区分 "
                strSql = strSql & "    AND KBS.献立枝番 = KBR.献立枝番 "
                strSql = strSql & "    AND KBS.献立番号 = KBR.献立番号 "
                strSql = strSql & "    AND KBS.料理番号 = KBR.料理番号 "
                strSql = strSql & "LEFT JOIN M_食品 SH ON  KBS.食品群 = SH.食品群 AND KBS.食品コード = SH.食品コード AND KBS.食品枝番 = SH.食品枝番 "
                strSql = strSql & "LEFT JOIN M_食品成分 SS ON  SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 "
                strSql = strSql & "LEFT JOIN M_業者 G ON G.業者コード = KBS.業者コード "
                strSql = strSql & "LEFT JOIN M_切り方 K ON K.切り方コード = KBS.切り方コード "

                ' {0} is the rewritten WHERE and comes after every join, so it can filter on SH,
                ' G, K and the menu aliases.
                strSql = strSql & "	{0}  "

                strSql = strSql & "ORDER BY KBR.献立原案番号, KBR.献立年月, KBR.時間区分, KBR.食種区分, KBR.献立枝番, KBR.献立番号 "
                strSql = strSql & "         , KBR.料理番号, KBS.料理内表示番号 , KBS.個付番号"
                strSql = String.Format(strSql, strWork_Where, strPrmSelect(0))

            Case clsEnum.e_data_kind.k_gen_SelectMenu

                strSql = "SELECT KBR.*, SY.食種略称, TM.時間区分略称 "
                ' 選択メニュー shows 献立枝番 0 as 基 and 1 to 4 as full-width digits. Any other branch
                ' number has no WHEN, so the column is NULL.
                strSql = strSql & " , CASE KBR.献立枝番 WHEN 0 THEN '基' WHEN 1 THEN '１' WHEN 2 THEN '２' WHEN 3 THEN '３' WHEN 4 THEN '４' END [選択メニュー]"
                strSql = strSql & " FROM {0} KBR "
                strSql = strSql & " LEFT JOIN M_時間区分 TM ON KBR.時間区分=TM.時間区分 "
                strSql = strSql & " LEFT JOIN M_食種 SY ON KBR.食種区分=SY.食種区分 "
                strSql = strSql & " {1} "
                ' 献立番号 is ordered before 食種区分, 時間区分 and 献立枝番, so every branch of one menu number
                ' is listed together.
                strSql = strSql & " ORDER BY KBR.献立原案番号"
                strSql = strSql & "        , KBR.献立年月"
                strSql = strSql & "        , KBR.献立番号"
                strSql = strSql & "        , KBR.食種区分"
                strSql = strSql & "        , KBR.時間区分"
                strSql = strSql & "        , KBR.献立枝番"
                strSql = strSql & "        , KBR.料理番号"

                ' Table field 0 names the dish table and has no default, so the caller must supply
                ' it.
                strSql = String.Format(strSql, strPrmTblNm(0), strWork_Where)

        End Select

        ' Returns an empty string for any data kind this method does not handle.
        Return strSql

    End Function

End Class
