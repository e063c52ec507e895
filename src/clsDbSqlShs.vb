''' <summary>
''' Builds SELECT statement text for the data kind named by a clsEnum.e_data_kind value and returns
''' it as a string, with SQL Server syntax such as DATEPART and bracketed aliases. The public
''' fncGetSqlString splits each tab-separated parameter into an array and turns the first WHERE
''' piece into a ready "WHERE …" clause. It then either assembles the statement for its own kinds
''' or, when clsShard.pub_PkgInfo.pkg_shohin_kind is sisetsu, hands the split arrays and that clause
''' to the overridable fncGetSqlSisetu. Two kinds reuse another kind's text as a derived table:
''' s_shs7 wraps s_shs6 and s_shs27 wraps s_shs26. Most kinds only build text, but s_shs26 and
''' s_shs27 first run a lookup query through clsDbMain, and s_shs28 and s_shs31 first read a date
''' table from clsDate. Kinds that no branch handles return an empty string.
''' </summary>
Public Class clsDbSqlShs

    Public Function fncGetSqlString(
                    ByVal prm_data_kind As clsEnum.e_data_kind _
                    , Optional ByVal prm_strSelect As String = "" _
                    , Optional ByVal prm_strWhere As String = "" _
                    , Optional ByVal prm_strTblNm As String = "" _
                    , Optional ByVal prm_strFlg As String = "" _
                    ) As String

        ' Any kind that no Case handles, and any non-sisetsu package in Case Else, leaves this
        ' empty, so the caller receives "".
        Dim strSQL As String = ""
        Dim strWhere As String = ""

        ' Each parameter carries several SQL fragments joined by tab characters. Split on ""
        ' yields a one-element array holding "", so index 0 always exists, but a kind that reads
        ' index 2 or 4 throws IndexOutOfRangeException unless the caller passed that many pieces.
        ' For example "a" & vbTab & "b" becomes {"a", "b"}.
        Dim strPrmSelect() As String = prm_strSelect.Split(vbTab)
        Dim strPrmWhere() As String = prm_strWhere.Split(vbTab)
        Dim strPrmTblNm() As String = prm_strTblNm.Split(vbTab)
        ' prm_strFlg defaults to "", so Split succeeds when the argument is omitted. An explicit
        ' Nothing throws here, before any of the later IsNothing checks run.
        Dim strPrmFlg() As String = prm_strFlg.Split(vbTab)

        ' Only where-piece 0 becomes this prebuilt clause. "施設番号=1" yields "WHERE 施設番号=1" plus a
        ' newline, and an empty piece yields "", which leaves the {0}-style kinds unfiltered.
        ' Kinds that need several conditions read strPrmWhere directly instead.
        strWhere = If(strPrmWhere(0).Length > 0, "WHERE " & strPrmWhere(0) & Environment.NewLine, "")

        ' Each branch fills a fixed template, then runs String.Format so that the caller's
        ' fragments land in the numbered placeholders.
        Select Case prm_data_kind

            '   学年クラス+食数基本      
            Case clsEnum.e_data_kind.s_shs1
                ' Replace with start 1 and count -1 rewrites every occurrence. This lets callers
                ' write full table names while the statement uses the aliases MG and TK.
                strPrmSelect(0) = Replace(strPrmSelect(0), "M_学年クラス", "MG", 1, -1)
                strPrmSelect(0) = Replace(strPrmSelect(0), "T_食数基本", "TK", 1, -1)

                ' Where pieces 0 through 2 are rewritten and used, so prm_strWhere must hold at
                ' least three tab-separated pieces or this loop throws.
                For cntWk As Integer = 0 To 2
                    strPrmWhere(cntWk) = Replace(strPrmWhere(cntWk), "M_学年クラス", "MG", 1, -1)
                    strPrmWhere(cntWk) = Replace(strPrmWhere(cntWk), "T_食数基本", "TK", 1, -1)
                Next cntWk

                strSQL = "SELECT " & Environment.NewLine
                strSQL &= "    MG.施設番号" & Environment.NewLine
                strSQL &= "   ,MG.学年番号" & Environment.NewLine
                strSQL &= "   ,MG.学年名" & Environment.NewLine
                strSQL &= "   ,MG.クラス名" & Environment.NewLine
                ' Because of the LEFT JOIN, every M_学年クラス row appears even when no T_食数基本 row
                ' matches. These CASE expressions turn the resulting NULLs into '' and 0.
                strSQL &= "   ,CASE WHEN TK.適応開始日 IS NULL THEN '' ELSE TK.適応開始日 END AS [適応開始日]" & Environment.NewLine
                strSQL &= "   ,CASE WHEN TK.人数 IS NULL THEN 0 ELSE TK.人数 END AS [人数]" & Environment.NewLine
                strSQL &= "FROM M_学年クラス MG" & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数基本 TK" & Environment.NewLine
                strSQL &= "     ON MG.施設番号 = TK.施設番号" & Environment.NewLine
                ' Piece 0 limits which dates the MAX subquery sees, so only the latest 適応開始日
                ' joins. Piece 1, placed in the ON clause, narrows the TK match without dropping
                ' MG rows. Piece 2 in the outer WHERE filters MG rows, and since "WHERE" is fixed
                ' text, an empty piece 2 leaves a bare WHERE that the database rejects.
                strSQL &= "    AND TK.適応開始日 IN (SELECT MAX(適応開始日) FROM T_食数基本 WHERE {0})" & Environment.NewLine
                strSQL &= "    AND MG.学年番号 = TK.学年番号" & Environment.NewLine
                strSQL &= "    AND MG.クラス番号 = TK.クラス番号" & Environment.NewLine
                strSQL &= "    AND {1}" & Environment.NewLine
                strSQL &= "WHERE {2}" & Environment.NewLine
                ' The String.Format call that follows maps where pieces 0, 1 and 2 to {0}, {1} and
                ' {2}.
                strSQL &= "ORDER BY MG.施設番号, MG.学年番号, MG.学年名" & Environment.NewLine

                '   食数基本の最大適応開始日を取得する場合
                strSQL = String.Format(strSQL, strPrmWhere(0), strPrmWhere(1), strPrmWhere(2))

            ' Returns every T_食数基本 column, filtered only by the optional clause built from
            ' where-piece 0.
            Case clsEnum.e_data_kind.s_shs2
                strSQL = "SELECT * FROM T_食数基本" & Environment.NewLine
                strSQL &= "{0}" & Environment.NewLine

                ' strWhere is passed as an argument rather than as part of the format string, so
                ' braces inside it are copied literally.
                strSQL = String.Format(strSQL, strWhere)

            Case clsEnum.e_data_kind.s_shs3
                ' This kind needs five where pieces and one select piece. Select piece 0 lands at
                ' {0} right after the 適応開始日 column, so it must be empty or begin with a comma.
                strPrmSelect(0) = Replace(strPrmSelect(0), "T_食数基本", "TK", 1, -1)

                For cntWk As Integer = 0 To 4
                    strPrmWhere(cntWk) = Replace(strPrmWhere(cntWk), "M_学年クラス", "MG", 1, -1)
                    strPrmWhere(cntWk) = Replace(strPrmWhere(cntWk), "T_食数基本", "TK", 1, -1)
                Next cntWk

                strSQL = "SELECT " & Environment.NewLine
                strSQL &= "    MG.施設番号" & Environment.NewLine
                strSQL &= "   ,MG.学年番号" & Environment.NewLine
                strSQL &= "   ,MG.学年名" & Environment.NewLine
                strSQL &= "   ,MG.クラス番号" & Environment.NewLine
                strSQL &= "   ,MG.クラス名" & Environment.NewLine
                ' As in s_shs1, a class row without a matching T_食数基本 row still appears, with ''
                ' in place of the date.
                strSQL &= "   ,CASE WHEN TK.適応開始日 IS NULL THEN '' ELSE TK.適応開始日 END AS [適応開始日]" & Environment.NewLine
                strSQL &= "{0}" & Environment.NewLine

                strSQL &= "FROM M_学年クラス MG" & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数基本 TK" & Environment.NewLine
                strSQL &= "     ON MG.施設番号 = TK.施設番号" & Environment.NewLine
                ' The IN set is the single latest date matching piece 0 plus piece 1, together
                ' with every distinct date matching piece 0 plus piece 2. Pieces 1 and 2 are
                ' appended directly after piece 0, so each must be empty or start with " AND". For
                ' example, if piece 1 keeps dates not after some cutoff and piece 2 keeps later
                ' dates, the set is the last date up to the cutoff plus all later ones.
                strSQL &= "    AND TK.適応開始日 IN " & Environment.NewLine
                strSQL &= "            ( " & Environment.NewLine
                strSQL &= "                (SELECT MAX(W.適応開始日) FROM " & Environment.NewLine
                strSQL &= "                        (SELECT 適応開始日 FROM T_食数基本 " & Environment.NewLine
                strSQL &= "                                WHERE {1}{2}) W)" & Environment.NewLine
                strSQL &= "                 UNION " & Environment.NewLine
                strSQL &= "                (SELECT 適応開始日 FROM T_食数基本" & Environment.NewLine
                strSQL &= "                        WHERE {1}{3}" & Environment.NewLine
                strSQL &= "                        GROUP BY 適応開始日)" & Environment.NewLine
                strSQL &= "            ) " & Environment.NewLine
                strSQL &= "    AND {4}" & Environment.NewLine
                strSQL &= "    AND MG.学年番号 = TK.学年番号" & Environment.NewLine
                strSQL &= "    AND MG.クラス番号 = TK.クラス番号" & Environment.NewLine
                ' Pieces 3 and 4 fill {4} and {5}; both sit after fixed AND and WHERE keywords, so
                ' neither may be empty. Any column added through select piece 0 must be an
                ' aggregate or a grouped column, because the statement groups by these six
                ' columns.
                strSQL &= "WHERE {5}" & Environment.NewLine
                strSQL &= "GROUP BY MG.施設番号, MG.学年番号, MG.学年名, MG.クラス番号, MG.クラス名,TK.適応開始日" & Environment.NewLine
                strSQL &= "ORDER BY MG.施設番号, MG.学年番号, MG.学年名, MG.クラス番号, MG.クラス名,TK.適応開始日" & Environment.NewLine

                ' The select piece maps to {0}, and where pieces 0 through 4 map to {1} through
                ' {5}.
                strSQL = String.Format(strSQL, strPrmSelect(0), strPrmWhere(0), strPrmWhere(1), strPrmWhere(2), strPrmWhere(3), strPrmWhere(4))

                '   食数基本 適応開始日>=最大適応開始日
            Case clsEnum.e_data_kind.s_shs4
                ' Uses the same date set as s_shs3, but returns the T_食数基本 rows themselves. Where
                ' pieces 0 through 3 are required, and piece 0 follows a fixed WHERE.
                strSQL = "SELECT * FROM T_食数基本" & Environment.NewLine
                strSQL &= "WHERE {0}" & Environment.NewLine
                strSQL &= "AND 適応開始日 IN " & Environment.NewLine
                strSQL &= "    ( " & Environment.NewLine
                strSQL &= "        (SELECT MAX(W.適応開始日) FROM " & Environment.NewLine
                strSQL &= "                (SELECT 適応開始日 FROM T_食数基本 " & Environment.NewLine
                strSQL &= "                            WHERE {1}{2} ) W)" & Environment.NewLine
                strSQL &= "                 UNION " & Environment.NewLine
                strSQL &= "                (SELECT 適応開始日 FROM T_食数基本" & Environment.NewLine
                strSQL &= "                        WHERE {1}{3}" & Environment.NewLine
                strSQL &= "                        GROUP BY 適応開始日)" & Environment.NewLine
                strSQL &= "            ) " & Environment.NewLine
                ' Because Split already ran on prm_strFlg, this branch is reached only when the
                ' argument is not Nothing.
                If Not IsNothing(prm_strFlg) Then
                    If strPrmFlg(0).Length > 0 Then
                        ' Flag piece 0 is appended to the template before String.Format runs. Any
                        ' { or } in it is therefore parsed as a placeholder, and an unmatched
                        ' brace makes Format throw FormatException.
                        strSQL &= strPrmFlg(0)
                    End If
                End If

                ' Where pieces 0 through 3 map to {0} through {3}, so prm_strWhere needs four
                ' pieces.
                strSQL = String.Format(strSQL, strPrmWhere(0), strPrmWhere(1), strPrmWhere(2), strPrmWhere(3))

                '   実績取得
            Case clsEnum.e_data_kind.s_shs5
                ' This kind reads whole rows from a table the caller names, rather than from a
                ' fixed table.
                strSQL = "SELECT * " & Environment.NewLine
                ' The name is concatenated as is, so an empty strPrmTblNm(0) produces "FROM" with
                ' no table name.
                strSQL &= " FROM " & strPrmTblNm(0) & Environment.NewLine
                strSQL &= " {0} " & Environment.NewLine
                ' The named table must contain every column in this ORDER BY list, or the
                ' statement fails.
                strSQL &= " ORDER BY 施設番号" & Environment.NewLine
                strSQL &= "         ,時間区分" & Environment.NewLine
                strSQL &= "         ,食種番号" & Environment.NewLine
                strSQL &= "         ,献立枝番" & Environment.NewLine
                strSQL &= "         ,献立日" & Environment.NewLine
                strSQL &= "         ,学年番号" & Environment.NewLine
                strSQL &= "         ,クラス番号" & Environment.NewLine
                strSQL &= "         ,設定区分" & Environment.NewLine
                strSQL &= "         ,性別" & Environment.NewLine

                strSQL = String.Format(strSQL, strWhere)

                '　   食数設定用スライド
            Case clsEnum.e_data_kind.s_shs6, clsEnum.e_data_kind.t_yotei_ninzu
                ' strSQL is still "" at this point, so &= simply starts the text. The GC derived
                ' table supplies one row per grid cell, and the three LEFT JOINs below attach
                ' base, schedule and rate values to it.
                strSQL &= "SELECT GC.施設番号, GC.時間区分, GC.食種番号, GC.献立枝番, GC.献立日, GC.学年番号, GC.クラス番号, GC.設定区分 " & Environment.NewLine
                strSQL &= ", CASE WHEN SB.性別       IS NOT NULL THEN SB.性別 ELSE 0 END [性別] " & Environment.NewLine
                ' The milk flags prefer the T_食数予定 row, fall back to the T_食数基本 row, and otherwise
                ' use 0.
                strSQL &= ", CASE WHEN SY.牛乳のみ   IS NOT NULL THEN SY.牛乳のみ ELSE CASE WHEN SB.牛乳のみ IS NOT NULL THEN SB.牛乳のみ ELSE 0 END END AS [牛乳のみ] " & Environment.NewLine
                strSQL &= ", CASE WHEN SY.牛乳なし   IS NOT NULL THEN SY.牛乳なし ELSE CASE WHEN SB.牛乳なし IS NOT NULL THEN SB.牛乳なし ELSE 0 END END AS [牛乳なし] " & Environment.NewLine
                strSQL &= ", CASE WHEN GC.個付番号   IS NOT NULL THEN GC.個付番号 ELSE 0 END AS [個付番号] " & Environment.NewLine
                strSQL &= ", CASE WHEN SB.人数       IS NOT NULL THEN SB.人数 ELSE 0 END AS [基本人数] " & Environment.NewLine
                ' 予定人数 adds the two counts and treats each missing side as 0. SB 30 with SY -2
                ' gives 28, and SB 30 with no SY row gives 30.
                strSQL &= ", CASE WHEN SB.人数       IS NOT NULL THEN SB.人数 ELSE 0 END + CASE WHEN SY.人数 IS NOT NULL THEN SY.人数 ELSE 0 END AS [予定人数] " & Environment.NewLine
                strSQL &= ", CASE WHEN KR.換算率     IS NOT NULL THEN KR.換算率 ELSE 0 END AS [学年換算率] " & Environment.NewLine
                strSQL &= ", CASE WHEN GC.設定区分名 IS NOT NULL THEN GC.設定区分名 ELSE '' END AS [設定区分名] " & Environment.NewLine
                strSQL &= ", CASE WHEN GC.学年名     IS NOT NULL THEN GC.学年名 ELSE '' END AS [学年名] " & Environment.NewLine
                strSQL &= ", CASE WHEN GC.職員フラグ IS NOT NULL THEN GC.職員フラグ ELSE  0 END AS [職員フラグ] " & Environment.NewLine
                strSQL &= ", GC.担任食数換算区分 " & Environment.NewLine
                ' SHK always reads the M_換算率 row whose 学年番号 is 13, which is the same number that
                ' GC treats specially below. Every row therefore carries that rate as 職員換算率.
                strSQL &= ", CASE WHEN SHK.換算率    IS NOT NULL THEN SHK.換算率 ELSE 0 END AS [職員換算率] " & Environment.NewLine

                ' Select pieces 1 through 4 are pasted unquoted as constant columns, so each must
                ' be a complete SQL expression. A string 献立日 needs its own quotes. prm_strSelect
                ' must therefore hold five pieces, and piece 0 is the facility number used at {1}.
                strSQL &= "FROM (SELECT SGC.施設番号, {2} [時間区分], {3} [食種番号], {4} [献立枝番], {5} [献立日] " & Environment.NewLine
                ' Rows whose 学年番号 is 0 or 13 get 設定区分 0, and every row gets 性別 0. These values
                ' must match the SB, SY and SJ keys for those rows to join.
                strSQL &= ", 学年番号, クラス番号, 個付番号, CASE WHEN 学年番号 IN(0,13) THEN 0 ELSE 設定区分 END [設定区分], 0 [性別] " & Environment.NewLine
                strSQL &= "	  , 学年名, SSS.担任食数換算区分, 設定区分名, 職員フラグ " & Environment.NewLine
                ' The comma makes M_食数設定区分 a cross join: each of its rows is paired with every
                ' class row of the facility, although no SK column is selected.
                strSQL &= "	  FROM M_食数設定区分 SK, M_施設 SSS " & Environment.NewLine
                strSQL &= "	  INNER JOIN ( " & Environment.NewLine
                strSQL &= "			SELECT 施設番号, 学年番号, クラス番号, 個付番号, 学年名 " & Environment.NewLine
                strSQL &= "			FROM M_学年クラス WHERE 施設番号={1} " & Environment.NewLine
                ' UNION ALL adds one synthetic row with 学年番号 0 and クラス番号 0. That gives the
                ' facility a row even when M_学年クラス lists no classes for it.
                strSQL &= "			UNION ALL SELECT {1} [施設番号], 0 [学年番号], 0 [クラス番号], 0 [個付番号], '' [学年名] " & Environment.NewLine
                strSQL &= "	  ) SGC ON SGC.施設番号 = SSS.施設番号 " & Environment.NewLine
                strSQL &= "  ) GC " & Environment.NewLine
                ' SB keeps only rows at the latest 適応開始日. That date is chosen under the whole
                ' "WHERE …" clause built from where-piece 0, or over the entire table when that
                ' piece is empty.
                strSQL &= "LEFT JOIN ( SELECT * FROM T_食数基本 WHERE 適応開始日 IN (SELECT MAX(適応開始日) 適応開始日 FROM T_食数基本 {0})) SB " & Environment.NewLine
                strSQL &= " ON SB.施設番号 = GC.施設番号 AND SB.時間区分 = GC.時間区分 AND SB.食種番号 = GC.食種番号 AND SB.献立枝番 = GC.献立枝番 AND SB.学年番号 = GC.学年番号 AND SB.クラス番号 = GC.クラス番号 AND SB.設定区分 = GC.設定区分 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数予定 SY " & Environment.NewLine
                strSQL &= "     ON SY.施設番号 = GC.施設番号 AND SY.時間区分 = GC.時間区分 AND SY.食種番号 = GC.食種番号 AND SY.献立枝番 = GC.献立枝番 AND SY.献立日 = GC.献立日 " & Environment.NewLine
                strSQL &= "    AND SY.学年番号 = GC.学年番号 AND SY.クラス番号 = GC.クラス番号 AND SY.設定区分 = GC.設定区分 AND SY.性別 = GC.性別 " & Environment.NewLine
                strSQL &= "LEFT JOIN M_換算率 KR "
                strSQL &= "     ON KR.施設番号 = GC.施設番号 AND KR.食種番号 = GC.食種番号 AND KR.学年番号 = GC.学年番号 " & Environment.NewLine
                strSQL &= "LEFT JOIN M_換算率 SHK "
                strSQL &= "    ON SHK.施設番号 = GC.施設番号 AND SHK.食種番号 = GC.食種番号 AND SHK.学年番号 = 13 " & Environment.NewLine
                ' s_shs7 passes "1" here because it nests this text as a derived table, and SQL
                ' Server rejects ORDER BY inside a derived table without TOP.
                If prm_strFlg.Length = 0 Then
                    strSQL &= "ORDER BY GC.学年番号 ,GC.クラス番号 ,GC.設定区分 ,GC.性別 " & Environment.NewLine
                End If

                ' {0} is the prebuilt WHERE clause, and select pieces 0 through 4 map to {1}
                ' through {5}.
                strSQL = String.Format(strSQL, strWhere, strPrmSelect(0), strPrmSelect(1), strPrmSelect(2), strPrmSelect(3), strPrmSelect(4))

                '　   実食数設定用スライド
            Case clsEnum.e_data_kind.s_shs7, clsEnum.e_data_kind.t_jitu_ninzu
                ' Builds the s_shs6 text with the same select and where strings. The table name is
                ' blank and the flag is "1", so the text carries no ORDER BY and can sit inside
                ' FROM ( ).
                Dim SqlWk1 As String = fncGetSqlString(clsEnum.e_data_kind.s_shs6, prm_strSelect, prm_strWhere, "", "1")
                strSQL = "SELECT WSY.* " & Environment.NewLine
                ' The actual count adds the T_食数実績 value to the planned count, treating a missing
                ' row as 0. 予定人数 28 with SJ.人数 3 gives 31.
                strSQL &= ", WSY.予定人数 + CASE WHEN SJ.人数 IS NULL THEN 0 ELSE SJ.人数 END AS [実績人数] " & Environment.NewLine
                strSQL &= ", CASE WHEN SJ.牛乳のみ   IS NOT NULL THEN SJ.牛乳のみ ELSE WSY.牛乳のみ END AS [実績牛乳のみ]  " & Environment.NewLine
                strSQL &= ", CASE WHEN SJ.牛乳なし   IS NOT NULL THEN SJ.牛乳なし ELSE WSY.牛乳なし END AS [実績牛乳なし] " & Environment.NewLine
                ' After Format, the nested s_shs6 text replaces {0}, and its own placeholders are
                ' already filled.
                strSQL &= "FROM ({0}) WSY " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数実績 SJ " & Environment.NewLine
                strSQL &= "	ON SJ.施設番号 = WSY.施設番号 AND SJ.時間区分 = WSY.時間区分 " & Environment.NewLine
                strSQL &= "	AND SJ.食種番号 = WSY.食種番号 AND SJ.献立枝番 = WSY.献立枝番 AND SJ.献立日 = WSY.献立日 " & Environment.NewLine
                strSQL &= "	AND SJ.学年番号 = WSY.学年番号 AND SJ.クラス番号 = WSY.クラス番号 AND SJ.設定区分 = WSY.設定区分 AND SJ.性別 = WSY.性別 " & Environment.NewLine
                strSQL &= "ORDER BY WSY.学年番号 ,WSY.クラス番号 ,WSY.設定区分 ,WSY.性別 " & Environment.NewLine

                strSQL = String.Format(strSQL, SqlWk1)

                '　   食数基本　適用開始日　最大値
            Case clsEnum.e_data_kind.s_shs8
                ' An empty flag selects MIN, and any non-empty flag selects MAX. Either way the
                ' aggregate returns one row, holding NULL when no rows match.
                If Not strPrmFlg(0).Length > 0 Then
                    '   食数基本新規作成用
                    strSQL = "SELECT MIN(適応開始日) [適応開始日] " & Environment.NewLine
                Else
                    '   食数基本新規作成用以外
                    strSQL = "SELECT MAX(適応開始日) [適応開始日] " & Environment.NewLine
                End If
                ' The optional WHERE comes from where-piece 0, and no ordering is needed because
                ' the result is a single row.
                strSQL &= "FROM T_食数基本 " & Environment.NewLine
                strSQL &= "{0}" & Environment.NewLine

                strSQL = String.Format(strSQL, strWhere)

            ' Joins each T_食数実績 row to M_食種 by 食種番号, so rows without a matching 食種 are dropped.
            Case clsEnum.e_data_kind.s_shs9
                strSQL = "SELECT * " & Environment.NewLine
                strSQL &= "FROM T_食数実績 JS " & Environment.NewLine
                strSQL &= "INNER JOIN M_食種 SS ON JS.食種番号=SS.食種番号 " & Environment.NewLine
                strSQL &= "{0}" & Environment.NewLine

                strSQL = String.Format(strSQL, strWhere)

            ' Same source as s_shs2, but the rows come sorted by key columns with 曜日区分 last.
            Case clsEnum.e_data_kind.s_shs11
                strSQL = "SELECT * FROM T_食数基本" & Environment.NewLine
                strSQL &= "{0}" & Environment.NewLine
                strSQL &= " ORDER BY 施設番号" & Environment.NewLine
                strSQL &= "         ,時間区分" & Environment.NewLine
                strSQL &= "         ,食種番号" & Environment.NewLine
                strSQL &= "         ,献立枝番" & Environment.NewLine
                strSQL &= "         ,適応開始日" & Environment.NewLine
                strSQL &= "         ,学年番号" & Environment.NewLine
                strSQL &= "         ,クラス番号" & Environment.NewLine
                strSQL &= "         ,設定区分" & Environment.NewLine
                strSQL &= "         ,性別" & Environment.NewLine
                strSQL &= "         ,曜日区分" & Environment.NewLine

                strSQL = String.Format(strSQL, strWhere)

            Case Else
                ' Other kinds go to the sisetsu builder only for that package kind. It receives
                ' the arrays already split and the WHERE clause already built, so it does not
                ' parse the raw strings again.
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    strSQL = fncGetSqlSisetu(prm_data_kind, strPrmSelect, strPrmWhere, strPrmTblNm, strPrmFlg, strWhere)
                End If

        End Select

        ' Returns the finished text, or "" when no branch produced one.
        Return strSQL
    End Function

    ''' <summary>
    ''' Handles the remaining kinds with the same split arrays. prm_work_where is the "WHERE …"
    ''' clause, or "", built from where-piece 0. Being Protected Overridable, a subclass can replace
    ''' it, and that would also change the s_shs27 output, which calls this method for s_shs26.
    ''' </summary>
    Protected Overridable Function fncGetSqlSisetu(
                    ByVal prm_data_kind As clsEnum.e_data_kind _
                    , ByVal strPrmSelect() As String _
                    , ByVal strPrmWhere() As String _
                    , ByVal strPrmTblNm() As String _
                    , ByVal strPrmFlg() As String _
                    , ByVal prm_work_where As String _
                    ) As String

        Dim strSQL As String = ""

        ' Alias rewriting changes only this local copy, so the caller's clause stays untouched.
        Dim strWhere As String = prm_work_where
        Dim strJoin As String
        strJoin = ""

        Select Case prm_data_kind

            '   食設定区分表示順+施設食種+施設入所者
            Case clsEnum.e_data_kind.s_shs21

                ' Each search string ends with a dot, so only "table.column" references are
                ' rewritten. Because of that dot, "M_施設." elsewhere can never match inside
                ' "M_施設食種.", and the order of these Replace calls does not matter.
                strWhere = Replace(strWhere, "M_施設食種.", "SSS.", 1, -1)
                strWhere = Replace(strWhere, "M_施設入所者.", "SNY.", 1, -1)
                strWhere = Replace(strWhere, "M_施設時間.", "STM.", 1, -1)
                strWhere = Replace(strWhere, "M_入所者区分.", "MNY.", 1, -1)
                strWhere = Replace(strWhere, "M_献立枝番.", "KE.", 1, -1)

                strSQL = "SELECT SSS.食種区分, SNY.入所者区分, STM.時間区分, KE.献立枝番 " & Environment.NewLine
                strSQL &= ",MSS.食種名, MNY.入所者区分名, MTM.時間区分略称, KE.献立枝番名 " & Environment.NewLine
                strSQL &= "FROM M_施設食種 SSS " & Environment.NewLine
                strSQL &= "INNER JOIN M_施設入所者 SNY ON SSS.施設番号=SNY.施設番号 " & Environment.NewLine
                strSQL &= "INNER JOIN M_施設時間 STM ON SSS.施設番号=STM.施設番号 " & Environment.NewLine
                strSQL &= "INNER JOIN M_食種 MSS ON SSS.食種区分=MSS.食種区分 " & Environment.NewLine
                strSQL &= "INNER JOIN M_時間区分 MTM ON STM.時間区分=MTM.時間区分 " & Environment.NewLine
                strSQL &= "INNER JOIN M_入所者区分 MNY ON SNY.入所者区分=MNY.入所者区分 " & Environment.NewLine
                ' KE is one extra row with 献立枝番 -1, named by flag piece 0 inside quotes, plus
                ' every M_献立枝番 row.
                strSQL &= "LEFT JOIN (SELECT -1 [献立枝番], '{1}' 献立枝番名 UNION ALL SELECT 献立枝番, 献立枝番名 FROM M_献立枝番 ) KE " & Environment.NewLine
                ' This condition holds for every non-NULL number, so each combination is paired
                ' with every KE row, including the -1 row.
                strSQL &= "   ON KE.献立枝番<1 OR KE.献立枝番>0 " & Environment.NewLine
                strSQL &= "{0} " & Environment.NewLine
                strSQL &= "ORDER BY SSS.表示順, SNY.入所者区分, STM.時間区分, KE.献立枝番 "

                ' The prebuilt WHERE clause fills {0}, and flag piece 0 supplies the name of the
                ' -1 row.
                strSQL = String.Format(strSQL, strWhere, strPrmFlg(0))

                '   施設用 食数基本($3)　
            Case clsEnum.e_data_kind.s_shs24

                ' Only piece 0 is aliased, because it filters the outer a rows. Pieces 1 through 3
                ' run inside subqueries over the unaliased T_食数基本.
                strPrmWhere(0) = Replace(strPrmWhere(0), "T_食数基本.", "a.", 1, -1)

                strSQL = "SELECT a.* FROM T_食数基本 a " & Environment.NewLine
                ' These inner joins keep only rows whose 設定区分 is registered in M_施設入所者 and whose
                ' 食種区分 is registered in M_施設食種 for the same facility.
                strSQL &= "INNER JOIN M_施設入所者 b on a.施設番号=b.施設番号 and a.設定区分=b.入所者区分 " & Environment.NewLine
                strSQL &= "INNER JOIN M_施設食種 c on a.施設番号=c.施設番号 and a.食種区分=c.食種区分 " & Environment.NewLine
                strSQL &= "WHERE {0}" & Environment.NewLine

                ' The IN list is built as in s_shs4: the latest date under piece 0 plus piece 1,
                ' together with all dates under piece 0 plus piece 2.
                strSQL &= "AND 適応開始日 IN " & Environment.NewLine
                strSQL &= "    ( " & Environment.NewLine
                strSQL &= "        (SELECT MAX(W.適応開始日) FROM " & Environment.NewLine
                strSQL &= "                (SELECT 適応開始日 FROM T_食数基本 " & Environment.NewLine
                strSQL &= "                            WHERE {1}{2} ) W)" & Environment.NewLine
                strSQL &= "                 UNION " & Environment.NewLine
                strSQL &= "                (SELECT 適応開始日 FROM T_食数基本" & Environment.NewLine
                strSQL &= "                        WHERE {1}{3}" & Environment.NewLine
                strSQL &= "                        GROUP BY 適応開始日)" & Environment.NewLine
                strSQL &= "            ) " & Environment.NewLine
                If Not IsNothing(strPrmFlg) Then
                    If strPrmFlg(0).Length > 0 Then
                        ' Appended before String.Format, so braces in the flag text are read as
                        ' placeholders.
                        strSQL &= strPrmFlg(0)
                    End If
                End If

                ' Needs where pieces 0 through 3, just as s_shs4 does.
                strSQL = String.Format(strSQL, strPrmWhere(0), strPrmWhere(1), strPrmWhere(2), strPrmWhere(3))

                '   施設用 実績取得($4)　
            Case clsEnum.e_data_kind.s_shs25
                ' As in s_shs5, the source table comes from strPrmTblNm(0). The inner joins drop
                ' rows that have no KC entry or that lack M_施設食種, M_施設入所者 or master records.
                strSQL = "SELECT S.* " & Environment.NewLine
                strSQL &= " FROM " & strPrmTblNm(0) & " S " & Environment.NewLine
                strSQL &= "INNER JOIN T_献立カレンダー KC " & Environment.NewLine
                ' Only the KC entry with 時間区分 0 counts, whatever the row's own 時間区分 is.
                strSQL &= "		ON S.施設番号=KC.施設番号 AND KC.時間区分=0 AND S.食種区分=KC.食種区分 AND S.献立枝番=KC.献立枝番 AND S.献立日=KC.献立日 " & Environment.NewLine
                strSQL &= "	   AND KC.実施フラグ=1 " & Environment.NewLine
                ' KY is left-joined, but the SELECT returns only S.*, so its columns do not appear
                ' in the result.
                strSQL &= "LEFT JOIN T_献立予定 KY " & Environment.NewLine
                strSQL &= "  ON S.施設番号 = KY.施設番号 " & Environment.NewLine
                strSQL &= "    AND S.時間区分 = KY.時間区分 " & Environment.NewLine
                strSQL &= "    AND S.食種区分 = KY.食種区分 " & Environment.NewLine
                strSQL &= "    AND S.献立枝番 = KY.献立枝番 " & Environment.NewLine
                strSQL &= "    AND S.献立日   = KY.献立日 " & Environment.NewLine
                strSQL &= "INNER JOIN M_施設食種   SSS ON S.施設番号=SSS.施設番号 AND S.食種区分=SSS.食種区分 " & Environment.NewLine
                strSQL &= "INNER JOIN M_施設入所者 SNY ON S.施設番号=SNY.施設番号 AND S.設定区分=SNY.入所者区分 " & Environment.NewLine
                strSQL &= "INNER JOIN M_食種 MSS ON SSS.食種区分=MSS.食種区分 " & Environment.NewLine
                strSQL &= "INNER JOIN M_入所者区分 MNY ON SNY.入所者区分=MNY.入所者区分 " & Environment.NewLine
                ' The prebuilt WHERE clause is inserted here unaliased, so it must reference
                ' columns by names the joined tables can resolve.
                strSQL &= " {0} " & Environment.NewLine
                strSQL &= " ORDER BY 施設番号" & Environment.NewLine
                strSQL &= "         ,時間区分" & Environment.NewLine
                strSQL &= "         ,食種区分" & Environment.NewLine
                strSQL &= "         ,献立枝番" & Environment.NewLine
                strSQL &= "         ,献立日" & Environment.NewLine
                strSQL &= "         ,学年番号" & Environment.NewLine
                strSQL &= "         ,クラス番号" & Environment.NewLine
                strSQL &= "         ,設定区分" & Environment.NewLine
                strSQL &= "         ,性別" & Environment.NewLine

                strSQL = String.Format(strSQL, strWhere)

                '   施設用 食数データ用　[2:施設food]　
            Case clsEnum.e_data_kind.s_shs26, clsEnum.e_data_kind.y_sisetu_shs_syo
                ' Before building the main text, this branch queries the database once to find the
                ' 適応開始日 to use for the base counts.
                Dim dtbWk As DataTable
                Dim strWk As String
                Dim strday As String
                ' Select piece 0 is the facility and piece 4 the menu date. Because of DESC, row 0
                ' holds the largest 適応開始日 not after that date.
                strWk = "SELECT DISTINCT 適応開始日 FROM T_食数基本 WHERE 施設番号={0} AND 適応開始日<='{1}' ORDER BY 適応開始日 DESC"
                strWk = String.Format(strWk, strPrmSelect(0), strPrmSelect(4))
                strday = ""
                '   ADO クラスのインスタンス作成 
                Dim cmd As clsDbMain = New clsDbMain

                '   データ集合を取得 
                dtbWk = cmd.fncGetQueryData(strWk, "", clsEnum.e_db_kind.main)

                ' Finally disposes the table even when reading the row throws. If the lookup
                ' returned Nothing, .Rows throws inside Try, and the Nothing check skips Dispose.
                Try
                    If dtbWk.Rows.Count > 0 Then
                        strday = dtbWk.Rows(0).Item("適応開始日")
                    Else
                        ' With no earlier start date, the fixed string "00000000" is used, so SB
                        ' matches only rows stored under that exact value.
                        strday = "00000000"

                    End If

                Finally
                    If Not dtbWk Is Nothing Then
                        Call dtbWk.Dispose()
                    End If
                End Try

                ' Every row of BS, the grid of facility, constant keys and 入所者区分, survives because
                ' all later joins are LEFT.
                strSQL = "SELECT BS.* " & Environment.NewLine
                ' 実施フラグ is reported only when both the calendar row and the plan row exist, and is
                ' 0 otherwise.
                strSQL &= "	, CASE WHEN KC.施設番号 IS NULL OR KY.施設番号 IS NULL THEN 0 ELSE KC.実施フラグ END [実施フラグ]  " & Environment.NewLine
                strSQL &= "	, CASE WHEN SB.施設番号 IS NULL THEN 0 ELSE SB.人数 END [基本人数] " & Environment.NewLine
                strSQL &= "	, CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE SY.人数 END [予定人数] " & Environment.NewLine
                strSQL &= " , CASE WHEN SB.施設番号 IS NULL THEN 0 ELSE SB.人数 END " & Environment.NewLine
                ' 予定実人数 is the base plus the adjustment from T_食数予定, with missing rows counted as
                ' 0; base 20 and plan 5 give 25.
                strSQL &= "	+ CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE SY.人数 END [予定実人数]  " & Environment.NewLine
                strSQL &= "FROM ( " & Environment.NewLine
                '   施設用:食事時間(絞込なし)
                If Not IsNothing(strPrmFlg(0)) Then
                    ' With a non-empty flag, every 入所者区分 is listed. Categories the facility has
                    ' not registered get 換算率 1 from the LEFT JOIN.
                    If strPrmFlg(0).Length > 0 Then
                        strSQL &= "	  SELECT SI.施設番号, {1} [時間区分], {2} [食種区分], {3} [献立枝番], '{4}' [献立日] " & Environment.NewLine
                        strSQL &= "	       , NY.入所者区分" & Environment.NewLine
                        strSQL &= "	       , CASE WHEN SN.施設番号 IS NULL THEN 1 ELSE SN.換算率 END [換算率] " & Environment.NewLine
                        strSQL &= "	       , NY.入所者区分名, NY.職員フラグ " & Environment.NewLine
                        strSQL &= "	  FROM M_施設 SI " & Environment.NewLine
                        ' ON 1=1 makes this a cross join, so every M_入所者区分 row is paired with the
                        ' facility.
                        strSQL &= "   INNER JOIN M_入所者区分 NY ON 1=1 " & Environment.NewLine
                        strSQL &= "   LEFT JOIN M_施設入所者 SN ON SI.施設番号=SN.施設番号 AND NY.入所者区分=SN.入所者区分" & Environment.NewLine
                        ' Jumps past the alternative FROM so that both variants share the WHERE
                        ' and the joins below.
                        GoTo n_continue
                    End If
                End If
                ' Without a flag, only the 入所者区分 values registered in M_施設入所者 appear, with their
                ' stored 換算率.
                strSQL &= "	  SELECT SI.施設番号, {1} [時間区分], {2} [食種区分], {3} [献立枝番], '{4}' [献立日] " & Environment.NewLine
                strSQL &= "	       , SN.入所者区分, SN.換算率, NY.入所者区分名, NY.職員フラグ " & Environment.NewLine
                strSQL &= "	  FROM M_施設 SI " & Environment.NewLine
                strSQL &= "   INNER JOIN M_施設入所者 SN ON SI.施設番号=SN.施設番号 " & Environment.NewLine
                strSQL &= "   INNER JOIN M_入所者区分 NY ON NY.入所者区分=SN.入所者区分 " & Environment.NewLine
