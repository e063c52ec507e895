''' <summary>
''' Builds a SQL Server query that totals the ordered quantities of planned menu foods into one line
''' per food, unit, price, vendor, delivery slot and origin, and adds food, vendor, origin and
''' meal-type master data to each line for an order printout. The caller supplies two WHERE
''' fragments written against T_献立予定食品 and a sort flag. The method rewrites the fragments to the
''' inner alias, assembles the text with {0}/{1} placeholders, appends the ORDER BY chosen by the
''' flag and fills the placeholders last. The only outside state it reads is
''' clsShard.pub_strWkPlace, which prefixes the W_発注グループ work table name.
''' </summary>
Public Class clsPrintHachuCom


	''' <summary>
	''' 納品或いは発注業者の献立のSQL文を作成
	''' ***************************************************************
	''' </summary>
	''' <param name="prm_flg">区分（GYOUSHA,NOUHIN_DATE）</param>
	''' <remarks></remarks>
	Public Overridable Function fncGetShnKenshuuSql(prm_flg As String, prm_where1 As String, prm_where2 As String) As String
        Dim strSQL As String = ""
		Dim strWhere1 As String
		Dim strWhere2 As String
		' The inner query aliases T_献立予定食品 as KS, so fully qualified column references in the
		' caller's conditions must be rewritten or SQL Server rejects them; unqualified columns
		' pass through unchanged.
		strWhere1 = prm_where1.Replace("T_献立予定食品.", "KS.")
		strWhere2 = prm_where2.Replace("T_献立予定食品.", "KS.")
		strSQL = "SELECT GB.* " & System.Environment.NewLine
		' The join to M_食品 is LEFT, so a food with no master row still gets a printable name built
		' from its key, e.g. group 11, code 5, branch 'A' gives 食品未存在:11-5-A.
		strSQL &= "	, CASE WHEN SM.呼び名 IS NULL THEN '食品未存在:'+CAST(GB.食品群 AS NVARCHAR(3))+'-'+CAST(GB.食品コード AS NVARCHAR(3))+'-'+GB.食品枝番 ELSE SM.呼び名  END 食品名 " & System.Environment.NewLine
		strSQL &= " , SM.規格 AS 規格 " & System.Environment.NewLine
		strSQL &= " , CASE WHEN SM.発注区分 IS NULL THEN '0' ELSE SM.発注区分 END 発注区分 " & System.Environment.NewLine
		' 発注量単位 1 to 4 picks 単位1 to 単位4 and 5 to 8 picks ロット単位1 to ロット単位4, so 6 yields ロット単位2; any
		' other value or a missing master gives an empty name.
		strSQL &= " , CASE WHEN GB.発注量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 5 THEN (CASE WHEN SM.ロット単位1 IS NULL THEN '' ELSE SM.ロット単位1 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 6 THEN (CASE WHEN SM.ロット単位2 IS NULL THEN '' ELSE SM.ロット単位2 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 7 THEN (CASE WHEN SM.ロット単位3 IS NULL THEN '' ELSE SM.ロット単位3 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 8 THEN (CASE WHEN SM.ロット単位4 IS NULL THEN '' ELSE SM.ロット単位4 END) " & System.Environment.NewLine
		strSQL &= "        ELSE '' END AS 発注量単位名 " & System.Environment.NewLine
		' Uses the same 1 to 8 mapping as the unit name, reading the matching 換算 or ロット換算 column
		' so the content amount belongs to the printed unit.
		strSQL &= " , CASE WHEN GB.発注量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN '' ELSE SM.換算1 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN '' ELSE SM.換算2 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN '' ELSE SM.換算3 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN '' ELSE SM.換算4 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 5 THEN (CASE WHEN SM.ロット換算1 IS NULL THEN '' ELSE SM.ロット換算1 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 6 THEN (CASE WHEN SM.ロット換算2 IS NULL THEN '' ELSE SM.ロット換算2 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 7 THEN (CASE WHEN SM.ロット換算3 IS NULL THEN '' ELSE SM.ロット換算3 END) " & System.Environment.NewLine
		strSQL &= "        WHEN GB.発注量単位 = 8 THEN (CASE WHEN SM.ロット換算4 IS NULL THEN '' ELSE SM.ロット換算4 END) " & System.Environment.NewLine
		strSQL &= "        ELSE '' END AS 内容量 " & System.Environment.NewLine
		strSQL &= " , GYO.業者名 AS 業者名 " & System.Environment.NewLine
		strSQL &= " , GYO.業者略称 AS 業者略称 " & System.Environment.NewLine
		strSQL &= " , GYO.電話番号 AS 電話番号 " & System.Environment.NewLine
		strSQL &= " , GYO.FAX番号 AS FAX番号 " & System.Environment.NewLine
		strSQL &= " , CASE WHEN SAN.産地略称 IS NULL THEN '' ELSE SAN.産地略称 END [産地略称] " & System.Environment.NewLine
		' Meal types with no M_施設食種 row get display order 0.
		strSQL &= "	, CASE WHEN SSS.表示順 IS NULL THEN 0 ELSE SSS.表示順 END [食種表示順]  " & System.Environment.NewLine
		strSQL &= "FROM " & System.Environment.NewLine
		strSQL &= "(SELECT " & System.Environment.NewLine
		' Columns that are not grouped on are reduced with MIN, so when several menus merge into
		' one line, the smallest facility, meal type, menu branch, dish and date represent it.
		strSQL &= "   MIN(KS.施設番号) AS 施設番号 " & System.Environment.NewLine
		' Bulk-summed rows (一括合算 = 2) get time class 9 both for sorting and in the displayed 時間区分.
		strSQL &= " , MIN(CASE WHEN KS.一括合算=2 THEN 9 ELSE KS.時間区分 END) AS ソート用時間区分 " & System.Environment.NewLine
		strSQL &= " , MIN(CASE WHEN KS.一括合算=2 THEN 9 ELSE KS.使用時間区分 END) AS 時間区分 " & System.Environment.NewLine
		strSQL &= " , MIN(KS.食種区分) AS 食種区分 " & System.Environment.NewLine
		strSQL &= " , MIN(KS.献立枝番) AS 献立枝番 " & System.Environment.NewLine
		strSQL &= " , MIN(KS.献立日) AS ソート用献立日 " & System.Environment.NewLine
		strSQL &= " , MIN(KS.使用日) AS 献立日 " & System.Environment.NewLine
		' Marks lines where the menu date differs from the use date; because it is a MIN over the
		' group, the mark depends on every merged row, not just one.
		strSQL &= " , MIN(CASE WHEN KS.献立日<>KS.使用日 THEN '*' ELSE '' END) [前調理記号] " & System.Environment.NewLine
		strSQL &= " , MIN(KS.料理番号) AS 料理番号 " & System.Environment.NewLine
		strSQL &= " , MIN(KS.料理内表示番号) AS 料理内表示番号 " & System.Environment.NewLine
		' Only rows with status 4 and meal type 0 keep their serial number; all others report 0.
		' This mirrors the grouping key below, so each such row stays on its own line instead of
		' being merged.
		strSQL &= " , MIN(CASE WHEN KS.ステータス = " & 4 & " AND KS.食種区分=0 THEN KS.連番 ELSE 0 END) AS 連番 " & System.Environment.NewLine
		strSQL &= " , KS.食品群 " & System.Environment.NewLine
		strSQL &= " , KS.食品コード " & System.Environment.NewLine
		strSQL &= " , KS.食品枝番 " & System.Environment.NewLine
		strSQL &= " , KS.発注量単位 " & System.Environment.NewLine
		strSQL &= " , KS.発注量単価 " & System.Environment.NewLine
		strSQL &= " , MIN(KS.発注業者コード) AS 発注業者コード " & System.Environment.NewLine
		strSQL &= " , MIN(KS.納品日) AS 納品日 " & System.Environment.NewLine
        ' 納品時刻 is cast to int for the aggregate, while grouping uses the raw column.
        strSQL &= " , MIN(CONVERT(int,KS.納品時刻)) AS 納品時刻 " & System.Environment.NewLine
        strSQL &= " , KS.産地コード " & System.Environment.NewLine
		strSQL &= " , MIN(CASE WHEN KS.ステータス = " & 4 & " AND KS.食種区分=0 THEN KS.ステータス ELSE 0 END) AS ステータス " & System.Environment.NewLine
		' Each SUM skips NULLs, but if one of the five columns is NULL in every row of a group,
		' the total becomes NULL and the final filter drops the line.
		strSQL &= " , (SUM(KS.発注量)+SUM(KS.発注量2)+SUM(KS.発注量3)+SUM(KS.発注量4)+SUM(KS.発注量5)) AS 発注量合計 " & System.Environment.NewLine
        strSQL &= " FROM  " & System.Environment.NewLine
        strSQL &= " (   " & System.Environment.NewLine
        strSQL &= " SELECT KS.* FROM T_献立予定食品 KS INNER JOIN M_施設 MS ON KS.施設番号 = MS.施設番号 " & System.Environment.NewLine
        ' {0} must be a non-empty condition and {1} must be empty or start with a connector such
        ' as AND, because {1} is appended directly after {0} here and after the fixed condition in
        ' the second branch.
        strSQL &= " WHERE {0} " '指定献立の食品（発注登録済み未確定のデータ）　一般献立用
        strSQL &= " {1} " '指定献立の食品（発注定型の為確定データ）　特別食用
        strSQL &= " AND KS.発注登録区分 = " & 2 & " " & System.Environment.NewLine
        ' This branch takes registered rows (発注登録区分 = 2) that belong to no order group; grouped
        ' rows come only from the branch below.
        strSQL &= " AND KS.発注グループ年='' " & System.Environment.NewLine
        strSQL &= " UNION ALL  " & System.Environment.NewLine
        strSQL &= " SELECT KS.* FROM T_献立予定食品 KS INNER JOIN M_施設 MS ON KS.施設番号 = MS.施設番号 " & System.Environment.NewLine
        ' The second branch takes rows whose order group appears in the work table; only {1}
        ' applies here, not {0}. The prefix becomes part of the format string, so a brace in it
        ' would make the final String.Format fail.
        strSQL &= String.Format("  INNER JOIN [{0}W_発注グループ] WHG ", clsShard.pub_strWkPlace) & System.Environment.NewLine
        strSQL &= "  ON  KS.発注グループ年 = WHG.発注グループ年 " & System.Environment.NewLine
        strSQL &= "  AND KS.発注グループ番号 = WHG.発注グループ番号 " & System.Environment.NewLine
        strSQL &= "WHERE KS.発注登録区分 = " & 2 & " " & System.Environment.NewLine
        strSQL &= " {1} " '指定献立の食品（発注定型の為確定データ）　特別食用
        strSQL &= " ) KS  " & System.Environment.NewLine
		strSQL &= " GROUP BY  " & System.Environment.NewLine
		' When 一括合算 is 0, lines are split by menu date, time, use date and use time; otherwise
		' these keys collapse to 1, so the same food from the same vendor on, say, three menu days
		' merges into one total.
		strSQL &= "   CASE WHEN KS.一括合算=" & 0 & " THEN KS.献立日 ELSE 1 END " & System.Environment.NewLine
		strSQL &= " , CASE WHEN KS.一括合算=" & 0 & " THEN KS.時間区分 ELSE 1 END " & System.Environment.NewLine
		strSQL &= " , CASE WHEN KS.一括合算=" & 0 & " THEN KS.使用日 ELSE 1 END " & System.Environment.NewLine
		strSQL &= " , CASE WHEN KS.一括合算=" & 0 & " THEN KS.使用時間区分 ELSE 1 END " & System.Environment.NewLine
		strSQL &= " , CASE WHEN KS.一括合算<>" & 0 & " THEN 0 " & System.Environment.NewLine
		strSQL &= "        ELSE (CASE WHEN KS.ステータス=" & 4 & " AND KS.食種区分=0 THEN KS.連番 ELSE 0 END)" & System.Environment.NewLine
		strSQL &= "   END " & System.Environment.NewLine
		strSQL &= " , KS.食品群 " & System.Environment.NewLine
		strSQL &= " , KS.食品コード " & System.Environment.NewLine
		strSQL &= " , KS.食品枝番 " & System.Environment.NewLine
		strSQL &= " , KS.発注量単位 " & System.Environment.NewLine
		strSQL &= " , KS.発注量単価 " & System.Environment.NewLine
		strSQL &= " , KS.発注業者コード " & System.Environment.NewLine
		strSQL &= " , KS.納品日 " & System.Environment.NewLine
        strSQL &= " , KS.納品時刻 " & System.Environment.NewLine
        strSQL &= " , KS.産地コード " & System.Environment.NewLine
        ' The order group keys are grouped on but not selected, which keeps rows from different
        ' order groups as separate lines.
        strSQL &= " , KS.発注グループ年 " & System.Environment.NewLine
        strSQL &= " , KS.発注グループ番号 " & System.Environment.NewLine
        ' LEFT JOINs keep lines whose food, meal type, vendor or origin master is missing; the
        ' CASE defaults above cover the resulting NULLs.
        strSQL &= " ) GB LEFT JOIN M_食品 SM ON GB.食品群 = SM.食品群 " & System.Environment.NewLine
		strSQL &= "                      AND GB.食品コード = SM.食品コード " & System.Environment.NewLine
		strSQL &= "                      AND GB.食品枝番 = SM.食品枝番 " & System.Environment.NewLine
		strSQL &= "      LEFT JOIN M_施設食種 SSS ON GB.施設番号=SSS.施設番号 AND GB.食種区分=SSS.食種区分 " & System.Environment.NewLine
		strSQL &= "      LEFT JOIN M_業者 GYO ON GB.発注業者コード = GYO.業者コード " & System.Environment.NewLine
		strSQL &= "      LEFT JOIN M_産地 SAN ON GB.産地コード = SAN.産地コード " & System.Environment.NewLine
		strSQL &= " WHERE GB.発注量合計>0  " & System.Environment.NewLine
		strSQL &= " ORDER BY " & System.Environment.NewLine
		' prm_flg must match "NOUHIN_DATE" or "GYOUSHA" exactly; any other value leaves ORDER BY
		' followed directly by a comma, and the query fails.
		Select Case prm_flg
			Case "NOUHIN_DATE"
				strSQL &= "   GB.納品日 " & System.Environment.NewLine
                strSQL &= " , GB.納品時刻 " & System.Environment.NewLine
                strSQL &= " , GB.献立日 " & System.Environment.NewLine
                strSQL &= " , GB.時間区分 " & System.Environment.NewLine
                strSQL &= " , GB.ソート用献立日 " & System.Environment.NewLine
                strSQL &= " , GB.ソート用時間区分 " & System.Environment.NewLine
                strSQL &= " , GB.発注業者コード " & System.Environment.NewLine
            Case "GYOUSHA"
                strSQL &= "   GB.発注業者コード " & System.Environment.NewLine
                strSQL &= " , GB.納品日 " & System.Environment.NewLine
                strSQL &= " , GB.納品時刻 " & System.Environment.NewLine
                strSQL &= " , GB.献立日 " & System.Environment.NewLine
                strSQL &= " , GB.時間区分 " & System.Environment.NewLine
                strSQL &= " , GB.ソート用献立日 " & System.Environment.NewLine
                strSQL &= " , GB.ソート用時間区分 " & System.Environment.NewLine
		End Select
        strSQL &= " , GB.ステータス " & System.Environment.NewLine
        strSQL &= " , GB.施設番号 " & System.Environment.NewLine
		' Left unqualified because it is an alias from the outer SELECT, which ORDER BY may
		' reference.
		strSQL &= " , 食種表示順 " & System.Environment.NewLine
		strSQL &= " , GB.献立枝番 " & System.Environment.NewLine
		strSQL &= " , GB.料理番号 " & System.Environment.NewLine
        strSQL &= " , GB.料理内表示番号 " & System.Environment.NewLine
        ' The placeholders are filled only after all the text is assembled, so both occurrences of
        ' {1} receive the same fragment.
        strSQL = String.Format(strSQL, strWhere1, strWhere2)
		Return strSQL

    End Function

End Class
