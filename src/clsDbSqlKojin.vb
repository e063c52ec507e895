''' <summary>
''' Builds SQL Server SELECT text for data about individual persons: the person master, their
''' history, measurement results and several report variants, chosen by a data-kind enum value. The
''' one function splits each optional argument on tab characters and turns the first WHERE segment
''' into a WHERE clause. A String.Format call at the end of each branch puts that clause and any
''' further segments into the branch's template. Callers write conditions with full table names, and
''' each branch rewrites those prefixes to the aliases its template uses. Nothing is executed here;
''' the method only returns the text.
''' </summary>
Public Class clsDbSqlKojin
    '----------------------------------------------------------------------
    ' 機能      : ＳＱＬステートメント取得
    ' 返り値    : 取得したＳＱＬstring
    '----------------------------------------------------------------------
    Public Function fncGetSqlString(ByVal emGyoumuKind As clsEnum.e_data_kind _
                                    , Optional ByVal prm_strSelect As String = "" _
                                    , Optional ByVal prm_strWhere As String = "" _
                                    , Optional ByVal prm_strTblNm As String = "" _
                                    , Optional ByVal prm_strFlg As String = "") As String

        ' Starts empty, so an enum value that no Case matches returns "". The report branches that
        ' build with += also rely on this empty start.
        Dim strSQL As String = ""
        Dim strTemp As String = ""

        '初めに分割を行う
        Dim strSelect() As String = prm_strSelect.Split(vbTab)
        ' Each argument becomes an array of tab-separated segments. Splitting an empty string
        ' gives one empty element, so index 0 always exists. Indexes 1 to 4 exist only when the
        ' caller sent that many tabs, and the report branches that read them raise
        ' IndexOutOfRangeException when there are fewer segments.
        Dim strWhere() As String = prm_strWhere.Split(vbTab)
        Dim strTblNm() As String = prm_strTblNm.Split(vbTab)
        ' Only the 個人履歴 branch reads this, and only its first segment.
        Dim strFlg() As String = prm_strFlg.Split(vbTab)

        ' Segment 0 is the main filter. A non-empty segment becomes "WHERE <text>" plus a line
        ' break, and an empty one leaves the {0} slot blank, so the query is unfiltered. Branches
        ' whose template puts AND right after {0} need this segment to be non-empty, or the SQL
        ' would begin a clause with AND.
        strTemp = If(strWhere(0).Length > 0, "WHERE " & strWhere(0) & Environment.NewLine, "")

        ' Each Case fills strSQL with one template whose {n} slots are resolved by a single
        ' String.Format at the end of the branch. A literal brace inside text that is concatenated
        ' before that call, rather than passed as a Format argument, is read as a format item.
        Select Case emGyoumuKind
            ' Whole person-master rows, optionally filtered, sorted by facility and then person
            ' code.
            Case clsEnum.e_data_kind.個人情報
                strSQL = "SELECT * "
                strSQL += "FROM M_個人情報 "
                strSQL += "{0} "
                strSQL += "ORDER BY 施設番号, 個人コード "
                strSQL = String.Format(strSQL, strTemp)

            Case clsEnum.e_data_kind.個人履歴
                ' The template aliases T_個人履歴 as JR and M_個人処理区分 as JS. A filter written with the
                ' full table names is rewritten here so that it binds to those aliases.
                strTemp = Replace(strTemp, "T_個人履歴.", "JR.")
                strTemp = Replace(strTemp, "M_個人処理区分.", "JS.")
                strSQL = "SELECT JR.* "
                strSQL += ", JS.処理名 "
                strSQL += ", JS.処理種別 "
                strSQL += ", JS.給食フラグ "
                strSQL += ", MJ.時間区分名, MJ.時間区分略称 "
                ' Each lookup column is wrapped in CASE … IS NULL, so when a LEFT JOIN finds no
                ' master row the result holds an empty string instead of NULL. The same pattern
                ' repeats for every name column below.
                strSQL += ", CASE WHEN SY.食種区分 IS NULL THEN '' ELSE SY.食種名 END [食種名] " & Environment.NewLine
                strSQL += ", CASE WHEN SY.食種区分 IS NULL THEN '' ELSE SY.食種略称 END [食種略称] " & Environment.NewLine
                strSQL += ", CASE WHEN TK.調理形状番号 IS NULL THEN '' ELSE TK.調理形状名 END [調理形状名] " & Environment.NewLine
                ' Menu branch numbers 0 to 4 become labels. Any other value falls through a CASE
                ' with no ELSE and yields NULL.
                strSQL += ", CASE JR.献立枝番 WHEN 0 THEN '基本ﾒﾆｭｰ' WHEN 1 THEN '選択１' WHEN 2 THEN '選択２' WHEN 3 THEN '選択３' WHEN 4 THEN '選択４' END [選択メニュー]" & Environment.NewLine
                strSQL += ", CASE WHEN NY.入所者区分 IS NULL THEN '' ELSE NY.入所者区分名 END [入所者区分名] " & Environment.NewLine
                strSQL += ", CASE WHEN TT.名称 IS NULL THEN '' ELSE TT.名称 END [棟名] " & Environment.NewLine
                strSQL += ", CASE WHEN TH.名称 IS NULL THEN '' ELSE TH.名称 END [部屋名] " & Environment.NewLine
                strSQL += ", CASE WHEN SP.疾病番号 IS NULL THEN '' ELSE SP.疾病名 END [疾病名] " & Environment.NewLine
                strSQL += ", CASE WHEN MK1.アレルギー項目名 IS NULL THEN '' ELSE MK1.アレルギー項目名 END [アレルギー項目名1] " & Environment.NewLine
                strSQL += ", CASE WHEN MK2.アレルギー項目名 IS NULL THEN '' ELSE MK2.アレルギー項目名 END [アレルギー項目名2] " & Environment.NewLine
                strSQL += ", CASE WHEN MK3.アレルギー項目名 IS NULL THEN '' ELSE MK3.アレルギー項目名 END [アレルギー項目名3] " & Environment.NewLine
                strSQL += ", CASE WHEN MK4.アレルギー項目名 IS NULL THEN '' ELSE MK4.アレルギー項目名 END [アレルギー項目名4] " & Environment.NewLine
                strSQL += ", CASE WHEN MK5.アレルギー項目名 IS NULL THEN '' ELSE MK5.アレルギー項目名 END [アレルギー項目名5] " & Environment.NewLine
                strSQL += ", CASE WHEN MK6.アレルギー項目名 IS NULL THEN '' ELSE MK6.アレルギー項目名 END [アレルギー項目名6] " & Environment.NewLine
                strSQL += ", CASE WHEN MNGS.料理名 IS NULL THEN '' ELSE MNGS.料理名 END [主食朝] " & Environment.NewLine
                strSQL += ", CASE WHEN LNCS.料理名 IS NULL THEN '' ELSE LNCS.料理名 END [主食昼] " & Environment.NewLine
                strSQL += ", CASE WHEN DNRS.料理名 IS NULL THEN '' ELSE DNRS.料理名 END [主食夕] " & Environment.NewLine
                ' Level 0 maps to an empty string and 1 to 3 map to low, normal and high. Other
                ' values yield NULL.
                strSQL += ", CASE JR.身体活動レベル WHEN 0 THEN '' WHEN 1 THEN '低い' WHEN 2 THEN '普通' WHEN 3 THEN '高い' END [身体活動レベル名] " & Environment.NewLine
                strSQL += "FROM T_個人履歴 JR " & Environment.NewLine
                ' These two joins are INNER, so a history row whose processing category or time
                ' division has no master row is left out of the result.
                strSQL += "INNER JOIN M_個人処理区分 JS ON JS.個人処理区分 = JR.個人処理区分 " & Environment.NewLine
                strSQL += "INNER JOIN M_時間区分 MJ ON MJ.時間区分 = JR.時間区分 " & Environment.NewLine
                ' M_棟 holds both buildings and rooms. The row with 部屋番号=0 gives the building name
                ' (TT), and the row matching the history's room number gives the room name (TH).
                strSQL += "LEFT JOIN M_棟 TT ON TT.棟番号=JR.棟番号 AND TT.部屋番号=0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_棟 TH ON TH.棟番号=JR.棟番号 AND TH.部屋番号=JR.部屋番号 " & Environment.NewLine
                strSQL += "LEFT JOIN M_入所者区分 NY ON NY.入所者区分=JR.入所者区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_疾病 SP ON SP.疾病番号=JR.疾病番号 " & Environment.NewLine
                ' The >0 condition stops code 0 from matching any row, so an unset allergy slot
                ' shows as an empty name. Slots 1 to 6 each get their own alias with the same
                ' rule.
                strSQL += "LEFT JOIN M_アレルギー項目 MK1 ON MK1.アレルギー項目コード=JR.アレルギー項目コード1 AND MK1.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK2 ON MK2.アレルギー項目コード=JR.アレルギー項目コード2 AND MK2.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK3 ON MK3.アレルギー項目コード=JR.アレルギー項目コード3 AND MK3.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK4 ON MK4.アレルギー項目コード=JR.アレルギー項目コード4 AND MK4.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK5 ON MK5.アレルギー項目コード=JR.アレルギー項目コード5 AND MK5.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK6 ON MK6.アレルギー項目コード=JR.アレルギー項目コード6 AND MK6.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_食種 SY ON JR.食種区分=SY.食種区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_調理形状 TK ON JR.調理形状番号=TK.調理形状番号 " & Environment.NewLine
                ' The staple dish for each meal (morning, noon, evening) is looked up only among
                ' M_料理 rows with 食種区分 0 and 代替番号 0. Each is matched on that meal's large and small
                ' cooking-form classes and dish number from the history row.
                strSQL += "LEFT JOIN M_料理 MNGS " & Environment.NewLine
                strSQL += "  ON MNGS.調理形態大分類=JR.調理形態大分類朝 AND MNGS.調理形態小分類=JR.調理形態小分類朝 " & Environment.NewLine
                strSQL += " AND MNGS.食種区分=0 AND MNGS.代替番号=0 AND MNGS.料理番号=JR.料理番号朝 " & Environment.NewLine
                strSQL += "LEFT JOIN M_料理 LNCS " & Environment.NewLine
                strSQL += "  ON LNCS.調理形態大分類=JR.調理形態大分類昼 AND LNCS.調理形態小分類=JR.調理形態小分類昼 " & Environment.NewLine
                strSQL += " AND LNCS.食種区分=0 AND LNCS.代替番号=0 AND LNCS.料理番号=JR.料理番号昼 " & Environment.NewLine
                strSQL += "LEFT JOIN M_料理 DNRS " & Environment.NewLine
                strSQL += "  ON DNRS.調理形態大分類=JR.調理形態大分類夕 AND DNRS.調理形態小分類=JR.調理形態小分類夕 " & Environment.NewLine
                strSQL += " AND DNRS.食種区分=0 AND DNRS.代替番号=0 AND DNRS.料理番号=JR.料理番号夕 " & Environment.NewLine
                strSQL += "{0} "
                ' strFlg(0) is raw SQL placed after the WHERE slot and before ORDER BY, so it must
                ' read as a continuation of the filter at that point, for example starting with
                ' AND when segment 0 is set. An empty segment appends nothing.
                Dim blnFlg As Boolean = If(IsNothing(strFlg(0)) OrElse strFlg(0).Length <= 0, False, True)
                If blnFlg Then strSQL += strFlg(0)
                strSQL += "ORDER BY JR.施設番号, JR.個人コード, JR.変更日, JR.時間区分, JR.個人処理区分 "
                strSQL = String.Format(strSQL, strTemp)

            Case clsEnum.e_data_kind.個人測定結果
                ' Only the measurement table's prefix is rewritten here, to its JS alias.
                strTemp = Replace(strTemp, "M_個人測定結果.", "JS.")
                strSQL = "SELECT JS.*, JJ.フリガナ " & Environment.NewLine
                strSQL += "FROM M_個人測定結果 JS" & Environment.NewLine
                ' The INNER join on facility and person code brings in the reading (フリガナ) used for
                ' sorting. It leaves out measurements whose person has no master row.
                strSQL += "INNER JOIN M_個人情報 JJ ON JS.施設番号 = JJ.施設番号 AND JS.個人コード = JJ.個人コード " & Environment.NewLine
                strSQL += "{0} " & Environment.NewLine
                strSQL += "ORDER BY JS.施設番号, JJ.フリガナ, JS.個人コード, JS.年月日 "
                strSQL = String.Format(strSQL, strTemp)

            Case clsEnum.e_data_kind.帳票個人履歴
                ' This subquery text lists the processing categories whose 処理種別 is one of the two
                ' enum values, passed as integers. It is inlined twice below to limit which
                ' history rows count as a person's state before the period.
                Dim strText As String = "(SELECT 個人処理区分 FROM M_個人処理区分 WHERE 処理種別 IN ({0},{1}))"
                Dim prmJyoutai As String = String.Format(strText, CInt(clsEnum.e_shori_syubetM.合計_単位_給与量_栄養価),
                                                            CInt(clsEnum.e_shori_syubetM.期間_単位_給与量_栄養価))
                ' The work-table name is the shared prefix from clsShard.pub_strWkPlace plus a
                ' fixed name. It is placed inside square brackets in the FROM clause, so prefix
                ' and name form one bracketed identifier.
                Dim tblW食事計画個人履歴 As String = clsShard.pub_strWkPlace & "W_食事計画個人履歴"
                strSQL += "SELECT JJ.個人コード [個人情報_個人コード], JJ.個人ID [個人情報_個人ID] " & Environment.NewLine
                strSQL += "     , JJ.氏名, JJ.フリガナ, JJ.生年月日, JJ.性別, JS.処理名, JS.給食フラグ, JS.処理種別 " & Environment.NewLine
                ' This is 1 when the person matched a work-table row and 0 otherwise. Persons kept
                ' only by the "JR.個人コード IS NULL" test below get 0.
                strSQL += ", CASE WHEN JR.個人コード IS NULL THEN 0 ELSE 1 END [履歴存在フラグ] " & Environment.NewLine
                strSQL += ", CASE WHEN SS.食種名 IS NULL THEN '' ELSE SS.食種名 END [食種名] " & Environment.NewLine
                strSQL += ", CASE WHEN SS.食種略称 IS NULL THEN '' ELSE SS.食種略称 END [食種略称] " & Environment.NewLine
                strSQL += ", CASE WHEN SS.治療食 IS NULL THEN 0 ELSE SS.治療食 END [治療食] " & Environment.NewLine
                strSQL += ", CASE WHEN T.名称 IS NULL THEN '' ELSE T.名称 END [棟名] " & Environment.NewLine
                strSQL += ", CASE WHEN H.名称 IS NULL THEN '' ELSE H.名称 END [部屋名] " & Environment.NewLine
                strSQL += ", CASE WHEN N.入所者区分名 IS NULL THEN '' ELSE N.入所者区分名 END [入所区分名] " & Environment.NewLine
                strSQL += ", JR.*  " & Environment.NewLine
                strSQL += "FROM M_個人情報 JJ " & Environment.NewLine
                strSQL += "LEFT JOIN " & Environment.NewLine
                ' The work table is joined on person code only, without the facility number.
                strSQL += String.Format("[{0}] JR ON JJ.個人コード=JR.個人コード ", tblW食事計画個人履歴) & Environment.NewLine
                strSQL += "LEFT JOIN M_個人処理区分 JS ON JS.個人処理区分 = JR.個人処理区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_食種 SS ON SS.食種区分 = JR.食種区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_入所者区分 N ON N.入所者区分 = JR.入所者区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_棟 T ON T.棟番号 = JR.棟番号 AND T.部屋番号=0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_棟 H ON H.棟番号 = JR.棟番号 AND H.部屋番号 = JR.部屋番号" & Environment.NewLine
                ' {0} must be a real WHERE clause because the text that follows starts with AND.
                ' The bracketed group keeps a person whose code appears in the history subquery,
                ' or who has no work-table row at all.
                strSQL += "{0} " & Environment.NewLine
                strSQL += "AND ( " & Environment.NewLine
                strSQL += "   JJ.個人コード IN ( " & Environment.NewLine
                strSQL += "   SELECT DISTINCT 個人コード " & Environment.NewLine
                strSQL += "   FROM ( " & Environment.NewLine
                ' First half, 範囲外 0: history rows whose change date lies between start {2} and end
                ' {3} inclusive. The 時間区分 1 entry on the start date is excluded here, because the
                ' second half counts it as part of the state before the period.
                strSQL += "     SELECT A2.*, 0 [範囲外] FROM T_個人履歴 A2 " & Environment.NewLine
                strSQL += "     WHERE {1} AND 変更日 BETWEEN '{2}' AND '{3}'" & Environment.NewLine
                strSQL += "       AND NOT (変更日='{2}' AND 時間区分=1) " & Environment.NewLine
                strSQL += "     UNION ALL  " & Environment.NewLine
                ' Second half, 範囲外 1: for each person, the latest history row at or before the
                ' start point, found by the key below. It is kept only if its category is in the
                ' allowed list.
                strSQL += "     SELECT B2.*, 1 [範囲外] FROM T_個人履歴 B2 " & Environment.NewLine
                strSQL += "     INNER JOIN ( " & Environment.NewLine
                strSQL += "       SELECT 施設番号, 個人コード, SUBSTRING(変更日時,1,8) [変更日], SUBSTRING(変更日時,9,1) [時間区分] " & Environment.NewLine
                strSQL += "       FROM ( " & Environment.NewLine
                ' Joining the 8-character date and the one-digit 時間区分 gives a key that sorts as
                ' text. MAX picks the latest date and, within that date, the highest time
                ' division; for example, keys ending in 1 and 3 on the same date give the one
                ' ending in 3. SUBSTRING 1–8 and 9 split the key back, so 変更日 must be exactly 8
                ' characters and 時間区分 one digit.
                strSQL += "         SELECT 施設番号, 個人コード, MAX(変更日+CAST(時間区分 AS NVARCHAR(1))) [変更日時] " & Environment.NewLine
                strSQL += "         FROM T_個人履歴 " & Environment.NewLine
                strSQL += "         WHERE {1} AND (変更日<'{2}' OR (変更日='{2}' AND 時間区分=1)) AND 個人処理区分 IN " & prmJyoutai & Environment.NewLine
                strSQL += "         GROUP BY 施設番号, 個人コード " & Environment.NewLine
                strSQL += "         ) D2 " & Environment.NewLine
                strSQL += "     ) C2  ON B2.施設番号=C2.施設番号 AND B2.個人コード=C2.個人コード AND B2.変更日=C2.変更日 AND B2.時間区分=C2.時間区分 " & Environment.NewLine
                strSQL += "     WHERE B2.個人処理区分 IN " & prmJyoutai & Environment.NewLine
                strSQL += "   ) E " & Environment.NewLine
                strSQL += "   INNER JOIN M_個人処理区分 KS ON KS.個人処理区分=E.個人処理区分 " & Environment.NewLine
                ' {4} filters the combined rows through the KS category join before the person
                ' codes are collected.
                strSQL += "   WHERE {4}) " & Environment.NewLine
                strSQL += "   OR JR.個人コード IS NULL) " & Environment.NewLine
                strSQL += "ORDER BY JJ.施設番号, JJ.フリガナ, JJ.個人コード, JR.変更日, JR.時間区分 " & Environment.NewLine
                ' {0} is the main WHERE with M_個人情報. changed to JJ. {1} is segment 1 with that
                ' prefix removed, because it runs against unaliased T_個人履歴. {2} and {3} are
                ' segments 2 and 3, the start and end dates, placed inside quotes. {4} is segment
                ' 4 as written, so this branch needs all five segments.
                strSQL = String.Format(strSQL, strTemp.Replace("M_個人情報.", "JJ."), strWhere(1).Replace("M_個人情報.", ""), strWhere(2).Replace("M_個人情報.", ""), strWhere(3), strWhere(4))

            ' Two enum values share this branch. It returns each person with their single latest
            ' history row and all the lookup names.
            Case clsEnum.e_data_kind.個人帳票全項目, clsEnum.e_data_kind.j_kjn25
                strSQL += "SELECT JJ.個人コード [個人情報_個人コード], JJ.個人ID [個人情報_個人ID] " & Environment.NewLine
                strSQL += ", JJ.氏名, JJ.フリガナ, JJ.生年月日, JJ.性別, JS.処理名, JS.給食フラグ, JS.処理種別 " & Environment.NewLine
                strSQL += ", JJ.生年月日 " & Environment.NewLine
                ' Age from yyyyMMdd integers: today's date (style 112) minus the birth date,
                ' divided by 10000 and truncated. A difference of 399999 gives 39 and 400000 gives
                ' 40, so the new year of age counts only once the month and day are reached. 生年月日
                ' must convert to INT, which means 8-digit text.
                strSQL += ", ROUND(CONVERT(INT,(CONVERT(NVARCHAR, GETDATE(),112))-CONVERT(INT, JJ.生年月日))/10000,0,1) [年齢] " & Environment.NewLine
                strSQL += ", CASE WHEN JR.個人コード IS NULL THEN 0 ELSE 1 END [履歴存在フラグ] " & Environment.NewLine
                strSQL += ", CASE WHEN SS.食種名 IS NULL THEN '' ELSE SS.食種名 END [食種名] " & Environment.NewLine
                strSQL += ", CASE WHEN SS.食種略称 IS NULL THEN '' ELSE SS.食種略称 END [食種略称] " & Environment.NewLine
                strSQL += ", CASE WHEN TK.調理形状番号 IS NULL THEN '' ELSE TK.調理形状名 END [調理形状名] " & Environment.NewLine
                strSQL += ", CASE WHEN T.名称 IS NULL THEN '' ELSE T.名称 END [棟名] " & Environment.NewLine
                strSQL += ", CASE WHEN H.名称 IS NULL THEN '' ELSE H.名称 END [部屋名] " & Environment.NewLine
                strSQL += ", CASE WHEN SP.疾病番号 IS NULL THEN '' ELSE SP.疾病名 END [疾病名] " & Environment.NewLine
                strSQL += ", CASE WHEN N.入所者区分名 IS NULL THEN '' ELSE N.入所者区分名 END [入所区分名] " & Environment.NewLine
                strSQL += ", CASE WHEN MK1.アレルギー項目名 IS NULL THEN '' ELSE MK1.アレルギー項目名 END [アレルギー項目名1] " & Environment.NewLine
                strSQL += ", CASE WHEN MK2.アレルギー項目名 IS NULL THEN '' ELSE MK2.アレルギー項目名 END [アレルギー項目名2] " & Environment.NewLine
                strSQL += ", CASE WHEN MK3.アレルギー項目名 IS NULL THEN '' ELSE MK3.アレルギー項目名 END [アレルギー項目名3] " & Environment.NewLine
                strSQL += ", CASE WHEN MK4.アレルギー項目名 IS NULL THEN '' ELSE MK4.アレルギー項目名 END [アレルギー項目名4] " & Environment.NewLine
                strSQL += ", CASE WHEN MK5.アレルギー項目名 IS NULL THEN '' ELSE MK5.アレルギー項目名 END [アレルギー項目名5] " & Environment.NewLine
                strSQL += ", CASE WHEN MK6.アレルギー項目名 IS NULL THEN '' ELSE MK6.アレルギー項目名 END [アレルギー項目名6] " & Environment.NewLine
                strSQL += ", CASE WHEN MNGS.料理名 IS NULL THEN '' ELSE MNGS.料理名 END [主食朝] " & Environment.NewLine
                strSQL += ", CASE WHEN LNCS.料理名 IS NULL THEN '' ELSE LNCS.料理名 END [主食昼] " & Environment.NewLine
                strSQL += ", CASE WHEN DNRS.料理名 IS NULL THEN '' ELSE DNRS.料理名 END [主食夕] " & Environment.NewLine
                strSQL += ", JR.*  " & Environment.NewLine
                strSQL += "FROM M_個人情報 JJ " & Environment.NewLine
                strSQL += "LEFT JOIN " & Environment.NewLine
                strSQL += "( " & Environment.NewLine
                strSQL += "  SELECT A.* FROM T_個人履歴 A " & Environment.NewLine
                strSQL += "  INNER JOIN M_個人処理区分 ON M_個人処理区分.個人処理区分=A.個人処理区分 " & Environment.NewLine
                strSQL += "  INNER JOIN (" & Environment.NewLine
                strSQL += "    SELECT 施設番号, 個人コード " & Environment.NewLine
                strSQL += "         , SUBSTRING(変更日時,1,8)  [変更日] " & Environment.NewLine
                strSQL += "         , SUBSTRING(変更日時,9,1)  [時間区分] " & Environment.NewLine
                strSQL += "         , SUBSTRING(変更日時,10,1) [処理種別] " & Environment.NewLine
                strSQL += "    FROM ( " & Environment.NewLine
                strSQL += "      SELECT 施設番号, 個人コード " & Environment.NewLine
                ' The key is the date plus time division plus processing type, one character each
                ' after the date. MAX takes the latest, and on the same date and time the higher
                ' 処理種別 wins. SUBSTRING 1–8, 9 and 10 split the key back.
                strSQL += "           , MAX(変更日+CAST(時間区分 AS NVARCHAR(1))+CAST(処理種別 AS NVARCHAR(1))) [変更日時] " & Environment.NewLine
                strSQL += "      FROM T_個人履歴 " & Environment.NewLine
                strSQL += "      INNER JOIN M_個人処理区分 ON T_個人履歴.個人処理区分=M_個人処理区分.個人処理区分 " & Environment.NewLine
                ' {1} is segment 1 with M_個人情報. removed, applied to the joined history and
                ' category rows before grouping. It must be non-empty because the WHERE keyword is
                ' fixed text.
                strSQL += "      WHERE {1} " & Environment.NewLine
                strSQL += "      GROUP BY 施設番号, 個人コード) C " & Environment.NewLine
                ' Joining back on date, time and 処理種別 recovers the full history row for the chosen
                ' key. If several history rows share the same date, time and 処理種別, all of them are
                ' returned.
                strSQL += "  ) B  ON A.施設番号=B.施設番号 AND A.個人コード=B.個人コード " & Environment.NewLine
                strSQL += "      AND A.変更日=B.変更日 AND A.時間区分=B.時間区分 " & Environment.NewLine
                strSQL += "      AND M_個人処理区分.処理種別=B.処理種別 " & Environment.NewLine
                strSQL += ") JR ON JJ.個人コード=JR.個人コード " & Environment.NewLine
                strSQL += "INNER JOIN M_個人処理区分 JS ON JS.個人処理区分 = JR.個人処理区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_入所者区分 N ON N.入所者区分 = JR.入所者区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_疾病 SP ON SP.疾病番号=JR.疾病番号 " & Environment.NewLine
                strSQL += "LEFT JOIN M_棟 T ON T.棟番号=JR.棟番号 AND T.部屋番号=0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_棟 H ON H.棟番号=JR.棟番号 AND H.部屋番号=JR.部屋番号" & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK1 ON MK1.アレルギー項目コード=JR.アレルギー項目コード1 AND MK1.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK2 ON MK2.アレルギー項目コード=JR.アレルギー項目コード2 AND MK2.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK3 ON MK3.アレルギー項目コード=JR.アレルギー項目コード3 AND MK3.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK4 ON MK4.アレルギー項目コード=JR.アレルギー項目コード4 AND MK4.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK5 ON MK5.アレルギー項目コード=JR.アレルギー項目コード5 AND MK5.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK6 ON MK6.アレルギー項目コード=JR.アレルギー項目コード6 AND MK6.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_食種 SS ON SS.食種区分 = JR.食種区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_調理形状 TK ON JR.調理形状番号=TK.調理形状番号 " & Environment.NewLine
                strSQL += "LEFT JOIN M_料理 MNGS " & Environment.NewLine
                strSQL += "  ON MNGS.調理形態大分類=JR.調理形態大分類朝 AND MNGS.調理形態小分類=JR.調理形態小分類朝 " & Environment.NewLine
                strSQL += " AND MNGS.食種区分=0 AND MNGS.代替番号=0 AND MNGS.料理番号=JR.料理番号朝 " & Environment.NewLine
                strSQL += "LEFT JOIN M_料理 LNCS " & Environment.NewLine
                strSQL += "  ON LNCS.調理形態大分類=JR.調理形態大分類昼 AND LNCS.調理形態小分類=JR.調理形態小分類昼 " & Environment.NewLine
                strSQL += " AND LNCS.食種区分=0 AND LNCS.代替番号=0 AND LNCS.料理番号=JR.料理番号昼 " & Environment.NewLine
                strSQL += "LEFT JOIN M_料理 DNRS " & Environment.NewLine
                strSQL += "  ON DNRS.調理形態大分類=JR.調理形態大分類夕 AND DNRS.調理形態小分類=JR.調理形態小分類夕 " & Environment.NewLine
                strSQL += " AND DNRS.食種区分=0 AND DNRS.代替番号=0 AND DNRS.料理番号=JR.料理番号夕 " & Environment.NewLine
                strSQL += "{0} " & Environment.NewLine
                ' The sort is by facility, reading, building, room and then person code.
                strSQL += "ORDER BY JJ.施設番号, JJ.フリガナ, JR.棟番号, JR.部屋番号, JJ.個人コード " & Environment.NewLine
                ' The main filter accepts the M_個人情報., M_個人履歴. and M_個人処理区分. prefixes, which
                ' become JJ., JR. and JS. {1} receives segment 1.
                strSQL = String.Format(strSQL, strTemp.Replace("M_個人情報.", "JJ.").Replace("M_個人履歴.", "JR.").Replace("M_個人処理区分.", "JS."), strWhere(1).Replace("M_個人情報.", ""))

            ' Returns persons with no T_個人履歴 row for the same facility and code, found by the LEFT
            ' JOIN plus the IS NULL test below.
            Case clsEnum.e_data_kind.個人帳票非計画, clsEnum.e_data_kind.j_kjn27
                strSQL = "SELECT JJ.個人コード [個人情報_個人コード], JJ.個人ID [個人情報_個人ID] " & Environment.NewLine
                strSQL += ", JJ.氏名, JJ.フリガナ, JJ.生年月日, JJ.性別 " & Environment.NewLine
                strSQL += ", JJ.生年月日 " & Environment.NewLine
                strSQL += ", ROUND(CONVERT(INT,(CONVERT(NVARCHAR, GETDATE(),112))-CONVERT(INT, JJ.生年月日))/10000,0,1) [年齢] " & Environment.NewLine
                strSQL += "FROM M_個人情報 JJ " & Environment.NewLine
                strSQL += "LEFT JOIN T_個人履歴 JR" & Environment.NewLine
                strSQL += " ON JJ.施設番号=JR.施設番号 AND JJ.個人コード=JR.個人コード " & Environment.NewLine
                ' The AND here requires segment 0 to be non-empty.
                strSQL += "{0} AND JR.個人コード IS NULL " & Environment.NewLine
                strSQL += "ORDER BY JJ.施設番号, JJ.フリガナ, JJ.個人コード " & Environment.NewLine
                strSQL = String.Format(strSQL, strTemp.Replace("M_個人情報.", "JJ.").Replace("M_個人履歴.", "JR.").Replace("M_個人処理区分.", "JS."))

            ' Like the all-items report, except that each person's history row is chosen from two
            ' candidate sets built below.
            Case clsEnum.e_data_kind.個人帳票履歴条件, clsEnum.e_data_kind.j_kjn28
                strSQL += "SELECT JJ.個人コード [個人情報_個人コード], JJ.個人ID [個人情報_個人ID] " & Environment.NewLine
                strSQL += ", JJ.氏名, JJ.フリガナ, JJ.生年月日, JJ.性別, JS.処理名, JS.給食フラグ, JS.処理種別 " & Environment.NewLine
                strSQL += ", JJ.生年月日 " & Environment.NewLine
                strSQL += ", ROUND(CONVERT(INT,(CONVERT(NVARCHAR, GETDATE(),112))-CONVERT(INT, JJ.生年月日))/10000,0,1) [年齢] " & Environment.NewLine
                strSQL += ", CASE WHEN JR.個人コード IS NULL THEN 0 ELSE 1 END [履歴存在フラグ] " & Environment.NewLine
                strSQL += ", CASE WHEN SS.食種名 IS NULL THEN '' ELSE SS.食種名 END [食種名] " & Environment.NewLine
                strSQL += ", CASE WHEN SS.食種略称 IS NULL THEN '' ELSE SS.食種略称 END [食種略称] " & Environment.NewLine
                strSQL += ", CASE WHEN TK.調理形状番号 IS NULL THEN '' ELSE TK.調理形状名 END [調理形状名] " & Environment.NewLine
                strSQL += ", CASE WHEN T.名称 IS NULL THEN '' ELSE T.名称 END [棟名] " & Environment.NewLine
                strSQL += ", CASE WHEN H.名称 IS NULL THEN '' ELSE H.名称 END [部屋名] " & Environment.NewLine
                strSQL += ", CASE WHEN SP.疾病番号 IS NULL THEN '' ELSE SP.疾病名 END [疾病名] " & Environment.NewLine
                strSQL += ", CASE WHEN N.入所者区分名 IS NULL THEN '' ELSE N.入所者区分名 END [入所区分名] " & Environment.NewLine
                strSQL += ", CASE WHEN MK1.アレルギー項目名 IS NULL THEN '' ELSE MK1.アレルギー項目名 END [アレルギー項目名1] " & Environment.NewLine
                strSQL += ", CASE WHEN MK2.アレルギー項目名 IS NULL THEN '' ELSE MK2.アレルギー項目名 END [アレルギー項目名2] " & Environment.NewLine
                strSQL += ", CASE WHEN MK3.アレルギー項目名 IS NULL THEN '' ELSE MK3.アレルギー項目名 END [アレルギー項目名3] " & Environment.NewLine
                strSQL += ", CASE WHEN MK4.アレルギー項目名 IS NULL THEN '' ELSE MK4.アレルギー項目名 END [アレルギー項目名4] " & Environment.NewLine
                strSQL += ", CASE WHEN MK5.アレルギー項目名 IS NULL THEN '' ELSE MK5.アレルギー項目名 END [アレルギー項目名5] " & Environment.NewLine
                strSQL += ", CASE WHEN MK6.アレルギー項目名 IS NULL THEN '' ELSE MK6.アレルギー項目名 END [アレルギー項目名6] " & Environment.NewLine
                strSQL += ", CASE WHEN MNGS.料理名 IS NULL THEN '' ELSE MNGS.料理名 END [主食朝] " & Environment.NewLine
                strSQL += ", CASE WHEN LNCS.料理名 IS NULL THEN '' ELSE LNCS.料理名 END [主食昼] " & Environment.NewLine
                strSQL += ", CASE WHEN DNRS.料理名 IS NULL THEN '' ELSE DNRS.料理名 END [主食夕] " & Environment.NewLine
                strSQL += ", JR.*  " & Environment.NewLine
                strSQL += "FROM M_個人情報 JJ " & Environment.NewLine
                strSQL += "LEFT JOIN " & Environment.NewLine
                strSQL += "( " & Environment.NewLine
                strSQL += "  SELECT A.* FROM T_個人履歴 A " & Environment.NewLine
                strSQL += "  INNER JOIN M_個人処理区分 ON M_個人処理区分.個人処理区分=A.個人処理区分 " & Environment.NewLine
                strSQL += "  INNER JOIN (" & Environment.NewLine
                strSQL += "    SELECT 施設番号, 個人コード " & Environment.NewLine
                strSQL += "         , SUBSTRING(変更日時,2,8)  [変更日] " & Environment.NewLine
                strSQL += "         , SUBSTRING(変更日時,10,1)  [時間区分] " & Environment.NewLine
                strSQL += "         , SUBSTRING(変更日時,11,1) [処理種別] " & Environment.NewLine
                strSQL += "         , SUBSTRING(変更日時,12,1) [入所者区分] " & Environment.NewLine
                strSQL += "    FROM ( " & Environment.NewLine
                strSQL += "      SELECT 施設番号, 個人コード " & Environment.NewLine
                ' MAX over the union chooses one key per person. A person found in both sets gets
                ' the "2" key, the latest row matching segment 1. A person found only in set 1
                ' gets their earliest row matching segment 3. The SUBSTRING positions start at 2
                ' to skip this set marker.
                strSQL += "           , MAX(変更日時) [変更日時] " & Environment.NewLine
                strSQL += "      FROM (" & Environment.NewLine
                strSQL += "            SELECT 施設番号, 個人コード, 変更日時 " & Environment.NewLine
                strSQL += "            FROM ( " & Environment.NewLine
                strSQL += "             SELECT 施設番号, 個人コード " & Environment.NewLine
                ' Set "2": for each person, the latest key among rows matching segment 1. The
                ' leading "2" outranks the "1" of the other set, and this key also carries 入所者区分
                ' as its twelfth character.
                strSQL += "             , MAX('2' + 変更日+CAST(時間区分 AS NVARCHAR(1))+CAST(処理種別 AS NVARCHAR(1))+CAST(入所者区分 AS NVARCHAR(1))) [変更日時] " & Environment.NewLine
                strSQL += "             FROM T_個人履歴 " & Environment.NewLine
                strSQL += "             INNER JOIN M_個人処理区分 ON T_個人履歴.個人処理区分=M_個人処理区分.個人処理区分 " & Environment.NewLine
                ' Segments 1 and 3 are placed into the text directly, not through Format. Each
                ' must be non-empty, because the WHERE keyword before it is fixed.
                strSQL += "             WHERE " & strWhere(1).Replace("M_個人情報.", "") & Environment.NewLine
                strSQL += "             GROUP BY 施設番号, 個人コード " & Environment.NewLine
                strSQL += "            ) WKR1 " & Environment.NewLine
                ' Optional segment 2 filters the grouped set-2 rows by 施設番号, 個人コード and 変更日時. An
                ' empty segment adds nothing.
                strSQL += If(strWhere(2).Length > 0, "             WHERE " & strWhere(2) & Environment.NewLine, "")
                strSQL += "            UNION ALL " & Environment.NewLine
                strSQL += "            SELECT 施設番号, 個人コード " & Environment.NewLine
                ' Set "1": for each person, the earliest key among rows matching segment 3. It
                ' wins only when set 2 has nothing for that person.
                strSQL += "           , MIN('1' + 変更日+CAST(時間区分 AS NVARCHAR(1))+CAST(処理種別 AS NVARCHAR(1))+CAST(入所者区分 AS NVARCHAR(1))) [変更日時] " & Environment.NewLine
                strSQL += "                FROM T_個人履歴 " & Environment.NewLine
                strSQL += "            INNER JOIN M_個人処理区分 ON T_個人履歴.個人処理区分=M_個人処理区分.個人処理区分 " & Environment.NewLine
                strSQL += "            WHERE " & strWhere(3).Replace("M_個人情報.", "") & Environment.NewLine
                strSQL += "            GROUP BY 施設番号, 個人コード " & Environment.NewLine
                strSQL += "            ) WKR " & Environment.NewLine
                ' Optional segment 4 filters the union before the final grouping.
                strSQL += If(strWhere(4).Length > 0, "             WHERE " & strWhere(4) & Environment.NewLine, "")
                strSQL += "      GROUP BY 施設番号, 個人コード " & Environment.NewLine
                strSQL += "      ) C " & Environment.NewLine
                strSQL += "  ) B  ON A.施設番号=B.施設番号 AND A.個人コード=B.個人コード " & Environment.NewLine
                strSQL += "      AND A.変更日=B.変更日 AND A.時間区分=B.時間区分 " & Environment.NewLine
                ' The join back does not use the 入所者区分 character of the key.
                strSQL += "      AND M_個人処理区分.処理種別=B.処理種別 " & Environment.NewLine
                strSQL += ") JR ON JJ.個人コード=JR.個人コード " & Environment.NewLine
                strSQL += "INNER JOIN M_個人処理区分 JS ON JS.個人処理区分 = JR.個人処理区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_入所者区分 N ON N.入所者区分 = JR.入所者区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_疾病 SP ON SP.疾病番号=JR.疾病番号 " & Environment.NewLine
                strSQL += "LEFT JOIN M_棟 T ON T.棟番号=JR.棟番号 AND T.部屋番号=0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_棟 H ON H.棟番号=JR.棟番号 AND H.部屋番号=JR.部屋番号" & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK1 ON MK1.アレルギー項目コード=JR.アレルギー項目コード1 AND MK1.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK2 ON MK2.アレルギー項目コード=JR.アレルギー項目コード2 AND MK2.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK3 ON MK3.アレルギー項目コード=JR.アレルギー項目コード3 AND MK3.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK4 ON MK4.アレルギー項目コード=JR.アレルギー項目コード4 AND MK4.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK5 ON MK5.アレルギー項目コード=JR.アレルギー項目コード5 AND MK5.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK6 ON MK6.アレルギー項目コード=JR.アレルギー項目コード6 AND MK6.アレルギー項目コード>0 " & Environment.NewLine
                strSQL += "LEFT JOIN M_食種 SS ON SS.食種区分 = JR.食種区分 " & Environment.NewLine
                strSQL += "LEFT JOIN M_調理形状 TK ON JR.調理形状番号=TK.調理形状番号 " & Environment.NewLine
                strSQL += "LEFT JOIN M_料理 MNGS " & Environment.NewLine
                strSQL += "  ON MNGS.調理形態大分類=JR.調理形態大分類朝 AND MNGS.調理形態小分類=JR.調理形態小分類朝 " & Environment.NewLine
                strSQL += " AND MNGS.食種区分=0 AND MNGS.代替番号=0 AND MNGS.料理番号=JR.料理番号朝 " & Environment.NewLine
                strSQL += "LEFT JOIN M_料理 LNCS " & Environment.NewLine
                strSQL += "  ON LNCS.調理形態大分類=JR.調理形態大分類昼 AND LNCS.調理形態小分類=JR.調理形態小分類昼 " & Environment.NewLine
                strSQL += " AND LNCS.食種区分=0 AND LNCS.代替番号=0 AND LNCS.料理番号=JR.料理番号昼 " & Environment.NewLine
                strSQL += "LEFT JOIN M_料理 DNRS " & Environment.NewLine
                strSQL += "  ON DNRS.調理形態大分類=JR.調理形態大分類夕 AND DNRS.調理形態小分類=JR.調理形態小分類夕 " & Environment.NewLine
                strSQL += " AND DNRS.食種区分=0 AND DNRS.代替番号=0 AND DNRS.料理番号=JR.料理番号夕 " & Environment.NewLine
                strSQL += "{0} " & Environment.NewLine
                strSQL += "ORDER BY JJ.施設番号, JJ.フリガナ, JR.棟番号, JR.部屋番号, JJ.個人コード " & Environment.NewLine
                ' Only {0} is resolved here; segments 1 to 4 are already in the text.
                strSQL = String.Format(strSQL, strTemp.Replace("M_個人情報.", "JJ.").Replace("M_個人履歴.", "JR.").Replace("M_個人処理区分.", "JS."))

        End Select

        ' An enum value that no Case matches returns the initial empty string.
        Return strSQL

    End Function

End Class