n_continue:
                ' Both variants filter to the facility in select piece 0.
                strSQL &= "   WHERE SI.施設番号={0} " & Environment.NewLine
                strSQL &= ") BS " & Environment.NewLine
                strSQL &= "LEFT JOIN T_献立カレンダー KC " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=KC.施設番号 AND KC.時間区分=0 AND BS.食種区分=KC.食種区分 AND BS.献立枝番=KC.献立枝番 AND BS.献立日=KC.献立日 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_献立予定 KY " & Environment.NewLine
                ' KY is matched on KC's columns, so a plan row can join only when a calendar row
                ' joined first.
                strSQL &= "  ON KC.施設番号 = KY.施設番号 " & Environment.NewLine
                strSQL &= "    AND BS.時間区分 = KY.時間区分 " & Environment.NewLine
                strSQL &= "    AND KC.食種区分 = KY.食種区分 " & Environment.NewLine
                strSQL &= "    AND KC.献立枝番 = KY.献立枝番 " & Environment.NewLine
                strSQL &= "    AND KC.献立日   = KY.献立日 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数基本 SB " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=SB.施設番号 AND BS.時間区分=SB.時間区分 AND BS.食種区分=SB.食種区分 AND BS.献立枝番=SB.献立枝番 " & Environment.NewLine
                ' SB uses the start date found by the lookup above. DATEPART(DW, …) depends on the
                ' server's DATEFIRST setting, so 曜日区分 must follow that same numbering.
                strSQL &= "	   AND '{5}'=SB.適応開始日 AND SB.学年番号=0 AND SB.クラス番号=0 " & Environment.NewLine
                strSQL &= "	   AND BS.入所者区分=SB.設定区分 AND DATEPART(DW, BS.献立日)= SB.曜日区分 " & Environment.NewLine
                ' SY is narrowed in advance with the same constants, so its join can match only
                ' that one date and key.
                strSQL &= "LEFT JOIN (SELECT * FROM T_食数予定 WHERE 施設番号={0} AND 時間区分={1} AND 食種区分={2} AND 献立枝番={3} AND 献立日='{4}') SY " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=SY.施設番号 AND BS.時間区分=SY.時間区分 AND BS.食種区分=SY.食種区分 AND BS.献立枝番=SY.献立枝番 AND BS.献立日=SY.献立日 " & Environment.NewLine
                strSQL &= "	   AND SY.学年番号=0 AND SY.クラス番号=0 AND BS.入所者区分=SY.設定区分 AND SY.性別=0 " & Environment.NewLine

                ' Select pieces 0 through 4 fill {0} through {4}, and the looked-up date fills
                ' {5}. Where pieces are not used in this branch.
                strSQL = String.Format(strSQL, strPrmSelect(0), strPrmSelect(1), strPrmSelect(2), strPrmSelect(3), strPrmSelect(4), strday)

                '　   実食数設定用スライド
            Case clsEnum.e_data_kind.s_shs27, clsEnum.e_data_kind.j_sisetu_shs_syo
                ' Builds the s_shs26 text with identical arguments, which also runs its start-date
                ' lookup against the database.
                Dim SqlWk1 As String = fncGetSqlSisetu(clsEnum.e_data_kind.s_shs26, strPrmSelect, strPrmWhere, strPrmTblNm, strPrmFlg, prm_work_where)
                strSQL = "SELECT WSY.* " & Environment.NewLine
                ' 実績人数 is the raw T_食数実績 count, with 0 when no row exists.
                strSQL &= ", CASE WHEN SJ.人数 IS NULL THEN 0 ELSE SJ.人数 END AS [実績人数]  " & Environment.NewLine
                ' Adds the actual-count adjustment to the planned total; 予定実人数 25 with 人数 -1 gives
                ' 24.
                strSQL &= ", WSY.予定実人数 + CASE WHEN SJ.人数 IS NULL THEN 0 ELSE SJ.人数 END AS [実績実人数] " & Environment.NewLine
                strSQL &= "FROM ({0}) WSY " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数実績 SJ " & Environment.NewLine
                strSQL &= "	 ON SJ.施設番号 = WSY.施設番号 AND SJ.時間区分 = WSY.時間区分 " & Environment.NewLine
                strSQL &= "	AND SJ.食種区分 = WSY.食種区分 AND SJ.献立枝番 = WSY.献立枝番 AND SJ.献立日 = WSY.献立日 " & Environment.NewLine
                strSQL &= "	AND SJ.学年番号 = 0 AND SJ.クラス番号=0 AND SJ.設定区分 = WSY.入所者区分 AND SJ.性別=0 " & Environment.NewLine
                ' Ordering is applied only at this outer level, because the nested s_shs26 text
                ' has no ORDER BY.
                strSQL &= "ORDER BY WSY.入所者区分 " & Environment.NewLine

                strSQL = String.Format(strSQL, SqlWk1)

            ' Rewrites full table prefixes in the prebuilt WHERE clause to the aliases used inside
            ' the BS grid below.
            Case clsEnum.e_data_kind.s_shs28
                strWhere = Replace(strWhere, "M_施設.", "SI.", 1, -1)
                strWhere = Replace(strWhere, "M_施設食種.", "SS.", 1, -1)
                strWhere = Replace(strWhere, "M_施設入所者.", "SN.", 1, -1)
                strWhere = Replace(strWhere, "M_入所者区分.", "NY.", 1, -1)
                strWhere = Replace(strWhere, "M_献立枝番.", "KE.", 1, -1)
                Dim strDays As String
                Dim clsWk As New clsDate
                Dim dtbWk As DataTable
                Dim drWk As DataRow
                strDays = ""
                ' Flag pieces 0 and 1 are passed to clsDate.fncGetCalenDtEx, and the returned
                ' table's 年月日 column becomes the list of menu dates.
                dtbWk = clsWk.fncGetCalenDtEx(strPrmFlg(0), strPrmFlg(1), True)
                Try
                    For i As Integer = 0 To dtbWk.Rows.Count - 1
                        drWk = dtbWk.Rows(i)
                        ' Joins the per-date SELECTs with UNION, which also removes duplicate
                        ' dates. Two rows give "SELECT 'x' [献立日]", then "UNION SELECT 'y' [献立日]".
                        ' With no rows the text stays "", so "JOIN ()" below is rejected by the
                        ' database.
                        strDays &= If(strDays.Length = 0, "", "UNION ")
                        strDays &= String.Format("SELECT '{0}' [献立日]", drWk("年月日")) & Environment.NewLine
                        drWk = Nothing
                    Next i
                Finally
                    If Not dtbWk Is Nothing Then
                        dtbWk.Dispose()
                    End If
                End Try
                ' Flag piece 2 is appended after the closing ") BS2", so the flag needs three
                ' pieces and this one must be text valid there, such as a WHERE or ORDER BY.
                strJoin = strPrmFlg(2)


                ' The BS grid gets base, plan and actual counts attached, and BS2 wraps the result
                ' so that the extra text from flag piece 2 can filter or sort it.
                strSQL = "SELECT BS2.* FROM (" & Environment.NewLine
                strSQL &= "SELECT BS.* " & Environment.NewLine
                strSQL &= "	, CASE WHEN SB.施設番号 IS NULL THEN 0 ELSE SB.人数 END [基本人数] " & Environment.NewLine
                strSQL &= "	, CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE SY.人数 END [予定人数] " & Environment.NewLine
                strSQL &= " , CASE WHEN SB.施設番号 IS NULL THEN 0 ELSE SB.人数 END " & Environment.NewLine
                strSQL &= "	+ CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE SY.人数 END [予定実人数]  " & Environment.NewLine
                strSQL &= "	, CASE WHEN SJ.施設番号 IS NULL THEN 0 ELSE SJ.人数 END [実績人数] " & Environment.NewLine
                strSQL &= " , CASE WHEN SB.施設番号 IS NULL THEN 0 ELSE SB.人数 END " & Environment.NewLine
                strSQL &= "	+ CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE SY.人数 END " & Environment.NewLine
                strSQL &= "	+ CASE WHEN SJ.施設番号 IS NULL THEN 0 ELSE SJ.人数 END [実績実人数]  " & Environment.NewLine
                strSQL &= "FROM ( " & Environment.NewLine
                ' BS crosses facility, 食種, 入所者区分, every 時間区分 above 0, every 献立枝番 above -1 and
                ' every listed date. It is then narrowed by the prebuilt WHERE clause at {0}.
                strSQL &= "	  SELECT SI.施設番号, [時間区分], SS.食種区分, B.献立枝番, 献立日  " & Environment.NewLine
                strSQL &= "	       , SN.入所者区分, SN.換算率, NY.入所者区分名, NY.職員フラグ " & Environment.NewLine
                strSQL &= "	       , SM.食種名, SS.表示順 " & Environment.NewLine
                strSQL &= "	  FROM M_施設 SI " & Environment.NewLine
                strSQL &= "   INNER JOIN M_施設食種 SS ON SI.施設番号=SS.施設番号" & Environment.NewLine
                strSQL &= "   INNER JOIN M_施設入所者 SN ON SI.施設番号=SN.施設番号 " & Environment.NewLine
                strSQL &= "   INNER JOIN M_入所者区分 NY ON NY.入所者区分=SN.入所者区分 " & Environment.NewLine
                strSQL &= "   LEFT JOIN M_食種 SM ON SS.食種区分=SM.食種区分 " & Environment.NewLine
                strSQL &= "   JOIN (SELECT 時間区分 FROM M_時間区分 ) A ON A.時間区分>0 " & Environment.NewLine
                strSQL &= "   JOIN (SELECT 献立枝番 FROM M_献立枝番 ) B ON B.献立枝番>-1 " & Environment.NewLine
                ' The list of dates built above fills {1}. The condition <>'' only excludes empty
                ' dates, so this acts as a cross join.
                strSQL &= "   JOIN ({1}) C ON C.献立日<>'' " & Environment.NewLine
                strSQL &= "   {0} "
                strSQL &= ") BS " & Environment.NewLine
                ' Unlike s_shs26, this is an inner join, so grid cells without a calendar entry
                ' whose 実施フラグ is 1 are removed.
                strSQL &= "INNER JOIN T_献立カレンダー KC " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=KC.施設番号 AND KC.時間区分=0 AND BS.食種区分=KC.食種区分 AND BS.献立枝番=KC.献立枝番 AND BS.献立日=KC.献立日 " & Environment.NewLine
                strSQL &= "	   AND KC.実施フラグ=1 " & Environment.NewLine
                ' SB1 and SB2 choose the start date in effect for each row. SB1 matches every
                ' start date on or before 献立日, and SB2 matches a later one that is also on or
                ' before it. Keeping rows where SB2 is NULL leaves only the latest start date for
                ' each SB1.
                strSQL &= "LEFT JOIN (SELECT DISTINCT 施設番号, 適応開始日 FROM T_食数基本) SB1 " & Environment.NewLine
                strSQL &= "		ON  BS.施設番号=SB1.施設番号 " & Environment.NewLine
                strSQL &= "		AND BS.献立日>=SB1.適応開始日 " & Environment.NewLine
                strSQL &= "LEFT JOIN (SELECT DISTINCT 施設番号, 適応開始日 FROM T_食数基本) SB2 " & Environment.NewLine
                strSQL &= "		ON  BS.施設番号=SB2.施設番号 " & Environment.NewLine
                strSQL &= "		AND BS.献立日>=SB2.適応開始日 " & Environment.NewLine
                strSQL &= "		AND SB1.適応開始日<SB2.適応開始日 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数基本 SB " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=SB.施設番号 AND BS.時間区分=SB.時間区分 AND BS.食種区分=SB.食種区分 AND BS.献立枝番=SB.献立枝番 " & Environment.NewLine
                strSQL &= "	   AND SB1.適応開始日=SB.適応開始日 AND SB.学年番号=0 AND SB.クラス番号=0 " & Environment.NewLine
                strSQL &= "	   AND BS.入所者区分=SB.設定区分 AND DATEPART(DW, BS.献立日)= SB.曜日区分 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数予定 SY " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=SY.施設番号 AND BS.時間区分=SY.時間区分 AND BS.食種区分=SY.食種区分 AND BS.献立枝番=SY.献立枝番 AND BS.献立日=SY.献立日 " & Environment.NewLine
                strSQL &= "		AND SY.学年番号=0 AND SY.クラス番号=0 AND BS.入所者区分=SY.設定区分 AND SY.性別=0 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数実績 SJ " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=SJ.施設番号 AND BS.時間区分=SJ.時間区分 AND BS.食種区分=SJ.食種区分 AND BS.献立枝番=SJ.献立枝番 AND BS.献立日=SJ.献立日 " & Environment.NewLine
                strSQL &= "		AND SJ.学年番号=0 AND SJ.クラス番号=0 AND BS.入所者区分=SJ.設定区分 AND SJ.性別=0 " & Environment.NewLine
                ' With start dates A, B and C and a 献立日 between B and C, SB1 yields A and B. A has
                ' a later SB2 (B) and is dropped, while B has none and stays. A row with no start
                ' date at all also passes, with a base count of 0.
                strSQL &= "WHERE SB2.適応開始日 IS NULL OR (SB1.適応開始日 IS NULL AND SB2.適応開始日 IS NULL) "
                strSQL &= ") BS2 " & Environment.NewLine
                strSQL &= " {2} "
                ' The prebuilt WHERE clause fills {0}, the date list fills {1}, and flag piece 2
                ' fills {2}.
                strSQL = String.Format(strSQL, strWhere, strDays, strJoin)

                '　   食数予定
            Case clsEnum.e_data_kind.s_shs29
                ' Joins T_食数予定 rows to M_食種 by 食種区分 and filters them with the optional prebuilt
                ' clause.
                strSQL = "SELECT * " & Environment.NewLine
                strSQL &= "FROM T_食数予定 YS " & Environment.NewLine
                strSQL &= "INNER JOIN M_食種 SS ON YS.食種区分=SS.食種区分 " & Environment.NewLine
                strSQL &= "{0}" & Environment.NewLine

                strSQL = String.Format(strSQL, strWhere)

                '　   食数実績
            Case clsEnum.e_data_kind.s_shs30
                ' Same shape as s_shs29, but it reads T_食数実績.
                strSQL = "SELECT * " & Environment.NewLine
                strSQL &= "FROM T_食数実績 JS " & Environment.NewLine
                strSQL &= "INNER JOIN M_食種 SS ON JS.食種区分=SS.食種区分 " & Environment.NewLine
                strSQL &= "{0}" & Environment.NewLine

                strSQL = String.Format(strSQL, strWhere)

                '   施設 食数画面用（出力用）
            Case clsEnum.e_data_kind.s_shs31
                ' Builds the same grid, start-date choice and counts as s_shs28, with the same
                ' three flag pieces, then totals them.
                strWhere = Replace(strWhere, "M_施設.", "SI.", 1, -1)
                strWhere = Replace(strWhere, "M_施設食種.", "SS.", 1, -1)
                strWhere = Replace(strWhere, "M_施設入所者.", "SN.", 1, -1)
                strWhere = Replace(strWhere, "M_入所者区分.", "NY.", 1, -1)
                strWhere = Replace(strWhere, "M_献立枝番.", "KE.", 1, -1)
                Dim strDays As String
                Dim clsWk As New clsDate
                Dim dtbWk As DataTable
                Dim drWk As DataRow
                strDays = ""
                ' The date list is built exactly as in s_shs28, and an empty calendar result again
                ' leaves the date subquery empty.
                dtbWk = clsWk.fncGetCalenDtEx(strPrmFlg(0), strPrmFlg(1), True)
                Try
                    For i As Integer = 0 To dtbWk.Rows.Count - 1
                        drWk = dtbWk.Rows(i)
                        strDays &= If(strDays.Length = 0, "", "UNION ")
                        strDays &= String.Format("SELECT '{0}' [献立日]", drWk("年月日")) & Environment.NewLine
                        drWk = Nothing
                    Next i
                Finally
                    If Not dtbWk Is Nothing Then
                        dtbWk.Dispose()
                    End If
                End Try
                strJoin = strPrmFlg(2)


                ' Rows are summed per facility, 時間区分, 食種区分, 献立枝番 and 献立日, so each 入所者区分 is folded
                ' into one planned total and one actual total.
                strSQL = "SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日 " & Environment.NewLine
                ' The SUMs add up the per-category totals already computed, base plus plan, and
                ' base plus plan plus actual.
                strSQL &= ", SUM(予定実人数) [予定食数], SUM(実績実人数) [実績食数] " & Environment.NewLine
                strSQL &= "FROM ( " & Environment.NewLine
                strSQL &= "SELECT BS.* " & Environment.NewLine
                strSQL &= "	, CASE WHEN SB.施設番号 IS NULL THEN 0 ELSE SB.人数 END [基本人数] " & Environment.NewLine
                strSQL &= "	, CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE SY.人数 END [予定人数] " & Environment.NewLine
                strSQL &= " , CASE WHEN SB.施設番号 IS NULL THEN 0 ELSE SB.人数 END " & Environment.NewLine
                strSQL &= "	+ CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE SY.人数 END [予定実人数]  " & Environment.NewLine
                strSQL &= "	, CASE WHEN SJ.施設番号 IS NULL THEN 0 ELSE SJ.人数 END [実績人数] " & Environment.NewLine
                strSQL &= " , CASE WHEN SB.施設番号 IS NULL THEN 0 ELSE SB.人数 END " & Environment.NewLine
                strSQL &= "	+ CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE SY.人数 END " & Environment.NewLine
                strSQL &= "	+ CASE WHEN SJ.施設番号 IS NULL THEN 0 ELSE SJ.人数 END [実績実人数]  " & Environment.NewLine
                strSQL &= "FROM ( " & Environment.NewLine
                strSQL &= "	  SELECT SI.施設番号, [時間区分], SS.食種区分, B.献立枝番, 献立日  " & Environment.NewLine
                strSQL &= "	       , SN.入所者区分, SN.換算率, NY.入所者区分名, NY.職員フラグ " & Environment.NewLine
                strSQL &= "	       , SM.食種名, SS.表示順 " & Environment.NewLine
                strSQL &= "	  FROM M_施設 SI " & Environment.NewLine
                strSQL &= "   INNER JOIN M_施設食種 SS ON SI.施設番号=SS.施設番号" & Environment.NewLine
                strSQL &= "   INNER JOIN M_施設入所者 SN ON SI.施設番号=SN.施設番号 " & Environment.NewLine
                strSQL &= "   INNER JOIN M_入所者区分 NY ON NY.入所者区分=SN.入所者区分 " & Environment.NewLine
                strSQL &= "   LEFT JOIN M_食種 SM ON SS.食種区分=SM.食種区分 " & Environment.NewLine
                strSQL &= "   JOIN (SELECT 時間区分 FROM M_時間区分 ) A ON A.時間区分>0 " & Environment.NewLine
                strSQL &= "   JOIN (SELECT 献立枝番 FROM M_献立枝番 ) B ON B.献立枝番>-1 " & Environment.NewLine
                strSQL &= "   JOIN ({1}) C ON C.献立日<>'' " & Environment.NewLine
                strSQL &= "   {0} "
                strSQL &= ") BS " & Environment.NewLine
                strSQL &= "INNER JOIN T_献立カレンダー KC " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=KC.施設番号 AND KC.時間区分=0 AND BS.食種区分=KC.食種区分 AND BS.献立枝番=KC.献立枝番 AND BS.献立日=KC.献立日 " & Environment.NewLine
                strSQL &= "	   AND KC.実施フラグ=1 " & Environment.NewLine
                strSQL &= "LEFT JOIN (SELECT DISTINCT 施設番号, 適応開始日 FROM T_食数基本) SB1 " & Environment.NewLine
                strSQL &= "		ON  BS.施設番号=SB1.施設番号 " & Environment.NewLine
                strSQL &= "		AND BS.献立日>=SB1.適応開始日 " & Environment.NewLine
                strSQL &= "LEFT JOIN (SELECT DISTINCT 施設番号, 適応開始日 FROM T_食数基本) SB2 " & Environment.NewLine
                strSQL &= "		ON  BS.施設番号=SB2.施設番号 " & Environment.NewLine
                strSQL &= "		AND BS.献立日>=SB2.適応開始日 " & Environment.NewLine
                strSQL &= "		AND SB1.適応開始日<SB2.適応開始日 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数基本 SB " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=SB.施設番号 AND BS.時間区分=SB.時間区分 AND BS.食種区分=SB.食種区分 AND BS.献立枝番=SB.献立枝番 " & Environment.NewLine
                strSQL &= "	   AND SB1.適応開始日=SB.適応開始日 AND SB.学年番号=0 AND SB.クラス番号=0 " & Environment.NewLine
                strSQL &= "	   AND BS.入所者区分=SB.設定区分 AND DATEPART(DW, BS.献立日)= SB.曜日区分 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数予定 SY " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=SY.施設番号 AND BS.時間区分=SY.時間区分 AND BS.食種区分=SY.食種区分 AND BS.献立枝番=SY.献立枝番 AND BS.献立日=SY.献立日 " & Environment.NewLine
                strSQL &= "		AND SY.学年番号=0 AND SY.クラス番号=0 AND BS.入所者区分=SY.設定区分 AND SY.性別=0 " & Environment.NewLine
                strSQL &= "LEFT JOIN T_食数実績 SJ " & Environment.NewLine
                strSQL &= "		ON BS.施設番号=SJ.施設番号 AND BS.時間区分=SJ.時間区分 AND BS.食種区分=SJ.食種区分 AND BS.献立枝番=SJ.献立枝番 AND BS.献立日=SJ.献立日 " & Environment.NewLine
                strSQL &= "		AND SJ.学年番号=0 AND SJ.クラス番号=0 AND BS.入所者区分=SJ.設定区分 AND SJ.性別=0 " & Environment.NewLine
                strSQL &= "WHERE SB2.適応開始日 IS NULL OR (SB1.適応開始日 IS NULL AND SB2.適応開始日 IS NULL) "
                strSQL &= ") BS2 " & Environment.NewLine
                strSQL &= "GROUP BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日 " & Environment.NewLine
                ' Flag piece 2 follows GROUP BY, so it must be text valid in that position, such
                ' as HAVING or ORDER BY on the grouped columns.
                strSQL &= " {2} "

                ' Same argument order as s_shs28: WHERE clause, date list, then the trailing text.
                strSQL = String.Format(strSQL, strWhere, strDays, strJoin)

        End Select

        ' Unhandled kinds return "", which fncGetSqlString passes on to its caller.
        Return strSQL
    End Function
End Class
