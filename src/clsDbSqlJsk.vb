' Builds SQL Server query text that reads menu-record, planned-food and dish data, with the shape
' of the query chosen by a data-kind enum value. fncGetSqlString splits its tab-separated
' arguments and rewrites the long table names in the WHERE text and the first select fragment to
' the aliases KT, KR and KS. It then fills a fixed template for that kind with String.Format.
' Kinds it does not handle go to the overridable fncGetSqlSisetu, but only when the package kind
' in clsShard is sisetsu; that method receives the split arrays and the already prefixed WHERE
' text. The class holds no fields, so each result depends only on the arguments and the shared
' values read from clsShard.
Imports FarPoint.Win.Spread

'------------------------------------------------------------------------------------------------------------------------------------
' データベース操作用の　Sqlクエリ文字列を生成するクラス
'------------------------------------------------------------------------------------------------------------------------------------
' 内　容：データベース操作用のSQLクエリ文字列を生成する関数を提供する
'------------------------------------------------------------------------------------------------------------------------------------
Public Class clsDbSqlJsk

#Region "SQL生成関数 （事業所版）"
    '----------------------------------------------------------------------------------------------------------------------------
    ' 機能：引数に応じた選択クエリーを返す
    ' 返値：prm_Sql      String      返却クエリ（SQL文）
    ' 引数：prm_data_kind e_data_kind  データ種別
    '       prm_strSelect     選択されたフィールド名
    '       prm_strWhere      選択された抽出文字列(空の場合は空文を生成
    '       prm_strTblNm　　　テーブル名   
    '       prm_strFlg        抽出条件のテーブル名
    ' 説明：　
    '----------------------------------------------------------------------------------------------------------------------------
    Public Function fncGetSqlString(ByVal prm_data_kind As clsEnum.e_data_kind, _
                         Optional ByVal prm_strSelect As String = "", _
                         Optional ByVal prm_strWhere As String = "", _
                         Optional ByVal prm_strTblNm As String = "", _
                         Optional ByVal prm_strFlg As String = "") As String

        Dim strDistinct As String
        Dim Ii As Integer
        Dim strSql As String = ""
        Dim strWhere As String = ""
        Dim strSelect() As String
        Dim strWhereArray() As String
        Dim strTables() As String
        Dim strFlgArray() As String
        Dim strTblNmKnd As String
        Dim strTblNmHnp As String
        Dim strTblNmHnp1 As String
        Dim strTblNmShn As String

        '*******************************************
        '引数のタブ区切りからの分解を行う
        '*******************************************
        strSelect = prm_strSelect.Split(CChar(vbTab))
        ' String.Split on an empty string returns one empty element, so index 0 of each array
        ' always exists and an omitted argument reads as "". Later indices exist only when the
        ' caller joined that many parts with tabs, and a Nothing argument would make Split throw.
        strWhereArray = prm_strWhere.Split(CChar(vbTab))
        strTables = prm_strTblNm.Split(CChar(vbTab))
        ' The flag array carries a kind-specific extra: dish-name search text for 7009, text
        ' placed after the derived table for 7021, the tax switch for 7022 and the work-table
        ' switch for 7023.
        strFlgArray = prm_strFlg.Split(CChar(vbTab))

        '----------------------------------------------------------------------------------------------
        ' 選択句
        '----------------------------------------------------------------------------------------------
        strDistinct = "DISTINCT"

        '**********************************
        ' 検索条件の編集　
        '**********************************
        ' ＷＨＥＲＥ句
        strWhere = If(strWhereArray(0).Length > 0, "WHERE " & strWhereArray(0), "")

        '------------------------------
        'T_献立実績登録名の置き換え
        '--------------------------

        strWhere = strWhere.Replace("T_献立実績料理", "KR")
        ' strWhere is now either empty or "WHERE " plus the caller's condition, and full table
        ' names in it become the aliases the templates use. The longer names must be replaced
        ' first: "T_献立実績料理.料理番号 = 3" becomes "KR.料理番号 = 3", whereas replacing "T_献立実績" first would
        ' leave "KT料理.料理番号 = 3".
        strWhere = strWhere.Replace("T_献立実績食品", "KS")
        strWhere = strWhere.Replace("T_献立実績", "KT")

        ' Skipped when no select fragment is given; strSelect then holds a single empty element,
        ' which the templates insert as nothing.
        If Not prm_strSelect = "" Then 'キー情報以外について実行

            '-------------------------------
            'T_献立実績登録名の置き換え T_献立実績料理 T_献立実績食品 T_献立実績の順で行わないと誤変換発生
            '-------------------------------
            ' 引数より渡されてきた値を元に条件の生成
            For Ii = 0 To UBound(strSelect)

                strSelect(Ii) = strSelect(Ii).Replace("T_献立実績料理", "KR")
                strSelect(Ii) = strSelect(Ii).Replace("T_献立実績食品", "KS")
                strSelect(Ii) = strSelect(Ii).Replace("T_献立実績", "KT")

            Next Ii
        End If


        ' Each case fills its {n} placeholders with one String.Format at the end, so any text
        ' joined into the template itself, rather than passed as a format argument, must not
        ' contain unpaired braces. Kinds with no case here fall to Case Else.
        Select Case prm_data_kind

            Case clsEnum.e_data_kind.gam_data_kintai_sinsei '7001

                strTblNmKnd = "T_献立実績"

                ' A first table name, when given, replaces the default, so the same SELECT * can
                ' read another table under the alias KT. An empty strTables(0) gives "SELECT *
                ' FROM T_献立実績 KT" followed by the filter and the five-column sort.
                If strTables(0).Length > 0 Then
                    strTblNmKnd = strTables(0)
                End If

                strSql = "SELECT * "
                strSql = strSql & "FROM {0} KT "
                strSql = strSql & "{1}  "
                strSql = strSql & "ORDER BY  施設番号, 時間区分, 食種区分, 献立枝番, 献立日"
                strSql = String.Format(strSql, strTblNmKnd, strWhere)

            ' Returns one row per dish of table {0}, with its key, cooking class and name, plus
            ' the per-dish aggregates of its food rows computed in the KS3 subquery and a milk
            ' flag.
            Case clsEnum.e_data_kind.gam_data_kintai_suuryouryouhinmeisai  '7002

                strTblNmHnp = ""

                ' The outer WHERE filters KR rows, while this copy, with "KR." turned into "KS.",
                ' filters the food rows inside the grouped subquery. For instance "WHERE KR.施設番号 =
                ' 5" becomes "WHERE KS.施設番号 = 5" there, so both levels are limited the same way.
                strTblNmHnp = Replace(strWhere, "KR.", "KS.")

                strSql = "SELECT "
                strSql = strSql & " KR.施設番号"
                strSql = strSql & ", KR.時間区分"
                strSql = strSql & ", KR.食種区分"
                strSql = strSql & ", KR.献立枝番"
                strSql = strSql & ", KR.献立日"
                strSql = strSql & ", KR.料理番号"
                strSql = strSql & ", KR.調理形態大分類 "
                strSql = strSql & ", KR.調理形態小分類 "
                strSql = strSql & ", KR.料理名 "
                strSql = strSql & ", KR.明細数 "

                ' 料理牛乳フラグ is 1 only when the grouped 食品牛乳フラグ is exactly 1000 and the dish's
                ' 調理形態大分類 and 小分類 equal the two halves of clsShard.pub_strMilkCode split at "-".
                ' That setting therefore needs at least one "-", or index 1 throws. A dish with no
                ' food rows gets NULL from the LEFT JOIN and so 0.
                strSql = strSql & String.Format(", CASE WHEN 食品牛乳フラグ=1000 AND 調理形態大分類={0} AND 調理形態小分類={1} THEN 1 ELSE 0 END [料理牛乳フラグ] ",
                                                clsShard.pub_strMilkCode.Split(CChar("-"))(0), _
                                                clsShard.pub_strMilkCode.Split(CChar("-"))(1))
                strSql = strSql & ", KS3.* "
                strSql = strSql & " FROM {0} KR "
                strSql = strSql & " LEFT JOIN ("
                strSql = strSql & "   SELECT KS2.献立日, KS2.料理番号 "
                strSql = strSql & "        , MAX(KS2.料理内表示番号) AS [最大料理内表示番号] "
                ' Each food row adds 1000 when its 食品群 and 食品コード equal the two halves of
                ' pub_strMilkShnCode, and 1 otherwise. The sum is therefore exactly 1000 only for
                ' a dish whose single food row is that item: that item alone gives 1000, it plus
                ' one other food gives 1001, and two other foods give 2.
                strSql = strSql & String.Format("         ,SUM(CASE WHEN 食品群={0} AND 食品コード={1} THEN 1000 ELSE 1 END) [食品牛乳フラグ] ",
                                                clsShard.pub_strMilkShnCode.Split(CChar("-"))(0), _
                                                clsShard.pub_strMilkShnCode.Split(CChar("-"))(1))

                ' {4} receives strSelect(0) directly after 食品牛乳フラグ with no comma, so a non-empty
                ' fragment must begin with one. Because the subquery groups by 献立日 and 料理番号, its
                ' columns must be aggregates, typically over the SS.* columns, 一人分量g1 and 残食率
                ' selected below.
                strSql = strSql & "          {4} "
                strSql = strSql & "   FROM ("
                strSql = strSql & "     SELECT KS.献立日, KS.料理番号, KS.食品群, KS.食品コード, KS.食品枝番, KS.熱損耗フラグ, KR2.残食率 "
                strSql = strSql & "          , KS.料理内表示番号 "
                ' A row keeps its 一人分量g1 when 個付フラグ is 0, or when it is 1 and its 個付番号 matches the
                ' one found through GC. Any other individually packed row counts as 0 g, so among
                ' packed rows only the matching ones contribute amounts.
                strSql = strSql & "         , CASE WHEN KS.個付フラグ=0 OR (KS.個付フラグ=1 AND KS.個付番号=GC.個付番号) THEN KS.一人分量g1 ELSE 0 END [一人分量g1] "
                strSql = strSql & "         , SS.* "
                strSql = strSql & "     FROM {1} KS "
                strSql = strSql & "     INNER JOIN M_施設 MS ON MS.施設番号=KS.施設番号 "
                ' GC is class 1 of the facility's 基準学年. When no such row exists, GC.個付番号 is NULL,
                ' the comparison above is never true, and every row with 個付フラグ 1 counts as 0.
                strSql = strSql & "     LEFT JOIN M_学年クラス GC ON GC.施設番号=MS.施設番号 AND GC.学年番号 = MS.基準学年 AND GC.クラス番号=1 "
                strSql = strSql & "     LEFT JOIN M_食品 SH ON  SH.食品群 = KS.食品群 AND SH.食品コード = KS.食品コード AND SH.食品枝番 = KS.食品枝番 "
                strSql = strSql & "     LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番  "
                ' KR2 rejoins the dish table {0} on all six key columns to give each food row its
                ' dish's 残食率, which the aggregates in {4} can use.
                strSql = strSql & "     LEFT JOIN {0} KR2 ON KR2.施設番号 = KS.施設番号 "
                strSql = strSql & "         AND KR2.時間区分 = KS.時間区分 AND KR2.食種区分 = KS.食種区分 "
                strSql = strSql & "         AND KR2.献立枝番 = KS.献立枝番 AND KR2.献立日 = KS.献立日 AND KR2.料理番号 = KS.料理番号 "
                strSql = strSql & "     {2} ) KS2 "
                strSql = strSql & "   GROUP BY KS2.献立日, KS2.料理番号) KS3 "
                strSql = strSql & "   ON  KS3.献立日 = KR.献立日"
                strSql = strSql & "   AND KS3.料理番号 = KR.料理番号"
                strSql = strSql & " {3} "
                strSql = strSql & " ORDER BY KR.施設番号, KR.時間区分, KR.食種区分, KR.献立枝番, KR.献立日, KR.料理番号"
                ' Placeholders map as {0} dish table, {1} food table, {2} the KS-prefixed filter,
                ' {3} the outer filter and {4} the aggregate fragment. strTables must hold two
                ' tab-separated names, or index 1 throws. Since KS3 groups only by 献立日 and 料理番号,
                ' food rows of different facilities or menus sharing those two values fall into
                ' one group unless {2} narrows them.
                strSql = String.Format(strSql, strTables(0), strTables(1), strTblNmHnp, strWhere, strSelect(0))


            ' Returns one row per food line of the fixed tables T_献立実績, T_献立実績料理 and T_献立実績食品,
            ' joined on their shared key. Master names, unit and price columns and planned-order
            ' values are attached, and missing masters give '' or 0 instead of NULL through the
            ' CASE expressions.
            Case clsEnum.e_data_kind.g_am_data_mikaku    '7003

                strSql = "SELECT KR.料理番号, KS.連番, KS.個付番号 "
                strSql = strSql & "    , KT.料理数 "
                strSql = strSql & "    , KT.献立区分, KT.実績登録フラグ, KT.イメージファイル "
                strSql = strSql & "    , KR.明細数 "
                strSql = strSql & "    , KR.調理形態大分類 , KR.調理形態小分類 "
                strSql = strSql & "    , KR.料理名 , KR.料理名かな "
                strSql = strSql & "    , KR.調理指示 "
                strSql = strSql & "    , KR.残食量, KR.出来上がり重量, KR.残食率 "
                strSql = strSql & "    , KS.一人分量単位 "
                strSql = strSql & "    , KS.使用量単位 [実績使用量単位]"
                strSql = strSql & "    , KS.一人分量1, KS.一人分量g1, KS.使用量1 [実績使用量1] "
                strSql = strSql & "    , KS.一人分量2, KS.一人分量g2, KS.使用量2 [実績使用量2] "
                strSql = strSql & "    , KS.熱損耗フラグ "
                strSql = strSql & "    , KS.料理内表示番号 "
                strSql = strSql & "    , KS.個付フラグ, KS.個付内容量, KS.食品群, KS.食品コード, KS.食品枝番 "
                strSql = strSql & "	   , KS.納品量 , KS.納品量単位, KS.納品単価 [単価] "
                strSql = strSql & "	   , KS.納品業者コード [業者コード], KS.切り方コード "
                strSql = strSql & "	   , KS.予定連番 "
                strSql = strSql & "	   , KS.産地コード [産地コード] "
                strSql = strSql & "	   , CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称] "
                strSql = strSql & "	   , CASE WHEN K.切り方名 IS NULL THEN '' ELSE K.切り方名 END [切り方名] "
                strSql = strSql & "	   , CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] "
                strSql = strSql & "	   , CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] "
                strSql = strSql & "	   , CASE WHEN SH.課税区分  IS NULL THEN 0 ELSE SH.課税区分 END [課税区分] "
                strSql = strSql & "	   , CASE WHEN SH.消費税率区分  IS NULL THEN 0 ELSE SH.消費税率区分 END [消費税率区分] "
                strSql = strSql & "	   , CASE WHEN SH.発注業者コード IS NULL THEN 0 ELSE SH.発注業者コード END [食品発注業者コード] "
                strSql = strSql & "	   , CASE WHEN HG.業者略称 IS NULL THEN '' ELSE HG.業者略称 END [食品発注業者略称] "
                strSql = strSql & "	   , CASE WHEN S.産地略称 IS NULL THEN ''  ELSE S.産地略称 END [産地略称] "
                strSql = strSql & "	   , CASE WHEN SH.発注単位 IS NULL THEN 0  ELSE SH.発注単位 END [発注単位] "
                ' アレルギーフラグ is the string '1' when the food itself has any allergy item whose
                ' M_アレルギー項目 row has 表示フラグ 1. The next column checks the same through the food's
                ' M_複合食品 components, so a composite food can be flagged by the second column
                ' alone.
                strSql = strSql & "    , CASE WHEN EXISTS( "
                strSql = strSql & "                 SELECT AL.アレルギー項目コード FROM M_アレルギー食品 AL "
                strSql = strSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSql = strSql & "                 WHERE SH.食品群 = AL.食品群 AND SH.食品コード = AL.食品コード AND SH.食品枝番 = AL.食品枝番) "
                strSql = strSql & "         THEN '1' ELSE '0' END [アレルギーフラグ] "

                strSql = strSql & "    , CASE WHEN EXISTS( "
                strSql = strSql & "                 SELECT AL.アレルギー項目コード "
                strSql = strSql & "                 FROM M_複合食品 FS "
                strSql = strSql & "                 INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番  "
                strSql = strSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSql = strSql & "                 WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番) "
                strSql = strSql & "         THEN '1' ELSE '0' END [複合食品アレルギーフラグ] "

                strSql = strSql & "	   , CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1], CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2], CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3], CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]"
                strSql = strSql & "	   , CASE WHEN SH.換算1 IS NULL THEN 0  ELSE SH.換算1 END [換算1], CASE WHEN SH.換算2 IS NULL THEN 0  ELSE SH.換算2 END [換算2], CASE WHEN SH.換算3 IS NULL THEN 0  ELSE SH.換算3 END [換算3], CASE WHEN SH.換算4 IS NULL THEN 0  ELSE SH.換算4 END [換算4]"
                strSql = strSql & "	   , CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1], CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2], CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3], CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]"
                strSql = strSql & "	   , CASE WHEN KYS.使用量1    IS NULL THEN 0 ELSE KYS.使用量1    END [使用量1] "
                strSql = strSql & "	   , CASE WHEN KYS.使用量2    IS NULL THEN 0 ELSE KYS.使用量2    END [使用量2] "
                strSql = strSql & "	   , CASE WHEN KYS.使用量単位 IS NULL THEN 0 ELSE KYS.使用量単位 END [使用量単位] "
                strSql = strSql & "	   , CASE WHEN KYS.発注量     IS NULL THEN 0 ELSE KYS.発注量     END [発注量] "
                ' When no planned row matches, 発注量単位 falls back to the actual row's 一人分量単位 rather
                ' than 0, unlike the other planned columns.
                strSql = strSql & "	   , CASE WHEN KYS.発注量単位 IS NULL THEN KS.一人分量単位 ELSE KYS.発注量単位 END [発注量単位] "
                strSql = strSql & "	   , CASE WHEN KYS.備考       IS NULL THEN '' ELSE KYS.備考      END [備考] "
                strSql = strSql & "	   , CASE WHEN KYS.一括合算   IS NULL THEN 0 ELSE KYS.一括合算   END [一括合算] "
                ' {1} takes strSelect(0) after 一括合算 without a comma, so extra columns must start
                ' with one; they can use any alias joined below, including SS.
                strSql = strSql & "    {1} "
                strSql = strSql & "FROM T_献立実績 KT " & vbNewLine
                strSql = strSql & "INNER JOIN T_献立実績料理 KR "
                strSql = strSql & "ON  KR.施設番号 = KT.施設番号 "
                strSql = strSql & "    AND KR.時間区分 = KT.時間区分 "
                strSql = strSql & "    AND KR.食種区分 = KT.食種区分 "
                strSql = strSql & "    AND KR.献立枝番 = KT.献立枝番 "
                strSql = strSql & "    AND KR.献立日   = KT.献立日 " & vbNewLine
                strSql = strSql & "INNER JOIN T_献立実績食品 KS "
                strSql = strSql & "ON  KS.施設番号 = KR.施設番号 "
                strSql = strSql & "    AND KS.時間区分 = KR.時間区分 "
                strSql = strSql & "    AND KS.食種区分 = KR.食種区分 "
                strSql = strSql & "    AND KS.献立枝番 = KR.献立枝番 "
                strSql = strSql & "    AND KS.献立日   = KR.献立日 "
                strSql = strSql & "    AND KS.料理番号 = KR.料理番号 " & vbNewLine
                strSql = strSql & "LEFT JOIN (SELECT 連番, 個付番号 "
                strSql = strSql & "                , 発注量, 発注量単位, 産地コード, 備考, 一括合算 "
                strSql = strSql & "                , 使用量単位 , 使用量1 ,使用量2 "
                strSql = strSql & "           FROM T_献立予定食品 {2} ) KYS "
                ' KYS links each actual food row to a planned row by 予定連番 and 個付番号 only. If
                ' several planned rows passing {2} share those two values, the food line is
                ' repeated once per match.
                strSql = strSql & "ON  KYS.連番 = KS.予定連番 AND KYS.個付番号 = KS.個付番号 " & vbNewLine
                strSql = strSql & "LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & vbNewLine
                strSql = strSql & "LEFT JOIN M_食品成分 SS ON  SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番  " & vbNewLine
                strSql = strSql & "LEFT JOIN M_業者 G ON G.業者コード = KS.納品業者コード " & vbNewLine
                strSql = strSql & "LEFT JOIN M_業者 HG ON HG.業者コード = SH.発注業者コード "
                strSql = strSql & "LEFT JOIN M_切り方 K ON K.切り方コード = KS.切り方コード "
                strSql = strSql & "LEFT JOIN M_産地 S ON S.産地コード = KS.産地コード " & vbNewLine
                strSql = strSql & "	{0}  " & vbNewLine
                strSql = strSql & "ORDER BY KR.料理番号, KS.料理内表示番号 , KS.個付番号 "

                strTblNmHnp1 = ""
                ' The planned-food subquery sees no outer aliases, so its filter is the WHERE text
                ' with every "KR." removed: "WHERE KR.施設番号 = 5" becomes "WHERE 施設番号 = 5".
                ' Conditions qualified with KT. or KS. stay qualified and are not visible inside
                ' that subquery, so filters for this kind are written on KR columns.
                strTblNmHnp1 = Replace(strWhere, "KR.", "")

                ' {0} is the outer filter, {1} the extra columns and {2} the stripped filter for
                ' the planned-food subquery.
                strSql = String.Format(strSql, strWhere, strSelect(0), strTblNmHnp1)

            Case clsEnum.e_data_kind.gam_data_kintai_mikaku '7006

                ' strSql is still empty here, so &= builds the query from scratch; the result is
                ' every column of the T_献立実績 rows matching the filter, in no set order.
                strSql &= "SELECT * "
                strSql &= "FROM T_献立実績 KT "
                strSql &= "{0} "
                strSql = String.Format(strSql, strWhere)

            Case clsEnum.e_data_kind.g_amGrp_para_Plan_Menu '7009
                ' DISTINCT is used only with search text, because the join below can match several
                ' dishes of the same menu and would otherwise repeat each KR row once per matching
                ' dish.
                If strFlgArray(0).Length = 0 Then strDistinct = ""

                strSql = "SELECT " & strDistinct & " KR.* "
                strSql = strSql & " FROM {0} KR "

                If strFlgArray(0).Length > 0 Then
                    ' KR2 joins on the five menu key columns but not 料理番号, so the query returns
                    ' every dish of any menu that has at least one dish whose name or kana
                    ' contains the text.
                    strTblNmShn = " INNER JOIN {0} KR2 ON KR.施設番号 = KR2.施設番号 AND KR.時間区分 = KR2.時間区分 AND KR.食種区分 = KR2.食種区分 AND KR.献立枝番 = KR2.献立枝番 AND KR.献立日 = KR2.献立日"
                    ' A space is appended to each name before LIKE, so search text ending in a
                    ' space can match at the end of a name: "カレー " finds "ポークカレー" because "ポークカレー
                    ' " contains it.
                    strTblNmShn = strTblNmShn & " AND (KR2.料理名 + ' ' LIKE '%{1}%' OR KR2.料理名かな + ' ' LIKE '%{1}%') "
                    ' Single quotes are doubled to keep the SQL literal intact. Braces are doubled
                    ' because this text is joined into strSql and passes through String.Format
                    ' again at the end of the case, which turns "{{" back into "{"; without that,
                    ' a "{" in the search text would make the second Format throw.
                    strTblNmShn = String.Format(strTblNmShn, strTables(0), strFlgArray(0).Replace("'", "''").Replace("{", "{{").Replace("}", "}}"))

                    strSql = strSql & strTblNmShn
                End If

                strSql = strSql & " {1} "
                strSql = strSql & " ORDER BY KR.施設番号"
                strSql = strSql & "        , KR.時間区分"
                strSql = strSql & "        , KR.食種区分"
                strSql = strSql & "        , KR.献立枝番"
                strSql = strSql & "        , KR.献立日"
                strSql = strSql & "        , KR.料理番号"

                ' {0} here is the FROM table of the first line, since the join text had its own
                ' {0} filled above; {1} is the filter.
                strSql = String.Format(strSql, strTables(0), strWhere)

            Case Else
                ' Other kinds are built only for the sisetsu package kind. For any other package,
                ' or a kind neither method handles, the empty strSql is returned.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strSql = fncGetSqlSisetu(prm_data_kind, strSelect, strWhereArray, strTables, strFlgArray, strWhere)
                End If

        End Select
        Return strSql
    End Function

    ''' <summary>
    ''' Builds the facility-version queries from the already split arguments and the WHERE text
    ''' prepared by fncGetSqlString, whose T_献立実績 names are already the aliases KT, KR and KS. Being
    ''' Protected Overridable, it lets a derived class replace these templates; kinds it does not
    ''' list return an empty string.
    ''' </summary>
    Protected Overridable Function fncGetSqlSisetu(ByVal prm_data_kind As clsEnum.e_data_kind, _
                ByVal strPrmSelect() As String, _
                ByVal strPrmWhere() As String, _
                ByVal strPrmTblNm() As String, _
                ByVal strPrmFlg() As String, _
                ByVal prm_work_where As String) As String

        Dim strSql As String = ""
        Dim strWkTblNm As String
        Dim strWhere As String = prm_work_where

        Select Case prm_data_kind

            Case clsEnum.e_data_kind.ti_su '7021
                ' This query uses the aliases SI, KS and KT for M_施設, T_献立予定食品 and T_献立予定, so
                ' those table-name prefixes in the filter are rewritten to them; for example
                ' "WHERE T_献立予定食品.施設番号 = 5" becomes "WHERE KS.施設番号 = 5".
                strWhere = strWhere.Replace("M_施設.", "SI.").Replace("T_献立予定食品.", "KS.").Replace("T_献立予定.", "KT.")
                ' The whole query is wrapped as derived table A so that strPrmFlg(0), placed after
                ' it as {1}, can filter or sort on computed columns such as 合計発注量 and 食種表示順 by
                ' their aliases.
                strSql = "SELECT * FROM (" & System.Environment.NewLine
                strSql &= "SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.連番 " & System.Environment.NewLine
                strSql &= "	, KS.個付番号, KS.ロット番号, KS.料理番号, KS.料理内表示番号 " & System.Environment.NewLine
                strSql &= "	, KS.食品群, KS.食品コード, KS.食品枝番, KS.一人分量単位, KS.使用量単位 " & System.Environment.NewLine
                strSql &= "	, KS.納品日, SUBSTRING(KS.納品時刻,1,2) [納品時刻] " & System.Environment.NewLine
                strSql &= "	, KS.発注量g [発注量g1] ,KS.発注量g2 ,KS.発注量g3, KS.発注量g4, KS.発注量g5 " & System.Environment.NewLine
                strSql &= "	, KS.発注量  [発注量1]  ,KS.発注量2  ,KS.発注量3 , KS.発注量4 , KS.発注量5  " & System.Environment.NewLine
                strSql &= "	, KS.発注量単位 " & System.Environment.NewLine
                strSql &= "	, KS.納品量 [納品量1] ,KS.納品量2 ,KS.納品量3, KS.納品量4, KS.納品量5 " & System.Environment.NewLine
                strSql &= "	, KS.納品量単位, KS.納品単価, KS.納品業者コード " & System.Environment.NewLine
                strSql &= " , KS.納品産地コード, KS.一括合算 " & System.Environment.NewLine
                strSql &= " , KS.発注グループ年, KS.発注グループ番号 " & System.Environment.NewLine
                strSql &= " , KS.発注登録区分, KS.購入実績フラグ, KS.ステータス " & System.Environment.NewLine
                strSql &= " , KS.発注業者コード, KS.産地コード, KS.発注量単価 " & System.Environment.NewLine
                ' Each total adds the five slots; in SQL a single NULL slot makes that total NULL.
                strSql &= " , KS.発注量g + KS.発注量g2 + KS.発注量g3 + KS.発注量g4 + KS.発注量g5 [合計発注量g] " & System.Environment.NewLine
                strSql &= " , KS.発注量  + KS.発注量2 + KS.発注量3 + KS.発注量4 + KS.発注量5 [合計発注量] " & System.Environment.NewLine
                strSql &= " , KS.納品量  + KS.納品量2 + KS.納品量3 + KS.納品量4 + KS.納品量5 [合計納品量] " & System.Environment.NewLine
                ' With no M_食品 row, 単位1 defaults to 'Kg' with 換算1 1000, the other conversions to 1
                ' and prices to 0, so later arithmetic on these columns does not meet NULL.
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 'Kg' ELSE SH.単位1 END [単位1]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位2 END [単位2]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位3 END [単位3]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.単位4 END [単位4]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 1000 ELSE SH.換算1 END [換算1]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算2 END [換算2]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算3 END [換算3]  " & System.Environment.NewLine
                strSql &= " , CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.換算4 END [換算4]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価1 END [単価1]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価2 END [単価2]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価3 END [単価3]  " & System.Environment.NewLine
                strSql &= " , CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.単価4 END [単価4]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位1 END [ロット単位1] " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位2 END [ロット単位2] " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位3 END [ロット単位3] " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.ロット単位4 END [ロット単位4] " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算1 END [ロット換算1]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算2 END [ロット換算2]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算3 END [ロット換算3]  " & System.Environment.NewLine
                strSql &= " , CASE WHEN SH.食品群 IS NULL THEN 1 ELSE SH.ロット換算4 END [ロット換算4]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価1 END [ロット単価1]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価2 END [ロット単価2]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価3 END [ロット単価3]  " & System.Environment.NewLine
                strSql &= " , CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.ロット単価4 END [ロット単価4]  " & System.Environment.NewLine
                ' A food code missing from M_食品 shows up in 呼び名 as a marker text built from its
                ' group, code and branch, so the row is still listed and can be spotted.
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '*****食品未存在:'+CAST(KS.食品群 AS NVARCHAR(3))+'-'+CAST(KS.食品コード AS NVARCHAR(3))+'-'+KS.食品枝番+'*****' ELSE SH.呼び名  END [呼び名]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN '' ELSE SH.規格 END [規格]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.発注業者コード END [食品発注業者コード]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE SH.発注単位 END [食品発注単位]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN TM.時間区分略称 IS NULL THEN '' ELSE TM.時間区分略称 END [時間区分略称]  " & System.Environment.NewLine
                strSql &= " , CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN S.産地略称 IS NULL THEN '' ELSE S.産地略称 END [産地略称]  " & System.Environment.NewLine
                strSql &= "	, CASE WHEN SSS.表示順 IS NULL THEN 0 ELSE SSS.表示順 END [食種表示順]  " & System.Environment.NewLine
                strSql &= "FROM T_献立予定食品 KS " & System.Environment.NewLine
                strSql &= "INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 " & System.Environment.NewLine
                ' INNER JOINs on M_施設 and M_時間区分 drop planned rows whose facility or time code has
                ' no master row; the other masters are LEFT JOINs with the defaults above.
                strSql &= "INNER JOIN M_時間区分 TM ON TM.時間区分 = KS.時間区分 " & System.Environment.NewLine
                strSql &= "LEFT  JOIN M_施設食種 SSS ON KS.施設番号=SSS.施設番号 AND KS.食種区分=SSS.食種区分 " & System.Environment.NewLine
                strSql &= "LEFT  JOIN M_食品 SH ON KS.食品群= SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番=SH.食品枝番 " & System.Environment.NewLine
                strSql &= "LEFT  JOIN M_産地 S  ON S.産地コード=KS.納品産地コード " & System.Environment.NewLine
                strSql &= "LEFT  JOIN M_業者 G  ON G.業者コード=KS.納品業者コード " & System.Environment.NewLine
                strSql &= "LEFT  JOIN T_献立予定 KT ON KT.施設番号=KS.施設番号 AND KT.時間区分=KS.時間区分 AND KT.食種区分=KS.食種区分 AND KT.献立枝番=KS.献立枝番 AND KT.献立日=KS.献立日 " & System.Environment.NewLine
                strSql &= "{0} "
                strSql &= ") A " & System.Environment.NewLine
                strSql &= "{1} "
                ' {0} is the rewritten filter inside A and {1} the caller's text after it; an
                ' empty flag leaves A unfiltered and unsorted.
                strSql = String.Format(strSql, strWhere, strPrmFlg(0))

            Case clsEnum.e_data_kind.book_dairyoryouhityou '7022
                ' 料理残食率更新時に利用する、料理別栄養価の読込用
                ' ただし料理１人分の値とする不具合修正24/9/20
                Dim strTmpWhere As String

                strTmpWhere = ""
                strTmpWhere = Replace(strWhere, "KR.", "KS.")

                ' The tax split is switched on only when the flag is exactly "M_食品.消費税率区分"; any
                ' other text, including empty, leaves it off.
                Dim bl_tax_kbn As Boolean = IIf(strPrmFlg(0) = "M_食品.消費税率区分", True, False)

                strSql = "SELECT KR2.* " & System.Environment.NewLine
                strSql = strSql & ", KR.調理形態大分類 " & System.Environment.NewLine
                strSql = strSql & ", KR.調理形態小分類 " & System.Environment.NewLine
                strSql = strSql & ", KR.料理名 " & System.Environment.NewLine
                strSql = strSql & ", KR.明細数 " & System.Environment.NewLine
                strSql = strSql & " FROM {0} KR " & System.Environment.NewLine
                strSql = strSql & " INNER JOIN (" & System.Environment.NewLine
                strSql = strSql & "   SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.料理番号 " & System.Environment.NewLine
                strSql = strSql & "   {3} "
                ' 単価 is the per-portion cost: 使用量単価 divided by (conversion factor for the row's
                ' 一人分量単位 ÷ portion grams), rounded to 2 places per food and summed per dish.
                ' Example: 使用量単価 300, unit 1, 換算1 1000 and 一人分量g1 50 give 300 / (1000 / 50) =
                ' 15.00. A zero price, zero grams or missing food gives 0 before any division, and
                ' a unit outside 0 to 4 makes the term NULL, which SUM skips.
                strSql = strSql & "   ,SUM(ROUND(CASE WHEN 使用量単価 =0 OR KS.一人分量g1=0 OR SH.食品群 IS NULL THEN 0 " & System.Environment.NewLine
                strSql = strSql & "                ELSE 使用量単価 / " & System.Environment.NewLine
                strSql = strSql & "                     (CASE KS.一人分量単位 WHEN 0 THEN 換算1 "
                strSql = strSql & "											  WHEN 1 THEN 換算1 " & System.Environment.NewLine
                strSql = strSql & "											  WHEN 2 THEN 換算2 " & System.Environment.NewLine
                strSql = strSql & "											  WHEN 3 THEN 換算3 " & System.Environment.NewLine
                strSql = strSql & "											  WHEN 4 THEN 換算4 END * 1.0 " & System.Environment.NewLine
                strSql = strSql & "                           / (CASE WHEN KS.一人分量単位 = 0 THEN " & System.Environment.NewLine
                ' For unit 0 the grams are grossed up by the waste rate before dividing; a 廃棄率 of
                ' 100 is treated as 0, since 100 minus 100 would make the divisor zero.
                strSql = strSql & "                                     (ROUND(KS.一人分量g1 / ((100-(CASE WHEN 廃棄率=100 THEN 0 ELSE 廃棄率 END)) / 100), 2)) " & System.Environment.NewLine
                strSql = strSql & "                                   ELSE KS.一人分量g1 END)" & System.Environment.NewLine
                strSql = strSql & "           )END, 2)) [単価] " & System.Environment.NewLine
                ' 外税単価 repeats the same calculation but also gives 0 for foods whose 課税区分 is not
                ' 0, so it sums only the 課税区分 0 items.
                strSql = strSql & "   ,SUM(ROUND(CASE WHEN 使用量単価 =0 OR KS.一人分量g1=0 OR SH.食品群 IS NULL OR SH.課税区分<>0 THEN 0 " & System.Environment.NewLine
                strSql = strSql & "                ELSE 使用量単価 / " & System.Environment.NewLine
                strSql = strSql & "                     (CASE KS.一人分量単位 WHEN 0 THEN 換算1 "
                strSql = strSql & "											  WHEN 1 THEN 換算1 " & System.Environment.NewLine
                strSql = strSql & "											  WHEN 2 THEN 換算2 " & System.Environment.NewLine
                strSql = strSql & "											  WHEN 3 THEN 換算3 " & System.Environment.NewLine
                strSql = strSql & "											  WHEN 4 THEN 換算4 END * 1.0 " & System.Environment.NewLine
                strSql = strSql & "                           / (CASE WHEN KS.一人分量単位 = 0 THEN " & System.Environment.NewLine
                strSql = strSql & "                                     (ROUND(KS.一人分量g1 / ((100-(CASE WHEN 廃棄率=100 THEN 0 ELSE 廃棄率 END)) / 100), 2)) " & System.Environment.NewLine
                strSql = strSql & "                                   ELSE KS.一人分量g1 END)" & System.Environment.NewLine
                strSql = strSql & "           )END, 2)) [外税単価] " & System.Environment.NewLine

                ' With the tax split on, 消費税率区分 is selected and also added to GROUP BY below, so a
                ' dish with foods in two tax classes yields two KR2 rows and therefore two result
                ' rows; a missing food shows class 1.
                If bl_tax_kbn = True Then
                    strSql = strSql & ", CASE WHEN SH.消費税率区分 IS NULL THEN 1 ELSE SH.消費税率区分 END [消費税率区分] " & System.Environment.NewLine
                End If

                strSql = strSql & "   FROM {1} KS " & System.Environment.NewLine
                strSql = strSql & "   LEFT JOIN M_食品 SH ON  SH.食品群 = KS.食品群 AND SH.食品コード = KS.食品コード AND SH.食品枝番 = KS.食品枝番 " & System.Environment.NewLine
                strSql = strSql & "   LEFT JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番 " & System.Environment.NewLine
                strSql = strSql & "   {2} "
                strSql = strSql & "   GROUP BY KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.料理番号 " & System.Environment.NewLine
                If bl_tax_kbn = True Then
                    strSql = strSql & ",SH.消費税率区分" & System.Environment.NewLine
                End If
                ' The inner join keeps only dishes that have at least one food row passing {2};
                ' there is no outer WHERE, so {2} alone decides which dishes are returned.
                strSql = strSql & " ) KR2 " & System.Environment.NewLine
                strSql = strSql & " ON KR2.施設番号 = KR.施設番号 "
                strSql = strSql & "  AND KR2.時間区分 = KR.時間区分 "
                strSql = strSql & "  AND KR2.食種区分 = KR.食種区分 "
                strSql = strSql & "  AND KR2.献立枝番 = KR.献立枝番 "
                strSql = strSql & "  AND KR2.献立日   = KR.献立日 "
                strSql = strSql & "  AND KR2.料理番号 = KR.料理番号 " & System.Environment.NewLine
                strSql = strSql & "ORDER BY KR.施設番号, KR.時間区分, KR.食種区分, KR.献立枝番, KR.献立日, KR.料理番号"

                strTmpWhere = Replace(strWhere, "KR.", "")
                ' {0} and {1} are the dish and food tables, {2} the filter with "KR." stripped so
                ' its bare columns resolve against KS, SH or SS, and {3} extra aggregate columns,
                ' which must begin with a comma because they follow 料理番号 directly.
                strSql = String.Format(strSql, strPrmTblNm(0), strPrmTblNm(1), strTmpWhere, strPrmSelect(0))

            Case clsEnum.e_data_kind.kintai_suuryou_comment_p '7023
                ' 金胎献立実績入力帳票（コメント登録ありの場合）用データの検索SQL

                strWkTblNm = strPrmTblNm(0)

                ' The dish and food table names are the base name plus 料理 and 食品, so "T_献立実績"
                ' gives "T_献立実績料理" and "T_献立実績食品"; strPrmTblNm(0) must be a base name that has
                ' such companions.
                Dim strWhereKR As String = strPrmTblNm(0) & "料理"
                Dim strWhereKS As String = strPrmTblNm(0) & "食品"

                ' A non-empty flag routes all three names through clsDbMain.fncChgWkTblNm and uses
                ' what it returns; an empty flag keeps the names as built.
                If strPrmFlg(0).Length > 0 Then
                    Dim work As New clsDbMain
                    strWkTblNm = work.fncChgWkTblNm(strWkTblNm)
                    strWhereKR = work.fncChgWkTblNm(strWhereKR)
                    strWhereKS = work.fncChgWkTblNm(strWhereKS)
                End If

                strSql = "SELECT KT.時間区分, KR.料理番号, KS.連番, KS.個付番号 " & System.Environment.NewLine
                strSql = strSql & "    , KT.料理数 " & System.Environment.NewLine
                strSql = strSql & "    , KT.献立区分, KT.実績登録フラグ, KT.イメージファイル " & System.Environment.NewLine
                strSql = strSql & "    , KR.明細数 " & System.Environment.NewLine
                strSql = strSql & "    , KR.調理形態大分類 , KR.調理形態小分類 " & System.Environment.NewLine
                strSql = strSql & "    , KR.料理名 , KR.料理名かな " & System.Environment.NewLine
                strSql = strSql & "    , KR.調理指示 " & System.Environment.NewLine
                strSql = strSql & "    , KR.残食量, KR.出来上がり重量, KR.残食率 " & System.Environment.NewLine
                strSql = strSql & "    , KS.一人分量単位 " & System.Environment.NewLine
                strSql = strSql & "    , KS.使用量単位 [実績使用量単位]" & System.Environment.NewLine
                strSql = strSql & "    , KS.一人分量1, KS.一人分量g1, KS.使用量1 [実績使用量1] " & System.Environment.NewLine
                strSql = strSql & "    , KS.一人分量2, KS.一人分量g2, KS.使用量2 [実績使用量2] " & System.Environment.NewLine
                strSql = strSql & "    , KS.使用量3 [実績使用量3], KS.使用量4 [実績使用量4], KS.使用量5 [実績使用量5] " & System.Environment.NewLine
                strSql = strSql & "    , KS.使用量単価 [単価] " & System.Environment.NewLine
                strSql = strSql & "    , KS.熱損耗フラグ " & System.Environment.NewLine
                strSql = strSql & "    , KS.料理内表示番号 " & System.Environment.NewLine
                strSql = strSql & "    , KS.個付フラグ, KS.個付内容量, KS.食品群, KS.食品コード, KS.食品枝番 " & System.Environment.NewLine
                strSql = strSql & "	   , KS.納品量 , KS.納品量単位, KS.納品単価 " & System.Environment.NewLine
                strSql = strSql & "	   , KS.納品業者コード [業者コード], KS.切り方コード " & System.Environment.NewLine
                strSql = strSql & "	   , KS.予定連番 " & System.Environment.NewLine
                strSql = strSql & "	   , KS.産地コード [産地コード] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN K.切り方名 IS NULL THEN '' ELSE K.切り方名 END [切り方名] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.呼び名  IS NULL THEN '' ELSE SH.呼び名  END [呼び名] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.廃棄率  IS NULL THEN 0  ELSE SH.廃棄率  END [廃棄率] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.課税区分  IS NULL THEN 0 ELSE SH.課税区分 END [課税区分] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.発注業者コード IS NULL THEN 0 ELSE SH.発注業者コード END [食品発注業者コード] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN HG.業者略称 IS NULL THEN '' ELSE HG.業者略称 END [食品発注業者略称] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN S.産地略称 IS NULL THEN ''  ELSE S.産地略称 END [産地略称] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.発注単位 IS NULL THEN 0  ELSE SH.発注単位 END [発注単位] " & System.Environment.NewLine
                strSql = strSql & "    , CASE WHEN EXISTS( "
                strSql = strSql & "                 SELECT AL.アレルギー項目コード FROM M_アレルギー食品 AL "
                strSql = strSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSql = strSql & "                 WHERE SH.食品群 = AL.食品群 AND SH.食品コード = AL.食品コード AND SH.食品枝番 = AL.食品枝番) "
                strSql = strSql & "         THEN '1' ELSE '0' END [アレルギーフラグ] " & System.Environment.NewLine

                strSql = strSql & "    , CASE WHEN EXISTS( "
                strSql = strSql & "                 SELECT AL.アレルギー項目コード "
                strSql = strSql & "                 FROM M_複合食品 FS "
                strSql = strSql & "                 INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番  "
                strSql = strSql & "                 INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSql = strSql & "                 WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番) "
                strSql = strSql & "         THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " & System.Environment.NewLine

                strSql = strSql & "	   , CASE WHEN SH.単位1 IS NULL THEN '' ELSE SH.単位1 END [単位1], CASE WHEN SH.単位2 IS NULL THEN '' ELSE SH.単位2 END [単位2], CASE WHEN SH.単位3 IS NULL THEN '' ELSE SH.単位3 END [単位3], CASE WHEN SH.単位4 IS NULL THEN '' ELSE SH.単位4 END [単位4]" & System.Environment.NewLine
                ' Lot units, conversions and prices are returned as 単位5 to 8, 換算5 to 8 and 単価5 to
                ' 8, continuing the numbering of the regular columns; missing conversions default
                ' to 1 so they can be divided by.
                strSql = strSql & "	   , CASE WHEN SH.ロット単位1 IS NULL THEN '' ELSE SH.ロット単位1 END [単位5], CASE WHEN SH.ロット単位2 IS NULL THEN '' ELSE SH.ロット単位2 END [単位6], CASE WHEN SH.ロット単位3 IS NULL THEN '' ELSE SH.ロット単位3 END [単位7], CASE WHEN SH.ロット単位4 IS NULL THEN '' ELSE SH.ロット単位4 END [単位8]" & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.換算1 IS NULL THEN 1  ELSE SH.換算1 END [換算1], CASE WHEN SH.換算2 IS NULL THEN 1  ELSE SH.換算2 END [換算2], CASE WHEN SH.換算3 IS NULL THEN 1  ELSE SH.換算3 END [換算3], CASE WHEN SH.換算4 IS NULL THEN 1  ELSE SH.換算4 END [換算4]" & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.ロット換算1 IS NULL THEN 1 ELSE SH.ロット換算1 END [換算5], CASE WHEN SH.ロット換算2 IS NULL THEN 1 ELSE SH.ロット換算2 END [換算6], CASE WHEN SH.ロット換算3 IS NULL THEN 1 ELSE SH.ロット換算3 END [換算7], CASE WHEN SH.ロット換算4 IS NULL THEN 1 ELSE SH.ロット換算4 END [換算8]" & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.単価1 IS NULL THEN 0  ELSE SH.単価1 END [単価1], CASE WHEN SH.単価2 IS NULL THEN 0  ELSE SH.単価2 END [単価2], CASE WHEN SH.単価3 IS NULL THEN 0  ELSE SH.単価3 END [単価3], CASE WHEN SH.単価4 IS NULL THEN 0  ELSE SH.単価4 END [単価4]" & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN SH.ロット単価1 IS NULL THEN '' ELSE SH.ロット単価1 END [単価5], CASE WHEN SH.ロット単価2 IS NULL THEN '' ELSE SH.ロット単価2 END [単価6], CASE WHEN SH.ロット単価3 IS NULL THEN '' ELSE SH.ロット単価3 END [単価7], CASE WHEN SH.ロット単価4 IS NULL THEN '' ELSE SH.ロット単価4 END [単価8]" & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.使用量1    IS NULL THEN 0 ELSE KYS.使用量1    END [予定使用量1] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.使用量2    IS NULL THEN 0 ELSE KYS.使用量2    END [予定使用量2] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.使用量3    IS NULL THEN 0 ELSE KYS.使用量3    END [予定使用量3] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.使用量4    IS NULL THEN 0 ELSE KYS.使用量4    END [予定使用量4] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.使用量5    IS NULL THEN 0 ELSE KYS.使用量5    END [予定使用量5] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.使用量単位 IS NULL THEN 0 ELSE KYS.使用量単位 END [使用量単位] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.発注量     IS NULL THEN 0 ELSE KYS.発注量     END [発注量] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.発注量単位 IS NULL THEN KS.一人分量単位 ELSE KYS.発注量単位 END [発注量単位] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.納品量     IS NULL THEN 0 ELSE KYS.納品量     END [予定納品量] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.納品量単位 IS NULL THEN 0 ELSE KYS.納品量単位 END [予定納品量単位] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.納品単価   IS NULL THEN 0 ELSE KYS.納品単価   END [予定納品単価] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.備考       IS NULL THEN '' ELSE KYS.備考      END [備考] " & System.Environment.NewLine
                strSql = strSql & "	   , CASE WHEN KYS.一括合算   IS NULL THEN 0 ELSE KYS.一括合算   END [一括合算] " & System.Environment.NewLine
                strSql = strSql & "    , CASE WHEN SH.糖尿区分 IS NULL THEN 0 ELSE SH.糖尿区分 END [糖尿区分] "
                strSql = strSql & "    , CASE WHEN SH.腎臓区分 IS NULL THEN 0 ELSE SH.腎臓区分 END [腎臓区分] "
                ' {1} follows 腎臓区分 without a comma, so a non-empty extra fragment must start with
                ' one.
                strSql = strSql & "    {1} "
                strSql = strSql & "FROM {2} KT " & System.Environment.NewLine
                strSql = strSql & "INNER JOIN {3} KR "
                strSql = strSql & "ON  KR.施設番号 = KT.施設番号 "
                strSql = strSql & "    AND KR.時間区分 = KT.時間区分 "
                strSql = strSql & "    AND KR.食種区分 = KT.食種区分 "
                strSql = strSql & "    AND KR.献立枝番 = KT.献立枝番 "
                strSql = strSql & "    AND KR.献立日   = KT.献立日 " & System.Environment.NewLine
                strSql = strSql & "INNER JOIN {4} KS "
                strSql = strSql & "ON  KS.施設番号 = KR.施設番号 "
                strSql = strSql & "    AND KS.時間区分 = KR.時間区分 "
                strSql = strSql & "    AND KS.食種区分 = KR.食種区分 "
                strSql = strSql & "    AND KS.献立枝番 = KR.献立枝番 "
                strSql = strSql & "    AND KS.献立日   = KR.献立日 "
                strSql = strSql & "    AND KS.料理番号 = KR.料理番号 " & System.Environment.NewLine
                strSql = strSql & "LEFT JOIN T_献立予定食品 KYS "
                strSql = strSql & "ON KS.施設番号 = KYS.施設番号 "
                strSql = strSql & "  AND KS.時間区分 = KYS.時間区分 "
                strSql = strSql & "  AND KS.食種区分 = KYS.食種区分 "
                strSql = strSql & "  AND KS.献立枝番 = KYS.献立枝番 "
                strSql = strSql & "  AND KS.献立日   = KYS.献立日 "
                strSql = strSql & "  AND KS.予定連番 = KYS.連番 "
                strSql = strSql & "  AND KS.個付番号 = KYS.個付番号 "
                ' Planned rows are matched on the full key plus 予定連番 and 個付番号, and only lot 0 is
                ' taken, so planned rows of other lots do not repeat the food line.
                strSql = strSql & "  AND KYS.ロット番号 = 0 " & System.Environment.NewLine
                strSql = strSql & "LEFT JOIN M_食品 SH ON  KS.食品群 = SH.食品群 AND KS.食品コード = SH.食品コード AND KS.食品枝番 = SH.食品枝番 " & System.Environment.NewLine
                strSql = strSql & "LEFT JOIN M_食品成分 SS ON  SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番 = SH.食品成分枝番  " & System.Environment.NewLine
                strSql = strSql & "LEFT JOIN M_業者 G ON G.業者コード = KS.納品業者コード " & System.Environment.NewLine
                strSql = strSql & "LEFT JOIN M_業者 HG ON HG.業者コード = SH.発注業者コード " & System.Environment.NewLine
                strSql = strSql & "LEFT JOIN M_切り方 K ON K.切り方コード = KS.切り方コード " & System.Environment.NewLine
                strSql = strSql & "LEFT JOIN M_産地 S ON S.産地コード = KS.産地コード " & System.Environment.NewLine
                strSql = strSql & "	{0}  " & System.Environment.NewLine
                ' Rows are sorted by 料理番号 before 献立枝番 and 献立日, then by display order and packing
                ' number within each dish.
                strSql = strSql & "ORDER BY KS.施設番号, KS.時間区分, KS.食種区分, KS.料理番号, KS.献立枝番, KS.献立日 "
                strSql = strSql & "       , KS.料理内表示番号 , KS.個付番号 "

                ' The replacements qualify bare 一人分量g1 and 熱損耗フラグ with KS so they read the actual
                ' food row. A fragment already written as "KS.一人分量g1" would become "KS.KS.一人分量g1",
                ' so callers pass these names bare. {2} to {4} are the header, dish and food
                ' tables, possibly converted above.
                strSql = String.Format(strSql, strWhere, strPrmSelect(0).Replace("一人分量g1", "KS.一人分量g1").Replace("熱損耗フラグ", "KS.熱損耗フラグ"), strWkTblNm, strWhereKR, strWhereKS)

            Case clsEnum.e_data_kind.g_amGrp_para_Plan_Menu_JisiEntry

                strSql = "SELECT KR.*, SY.食種略称, TM.時間区分略称 " & System.Environment.NewLine
                ' 献立枝番 0 to 4 become the labels '基' and full-width '１' to '４'; any other value
                ' gives NULL.
                strSql = strSql & " , CASE KR.献立枝番 WHEN 0 THEN '基' WHEN 1 THEN '１' WHEN 2 THEN '２' WHEN 3 THEN '３' WHEN 4 THEN '４' END [選択メニュー]" & System.Environment.NewLine
                strSql = strSql & " FROM {0} KR " & System.Environment.NewLine
                ' LEFT JOINs keep dishes whose time or meal-type code lacks a master row, leaving
                ' those abbreviations NULL.
                strSql = strSql & " LEFT JOIN M_時間区分 TM ON KR.時間区分=TM.時間区分 " & System.Environment.NewLine
                strSql = strSql & " LEFT JOIN M_食種 SY ON KR.食種区分=SY.食種区分 " & System.Environment.NewLine
                strSql = strSql & " {1} " & System.Environment.NewLine
                strSql = strSql & " ORDER BY KR.施設番号, KR.献立日, KR.時間区分, KR.食種区分, KR.献立枝番, KR.料理番号 "

                ' {0} is the dish table and {1} the filter; unlike 7009, the sort puts 献立日 before
                ' 時間区分.
                strSql = String.Format(strSql, strPrmTblNm(0), strWhere)
        End Select

        ' Kinds not listed above return the empty string set at the start.
        Return strSql

    End Function
#End Region

End Class
