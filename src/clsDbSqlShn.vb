''' <summary>
''' Builds SELECT statements for the food master (M_食品), its component table and the related
''' allergy, composite-food, supplier, origin, payment and composition tables, choosing the
''' statement by the data-kind enum value. Callers pass selection, condition and flag texts that may
''' hold several tab-separated segments; the method splits each one, and most kinds read only the
''' first segment. The first condition segment becomes a WHERE clause, which many kinds rewrite from
''' full table names to the aliases their statement uses before placing it in a String.Format
''' placeholder. Kinds with no matching Case return an empty string.
''' </summary>
Public Class clsDbSqlShn
    '*********************************************************************************
    '機能：ＳＱＬ文を組み立てる（商品）
    '
    '引数：emGyoumuKind   ：業務の種類
    '      prm_strSelect  ：取得属性（Ｃｏｍｍａ繋ぎ)
    '      prm_strWhere   ：条件属性（Ｃｏｍｍａ繋ぎ)
    '      prm_strTblNm   ：テーブル名（Ｃｏｍｍａ繋ぎ)
    '      prm_strFlg   　：汎用フラグ（Ｃｏｍｍａ繋ぎ)
    '
    '戻値：SQL文
    '
    '*********************************************************************************
    Public Function fncGetSqlString(ByVal emGyoumuKind As clsEnum.e_data_kind, _
                                    Optional ByVal prm_strSelect As String = "", _
                                    Optional ByVal prm_strWhere As String = "", _
                                    Optional ByVal prm_strTblNm As String = "", _
                                    Optional ByVal prm_strFlg As String = "") As String

        ' Stays empty when emGyoumuKind matches no Case below, so the caller then receives an
        ' empty string.
        Dim strSQL As String = ""

        'ADD 2014/04/23 -------------------------------------------------------------------------
        Dim w_strSelect() As String
        Dim w_strWhere() As String
        Dim w_strTblNm() As String
        Dim w_strFlg() As String
        ' Holds either the whole WHERE clause (keyword, first condition segment, trailing newline)
        ' or an empty string; each Case may rewrite table names in it before using it.
        Dim w_strSQLWhere As String = ""
        '----------------------------------------------------------------------------------------

        '各種パラメータ項目にデータが設定すると"\t"で区切る。(メインで"\t"で区切る)
        'ただし追加モードの場合は、データが無いのですべてパラメータは空、
        '変更・検索・削除モードの場合は、取得属性と条件属性(変更・削除モードの場合のみ)にデータあり。
        '本処理ではSELECT文用とWhere文用に2つのパラメータに分けるため"\t"で分割する。
        'ただし、メインで"\t"で区切られていない場合もありそのような場合は取得属性の時のみ対応で
        'ある。それ故に追加・検索モードの場合はSELECT文のみであり、それは取得属性である。
        'また、条件属性に"\t"で区切りが必ずくる。その"\t"以降の文字列がここまできた時点で
        'Whereであることが確定している(但し、Whereの無い場合は最後が"\t"で終る)。
        w_strSelect = prm_strSelect.Split(CChar(ControlChars.Tab))
        ' Split on an empty string yields a one-element array holding an empty string, so index 0
        ' is always valid; index 1 exists only when the caller's text contains a tab.
        w_strWhere = prm_strWhere.Split(CChar(ControlChars.Tab))
        w_strTblNm = prm_strTblNm.Split(CChar(ControlChars.Tab))
        w_strFlg = prm_strFlg.Split(CChar(ControlChars.Tab))

        '条件がある場合は"WHERE "を最後に加える。
        '条件が無い場合は""
        'ただし、条件属性が無い場合でも改行を入れておく。
        w_strSQLWhere = If(w_strWhere(0).Length > 0, "WHERE " & w_strWhere(0) & Environment.NewLine, "")
        Select Case emGyoumuKind
            Case clsEnum.e_data_kind.SH_SHOHIN

                'ADD 2014/04/23 -------------------------------------------------------------------------
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品成分", "MS")
                '----------------------------------------------------------------------------------------

                strSQL = "SELECT SH.*"
                ' Each CASE … IS NULL THEN '' turns a missing LEFT JOIN lookup row into an empty
                ' string, so these name columns never come back as NULL.
                strSQL += ", CASE WHEN SK.食品構成名 IS NULL THEN '' ELSE SK.食品構成名 END [食品構成名] "
                strSQL += ", CASE WHEN WB.週報分類名 IS NULL THEN '' ELSE WB.週報分類名 END [週報分類名] "
                strSQL += ", CASE WHEN SB.支払分類名 IS NULL THEN '' ELSE SB.支払分類名 END [支払分類名] "
                strSQL += "FROM M_食品 SH "
                ' {1} is filled with the first flag segment as the composition group code, so only
                ' composition names from that group are joined; {0} receives the WHERE clause.
                strSQL += "LEFT JOIN M_食品構成 SK ON SK.食品構成グループコード={1} AND SK.食品構成コード = SH.食品構成コード "
                strSQL += "LEFT JOIN M_週報分類 WB ON WB.食品構成コード = SH.食品構成コード "
                strSQL += "LEFT JOIN M_支払分類 SB ON SB.支払分類コード = SH.支払分類コード "
                strSQL += "{0} "
                strSQL += "ORDER BY SH.食品成分群, SH.食品成分コード"

                strSQL = String.Format(strSQL, w_strSQLWhere, w_strFlg(0))
            ' Lists every component row with its allergy rows; a component with no allergy rows
            ' still appears once with NULL allergy columns because both joins are LEFT JOINs.
            Case clsEnum.e_data_kind.SS_SEIBUN_ALL


                'ADD 2014/04/23 -------------------------------------------------------------------------
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品成分", "MS")
                '----------------------------------------------------------------------------------------

                strSQL = "SELECT MS.食品成分群 as 食品成分群, MS.食品成分コード as 食品成分コード, MS.週報用食品名 as 週報用食品名, " & Environment.NewLine
                strSQL += "MA.アレルギー項目コード, MA.アレルギー区分, MK.アレルギー項目名 " & Environment.NewLine
                strSQL += "FROM M_食品成分 as MS " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー食品 MA ON (MS.食品成分群 = MA.食品成分群) " & Environment.NewLine
                strSQL += " AND (MS.食品成分コード = MA.食品成分コード) " & Environment.NewLine
                strSQL += "LEFT JOIN M_アレルギー項目 MK ON (MA.アレルギー項目コード = mk.アレルギー項目コード) " & Environment.NewLine
                strSQL += " {0} "
                strSQL += "ORDER BY  MS.食品成分群 ASC, MS.食品成分コード ASC, MA.アレルギー項目コード ASC"
                strSQL = String.Format(strSQL, w_strSQLWhere)

            Case clsEnum.e_data_kind.MAX_SEIBUN_CD
                ' Finds the smallest code in the group whose successor is free, and counts such
                ' codes. Example: codes 1,2,3,5 give code+1 values 2,3,4,6; 4 and 6 are absent, so
                ' CNT=2 and 空番=4. A missing code 1 is not reported.
                strSQL = "SELECT count(*) as CNT, MIN(食品成分コード + 1) AS 空番 "
                strSQL += " FROM M_食品成分 "
                strSQL += "WHERE ((食品成分コード+ 1) NOT IN ( SELECT 食品成分コード FROM M_食品成分 WHERE 食品成分群={0} )) AND 食品成分群={0} "
                strSQL += "ORDER BY 空番 ASC"
                ' prm_strWhere is used whole, not split, as the group number and is substituted
                ' into both {0} positions.
                strSQL = String.Format(strSQL, prm_strWhere)

            Case clsEnum.e_data_kind.SH_SEIBUN
                'ADD 2014/04/23 -------------------------------------------------------------------------
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品", "SH")
                '----------------------------------------------------------------------------------------


                strSQL = "SELECT SH.* "
                ' The component-table flag is 0 when no component row joins or when the food's
                ' branch number is anything but '_'; otherwise the component row's flag is passed
                ' through.
                strSQL += ", CASE WHEN SS.成分表フラグ IS NULL OR SH.食品枝番 <> '_' THEN 0 ELSE SS.成分表フラグ END [成分表フラグ] " & Environment.NewLine
                strSQL += ", CASE WHEN SK.食品構成名 IS NULL THEN '' ELSE SK.食品構成名 END [食品構成名] " & Environment.NewLine
                strSQL += ", CASE WHEN WB.週報分類名 IS NULL THEN '' ELSE WB.週報分類名 END [週報分類名] " & Environment.NewLine
                strSQL += ", CASE WHEN SB.支払分類名 IS NULL THEN '' ELSE SB.支払分類名 END [支払分類名] " & Environment.NewLine
                'MOD START 2015/07/06 産地名ではなく、産地略称が欲しい
                strSQL += ", CASE WHEN ST.産地略称   IS NULL THEN '' ELSE ST.産地略称  END [産地略称] " & Environment.NewLine
                strSQL += ", CASE WHEN ST.産地名   IS NULL THEN '' ELSE ST.産地名  END [産地名] " & Environment.NewLine
                strSQL += ", CASE WHEN GY.業者略称  IS NULL THEN '' ELSE GY.業者略称  END [業者略称] " & Environment.NewLine
                strSQL += ", CASE WHEN GY.業者名    IS NULL THEN '' ELSE GY.業者名    END [業者名]" + Environment.NewLine
                'MOD E N D 2015/07/06
                strSQL += ", CASE WHEN EXISTS ( SELECT FS.食品群 "
                strSQL += "                     FROM M_複合食品 FS " & vbTab & vbTab & "  "
                strSQL += "                     WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番=FS.食品枝番)  "
                strSQL += "     THEN '1' ELSE '0' END [複合フラグ] " & Environment.NewLine '*** ADD 2014/04/23
                ' {1} receives the first selection segment, so extra columns placed here must
                ' begin with a comma to follow the CASE column above.
                strSQL += "{1} "
                strSQL += "FROM M_食品 SH " & Environment.NewLine
                strSQL += "LEFT JOIN M_食品成分 SS ON SS.食品成分群=SH.食品成分群 AND SS.食品成分コード=SH.食品成分コード AND SS.食品成分枝番=SH.食品成分枝番 " & Environment.NewLine
                strSQL += "LEFT JOIN M_産地     ST ON ST.産地コード=SH.産地コード " & Environment.NewLine
                strSQL += "LEFT JOIN M_業者     GY ON GY.業者コード=SH.発注業者コード " & Environment.NewLine
                strSQL += "LEFT JOIN M_週報分類 WB ON WB.週報分類コード = SH.週報分類コード " + Environment.NewLine
                strSQL += "LEFT JOIN M_支払分類 SB ON SB.支払分類コード = SH.支払分類コード " + Environment.NewLine
                strSQL += "LEFT JOIN M_食品構成 SK ON "
                'プルダウン化されているため、空の場合が考えられる為
                'インターフェース側でチェックし、IDがなければプルダウンは入っていない。
                If Not IsNothing(w_strFlg(0)) AndAlso w_strFlg(0).Length > 0 Then
                    strSQL += String.Format("SK.食品構成グループコード={0} ", w_strFlg(0))
                Else
                    'グループコードの値が取得できなかったら、構成なし
                    strSQL += "SK.食品構成グループコード=0 "
                End If
                strSQL += "AND SK.食品構成コード = SH.食品構成コード " & Environment.NewLine
                strSQL += " {0} " & Environment.NewLine
                strSQL += " ORDER BY SH.食品群, SH.食品コード, SH.食品枝番"
                ' {0} gets the WHERE clause (with M_食品 rewritten to SH) and {1} the extra
                ' selection columns.
                strSQL = String.Format(strSQL, w_strSQLWhere, w_strSelect(0))
            Case clsEnum.e_data_kind.MAX_HINCD

                ' Same gap search as the component-code kind, applied to 食品コード in M_食品 while
                ' filtering on the 食品成分群 column with prm_strWhere.
                strSQL = "SELECT count(*) as CNT, MIN(食品コード + 1) AS 空番 "
                strSQL += " FROM M_食品 "
                strSQL += "WHERE ((食品コード+ 1) NOT IN ( SELECT 食品コード FROM M_食品 WHERE 食品成分群={0} )) AND 食品成分群={0} "
                strSQL += "ORDER BY 空番 ASC"
                strSQL = String.Format(strSQL, prm_strWhere)

            Case clsEnum.e_data_kind.SEIBUN_HYO_SHOHIN
                'MOD START 2014/04/23
                'w_strSQLWhereの中に、発注業者で検索するObjectがあったら変えておく。
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品成分", "SS")
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品", "SH")
                strSQL = "SELECT SH.*  " & Environment.NewLine
                ' A NULL supplier code is returned as 0 under the name 業者コード, next to the original
                ' column carried by SH.*.
                strSQL += ", CASE WHEN SH.発注業者コード IS NULL THEN 0 ELSE SH.発注業者コード end as 業者コード " & Environment.NewLine
                strSQL += ", CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END  業者略称 " & Environment.NewLine
                strSQL += ", CASE WHEN S.産地略称 IS NULL THEN '' ELSE S.産地略称 END  産地略称 " & Environment.NewLine
                ' The allergy flag counts only allergy items whose 表示フラグ is 1; allergies with
                ' other display flags leave it '0'.
                strSQL += ", CASE WHEN EXISTS( "
                strSQL += "     SELECT AL.アレルギー項目コード FROM M_アレルギー食品 AL "
                strSQL += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSQL += "     WHERE SH.食品群 = AL.食品群 AND SH.食品コード = AL.食品コード AND SH.食品枝番 = AL.食品枝番) "
                strSQL += "  THEN '1' ELSE '0' END [アレルギーフラグ] "
                ' For composite foods the same check runs through each constituent food listed in
                ' M_複合食品, so a composite is flagged when any constituent has a displayed allergy.
                strSQL += ", CASE WHEN EXISTS( "
                strSQL += "     SELECT AL.アレルギー項目コード "
                strSQL += "     FROM M_複合食品 FS "
                strSQL += "     INNER JOIN M_アレルギー食品 AL ON AL.食品群=FS.構成食品群 AND AL.食品コード=FS.構成食品コード AND AL.食品枝番=FS.構成食品枝番  "
                strSQL += "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=AL.アレルギー項目コード AND AK.表示フラグ=1 "
                strSQL += "     WHERE SH.食品群 = FS.食品群 AND SH.食品コード = FS.食品コード AND SH.食品枝番 = FS.食品枝番) "
                strSQL += "  THEN '1' ELSE '0' END [複合食品アレルギーフラグ] "
                strSQL += "FROM M_食品 SH " & Environment.NewLine
                ' INNER JOIN drops foods that have no matching component row, unlike the LEFT
                ' JOINs that follow.
                strSQL += "INNER JOIN M_食品成分 SS ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番=SH.食品成分枝番 " & Environment.NewLine
                strSQL += "LEFT JOIN M_業者 G ON G.業者コード = SH.発注業者コード " & Environment.NewLine
                strSQL += "LEFT JOIN M_産地 S ON S.産地コード = SH.産地コード " & Environment.NewLine
                strSQL += "{0} "
                strSQL += "ORDER BY SH.食品群, SH.食品コード, SH.食品枝番"
                'MOD E N D 2014/04/23
                strSQL = String.Format(strSQL, w_strSQLWhere)
            Case clsEnum.e_data_kind.SS_SEIBUN
            Case clsEnum.e_data_kind.SS_SHOHIN
                ' The same replacement order as above keeps component-table references from being
                ' turned into SH.
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品成分", "SS")
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品", "SH")
                strSQL = "SELECT SH.食品群, SH.食品コード, SH.食品枝番 " & Environment.NewLine
                strSQL += "{0} "
                strSQL += "FROM M_食品 SH INNER JOIN M_食品成分 SS " & Environment.NewLine
                strSQL += "ON SS.食品成分群 = SH.食品成分群 AND SS.食品成分コード = SH.食品成分コード AND SS.食品成分枝番=SH.食品成分枝番 " & Environment.NewLine
                ' {0} takes extra selection columns (comma first) from the selection segment and
                ' {1} takes the rewritten WHERE clause.
                strSQL += "{1} "
                strSQL += "ORDER BY SH.食品群, SH.食品コード, SH.食品枝番"
                'MOD E N D 2014/04/23
                strSQL = String.Format(strSQL, w_strSelect(0), w_strSQLWhere)
            Case clsEnum.e_data_kind.SL_ALL

                'ADD 2014/04/23 -------------------------------------------------------------------------
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品", "SH")
                '----------------------------------------------------------------------------------------

                strSQL = "SELECT SH.食品群, SH.食品コード, SH.食品枝番, SH.呼び名 " + Environment.NewLine

                'ADD 2014/04/23 -------------------------------------------------------------------------

                '食品群、食品コード、食品枝番、呼び名、アレルギー項目、アレルギー区分、アレルギー項目名を取得。
                '改行を入れ見易くしてます。
                strSQL += ",CASE WHEN MA.アレルギー項目コード IS NULL THEN 0 ELSE MA.アレルギー項目コード END [アレルギー項目コード] " + Environment.NewLine
                strSQL += ",CASE WHEN MA.アレルギー区分 IS NULL THEN 0 ELSE MA.アレルギー区分 END [アレルギー区分] " + Environment.NewLine
                strSQL += ",CASE WHEN MK.アレルギー項目名 IS NULL THEN '' ELSE MK.アレルギー項目名 END [アレルギー項目名] " + Environment.NewLine

                strSQL += "FROM M_食品 SH " + Environment.NewLine

                strSQL += "LEFT JOIN M_アレルギー食品 MA ON (SH.食品群 = MA.食品群) " + Environment.NewLine
                strSQL += " AND (SH.食品コード = MA.食品コード) " + Environment.NewLine
                strSQL += " AND (SH.食品枝番 = MA.食品枝番) " + Environment.NewLine

                strSQL += "LEFT JOIN M_アレルギー項目 MK ON (MA.アレルギー項目コード = mk.アレルギー項目コード) " + Environment.NewLine
                strSQL += " {0} "

                'MOD START 2014/04/23 編集モードでの画面表示の時にアレルギー項目コードのASC順で表示する様にする為
                'アレルギー項目コードのASC順指定
                strSQL += "ORDER BY  SH.食品群, SH.食品コード, SH.食品枝番, MA.アレルギー項目コード ASC "
                'MOD E N D 2014/04/23

                strSQL = String.Format(strSQL, w_strSQLWhere)
                '----------------------------------------------------------------------------------------

            'ADD 2015/06/29
            '副食品成分項目用
            Case clsEnum.e_data_kind.FS_KOUSEI

                ' Lists composition-category names for one group, joined to T_食品構成 on code and
                ' group.
                strSQL = "SELECT MK.食品構成名称, MK.食品構成コード "
                strSQL += "FROM  M_食品構成分類 MK "
                strSQL += " LEFT JOIN T_食品構成 TK ON (MK.食品構成コード = TK.食品構成コード) "
                strSQL += " AND (MK.グループコード = TK.グループコード)"
                ' An empty selection segment falls back to group 1; otherwise the segment text is
                ' used as the group number.
                If w_strSelect(0).Length = 0 Then
                    strSQL += " WHERE (MK.グループコード = " + CStr(1) + ")"
                Else
                    strSQL += " WHERE (MK.グループコード =" + w_strSelect(0) + ")"
                End If
                strSQL += " {0} "

                ' Whether the clause is empty decides the branch, but the raw first condition
                ' segment is wrapped as "AND (…)", because a WHERE already exists above.
                strSQL = String.Format(strSQL, If(w_strSQLWhere.Length > 0, "AND (" & w_strWhere(0) & ")" & Environment.NewLine, ""))

            'ADD 2014/2/23
            '食品一覧最大表示用対応分
            Case clsEnum.e_data_kind.MAX_HYOJI
                ' Lists the keys and display name of every food matching the condition, in key
                ' order.
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品", "SH")
                strSQL = "SELECT SH.食品群, SH.食品コード, SH.食品枝番, SH.呼び名 "
                strSQL += "FROM M_食品 SH "
                strSQL += " {0} "
                strSQL += " ORDER BY SH.食品群, SH.食品コード, SH.食品枝番 "

                strSQL = String.Format(strSQL, w_strSQLWhere)

            '食品別構成分類表示用対応分
            Case clsEnum.e_data_kind.MAX_SW_KOUSEI
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品", "SH")
                ' STR pads numbers to a fixed width, so LTRIM removes the leading spaces; group 3,
                ' code 12 and branch '_' give "3-12-_".
                strSQL = "SELECT ltrim(str(SH.食品群)) + '-'  +ltrim(str(SH.食品コード)) + '-'  + SH.食品枝番 [検索用食品コード] "          '*** ADD 2014/04/23
                strSQL += ", SW.食品群, SW.食品コード, SW.食品枝番, SW.食品構成グループコード, SW.食品構成コード "
                strSQL += ", SK.食品構成名 "
                strSQL += ", SH.呼び名 "
                strSQL += "FROM M_食品構成割当 SW "
                ' Both INNER JOINs keep only assignments whose food and composition entry exist.
                strSQL += "INNER JOIN M_食品 SH ON SW.食品群 = SH.食品群 AND SW.食品コード = SH.食品コード AND SW.食品枝番=SH.食品枝番 " & Environment.NewLine
                strSQL += "INNER JOIN M_食品構成 SK ON SK.食品構成グループコード = SW.食品構成グループコード "
                strSQL += " AND SK.食品構成コード = SW.食品構成コード "
                strSQL += " {0} "
                strSQL += " ORDER BY SW.食品群, SW.食品コード, SW.食品枝番, SW.食品構成グループコード "

                strSQL = String.Format(strSQL, w_strSQLWhere)

            '食品別発注業者
            Case clsEnum.e_data_kind.MAX_SW_GYOUSHA
                'MOD START 2014/04/23
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品", "SH")
                ' Builds the same hyphenated search key as the composition-assignment query.
                strSQL = "SELECT ltrim(str(SH.食品群)) + '-'  +ltrim(str(SH.食品コード)) + '-'  + SH.食品枝番 [検索用食品コード] "          '*** ADD 2014/04/23
                strSQL += ", SW.食品群, SW.食品コード, SW.食品枝番, SW.発注グループ番号, SW.業者コード "
                strSQL += ", G.業者略称, G.業者名 " & Environment.NewLine
                strSQL += ", SH.呼び名 "
                strSQL += "FROM M_食品業者割当 SW "
                strSQL += "INNER JOIN M_食品 SH ON SW.食品群 = SH.食品群 AND SW.食品コード = SH.食品コード AND SW.食品枝番=SH.食品枝番 " & Environment.NewLine
                ' The join to 発注グループ設定 keeps only assignments whose order-group number exists
                ' there, and the join to M_業者 only those with a known supplier.
                strSQL += "INNER JOIN M_発注グループ設定 H ON SW.発注グループ番号 = H.発注グループ番号 " & Environment.NewLine
                strSQL += "INNER JOIN M_業者 G ON G.業者コード = SW.業者コード " & Environment.NewLine
                strSQL += " {0} "
                strSQL += " ORDER BY SW.食品群, SW.食品コード, SW.食品枝番, SW.発注グループ番号 "

                strSQL = String.Format(strSQL, w_strSQLWhere)
                'MOD E N D 2014/04/23

            Case clsEnum.e_data_kind.SH_SHOHIN_ALL
                ' Only M_食品 is rewritten, so the condition must reference the food table; the
                ' subquery alias A then carries its columns outward.
                w_strSQLWhere = w_strSQLWhere.Replace("M_食品", "SH")   '画面に出力する項目名に成分テーブルがあり被るので
                strSQL = "SELECT A.* "
                strSQL += ", CASE WHEN G.業者略称 IS NULL THEN '' ELSE G.業者略称 END [業者略称] " & Environment.NewLine
                strSQL += ", CASE WHEN S.産地略称 IS NULL THEN '' ELSE S.産地略称 END [産地略称] " & Environment.NewLine
                strSQL += "FROM (" & Environment.NewLine
                strSQL += "SELECT SH.*  " & Environment.NewLine
                ' A food with no matching assignment row gets 業者コード 0, and the outer LEFT JOIN to
                ' M_業者 then finds no supplier, giving an empty 業者略称.
                strSQL += ", CASE WHEN SW.食品群  IS NULL THEN 0 ELSE SW.業者コード END [業者コード] " & Environment.NewLine
                strSQL += "FROM M_食品 SH " & Environment.NewLine
                strSQL += "LEFT JOIN M_食品業者割当 SW ON SW.食品群 = SH.食品群 AND SW.食品コード = SH.食品コード AND SW.食品枝番=SH.食品枝番 " & Environment.NewLine
                ' {1} is the second condition segment, added to the assignment join; it limits
                ' which assignments match without removing foods. A condition text without a tab
                ' makes w_strWhere(1) raise IndexOutOfRangeException.
                strSQL += " AND {1} " & Environment.NewLine
                strSQL += " {0} ) A "
                strSQL += "LEFT JOIN M_産地 S ON S.産地コード = A.産地コード " & Environment.NewLine
                strSQL += "LEFT JOIN M_業者 G ON G.業者コード = A.業者コード " & Environment.NewLine
                strSQL += " ORDER BY A.食品群, A.食品コード, A.食品枝番 "

                strSQL = String.Format(strSQL, w_strSQLWhere, w_strWhere(1))
            Case clsEnum.e_data_kind.m_shnSeiMst3, clsEnum.e_data_kind.m_shnMst2
                '食品群内の件数と空き番号(Where:食品群の値) m_shnSeiMst3:成分 m_shnMst2:食品
                Dim strTbl As String = If(emGyoumuKind = clsEnum.e_data_kind.m_shnMst2, "M_食品", "M_食品成分")
                Dim strGun As String = If(emGyoumuKind = clsEnum.e_data_kind.m_shnMst2, "食品群", "食品成分群")
                Dim strCd As String = If(emGyoumuKind = clsEnum.e_data_kind.m_shnMst2, "食品コード", "食品成分コード")
                strSQL = "SELECT COUNT(A.{2}) AS cnt " & Environment.NewLine
                ' Returns the row count and a free code. If code 1 is absent, 空番 is 1; otherwise
                ' it is the smallest code whose successor is missing. Example: codes 1,2,4 leave 2
                ' and 4 without a successor, so 空番=3 and cnt=3.
                strSQL += ", CASE WHEN SUM(CASE WHEN A.{2} = 1 THEN 1 ELSE 0 END) = 0 THEN 1 " & Environment.NewLine
                strSQL += "  ELSE MIN(CASE WHEN B.{2} IS NULL THEN A.{2} + 1 END) END AS 空番 " & Environment.NewLine
                strSQL += "FROM {0} A LEFT JOIN {0} B ON B.{1} = A.{1} AND B.{2} = A.{2} + 1 " & Environment.NewLine
                strSQL += "WHERE A.{1} = {3} "
                ' Val reads the leading number of the first condition segment; empty or
                ' non-numeric text gives 0.
                strSQL = String.Format(strSQL, strTbl, strGun, strCd, Val(w_strWhere(0)))
            Case clsEnum.e_data_kind.m_shnMst1, clsEnum.e_data_kind.m_shnMst3, clsEnum.e_data_kind.m_shnMst5
                '食品(名称・成分・アレルギー有無付き) Select:栄養価項目(","始まり)
                strSQL = "SELECT M_食品.*, SE.食品名, SE.成分表フラグ, SE.小分類コード " & Environment.NewLine
                strSQL += ", CASE WHEN SB.週報分類名 IS NULL THEN '' ELSE SB.週報分類名 END [週報分類名] " & Environment.NewLine
                strSQL += ", CASE WHEN KS.食品構成名 IS NULL THEN '' ELSE KS.食品構成名 END [食品構成名] " & Environment.NewLine
                strSQL += ", CASE WHEN SC.産地名 IS NULL THEN '' ELSE SC.産地名 END [産地名] " & Environment.NewLine
                strSQL += ", CASE WHEN SC.産地略称 IS NULL THEN '' ELSE SC.産地略称 END [産地略称] " & Environment.NewLine
                strSQL += ", CASE WHEN SP.支払分類名 IS NULL THEN '' ELSE SP.支払分類名 END [支払分類名] " & Environment.NewLine
                strSQL += ", M_食品.発注業者コード [業者コード] " & Environment.NewLine
                strSQL += ", CASE WHEN GY.業者名 IS NULL THEN '' ELSE GY.業者名 END [業者名] " & Environment.NewLine
                strSQL += ", CASE WHEN GY.業者略称 IS NULL THEN '' ELSE GY.業者略称 END [業者略称] " & Environment.NewLine
                ' Each flag is 1 or 0: a direct allergy row, an allergy row of any constituent
                ' through M_複合食品, and the food's own presence in M_複合食品.
                strSQL += ", CASE WHEN EXISTS (SELECT * FROM M_アレルギー食品 AL WHERE AL.食品群 = M_食品.食品群 AND AL.食品コード = M_食品.食品コード AND AL.食品枝番 = M_食品.食品枝番) THEN 1 ELSE 0 END [アレルギーフラグ] " & Environment.NewLine
                strSQL += ", CASE WHEN EXISTS (SELECT * FROM M_複合食品 FK INNER JOIN M_アレルギー食品 AL ON AL.食品群 = FK.構成食品群 AND AL.食品コード = FK.構成食品コード AND AL.食品枝番 = FK.構成食品枝番 "
                strSQL += "WHERE FK.食品群 = M_食品.食品群 AND FK.食品コード = M_食品.食品コード AND FK.食品枝番 = M_食品.食品枝番) THEN 1 ELSE 0 END [複合食品アレルギーフラグ] " & Environment.NewLine
                strSQL += ", CASE WHEN EXISTS (SELECT * FROM M_複合食品 FK WHERE FK.食品群 = M_食品.食品群 AND FK.食品コード = M_食品.食品コード AND FK.食品枝番 = M_食品.食品枝番) THEN 1 ELSE 0 END [複合フラグ] " & Environment.NewLine
                ' The first selection segment is appended as is; it holds extra columns that must
                ' start with a comma.
                strSQL += w_strSelect(0) & Environment.NewLine
                strSQL += "FROM M_食品 " & Environment.NewLine
                strSQL += "LEFT JOIN M_食品成分 SE ON SE.食品成分群 = M_食品.食品成分群 AND SE.食品成分コード = M_食品.食品成分コード AND SE.食品成分枝番 = M_食品.食品成分枝番 " & Environment.NewLine
                strSQL += "LEFT JOIN M_週報分類 SB ON SB.週報分類コード = M_食品.週報分類コード " & Environment.NewLine
                ' Composition names always come from group 0 here.
                strSQL += "LEFT JOIN M_食品構成 KS ON KS.食品構成グループコード = 0 AND KS.食品構成コード = M_食品.食品構成コード " & Environment.NewLine
                strSQL += "LEFT JOIN M_産地 SC ON SC.産地コード = M_食品.産地コード " & Environment.NewLine
                strSQL += "LEFT JOIN M_支払分類 SP ON SP.支払分類コード = M_食品.支払分類コード " & Environment.NewLine
                strSQL += "LEFT JOIN M_業者 GY ON GY.業者コード = M_食品.発注業者コード " & Environment.NewLine
                ' The clause's trailing newline, or the newline ending the previous line when it
                ' is empty, separates it from ORDER BY.
                strSQL += w_strSQLWhere
                strSQL += "ORDER BY M_食品.食品群, M_食品.食品コード, M_食品.食品枝番 "
            Case clsEnum.e_data_kind.m_shnMst6
                '食品アレルギー(Where:M_食品の範囲 アレルギーのない食品はアレルギー項目コードがNULL)
                strSQL = "SELECT M_食品.食品群, M_食品.食品コード, M_食品.食品枝番, M_食品.呼び名, AL.アレルギー項目コード, AL.アレルギー区分 " & Environment.NewLine
                ' The LEFT JOIN gives foods without allergies a single row with NULL allergy
                ' columns.
                strSQL += "FROM M_食品 LEFT JOIN M_アレルギー食品 AL ON AL.食品群 = M_食品.食品群 AND AL.食品コード = M_食品.食品コード AND AL.食品枝番 = M_食品.食品枝番 " & Environment.NewLine
                strSQL += w_strSQLWhere & "ORDER BY M_食品.食品群, M_食品.食品コード, M_食品.食品枝番, AL.アレルギー項目コード "
            Case clsEnum.e_data_kind.m_shnMst8
                '食品構成割当SW(呼び名・食品構成名付き Where:M_食品の範囲とSW.の条件)
                strSQL = "SELECT SW.*, M_食品.呼び名, KS.食品構成名 FROM M_食品構成割当 SW " & Environment.NewLine
                ' INNER JOIN keeps only assignments whose food exists, while the LEFT JOIN keeps
                ' assignments whose composition name is missing.
                strSQL += "INNER JOIN M_食品 ON M_食品.食品群 = SW.食品群 AND M_食品.食品コード = SW.食品コード AND M_食品.食品枝番 = SW.食品枝番 " & Environment.NewLine
                strSQL += "LEFT JOIN M_食品構成 KS ON KS.食品構成グループコード = SW.食品構成グループコード AND KS.食品構成コード = SW.食品構成コード " & Environment.NewLine
                strSQL += w_strSQLWhere
                strSQL += "ORDER BY SW.食品群, SW.食品コード, SW.食品枝番, SW.食品構成グループコード "
            Case clsEnum.e_data_kind.m_shnMst9
                '食品業者割当SW(呼び名・業者略称付き Where:M_食品の範囲とSW.の条件)
                strSQL = "SELECT SW.*, M_食品.呼び名, GY.業者略称 FROM M_食品業者割当 SW " & Environment.NewLine
                ' Assignments with an unknown supplier still appear, with a NULL 業者略称.
                strSQL += "INNER JOIN M_食品 ON M_食品.食品群 = SW.食品群 AND M_食品.食品コード = SW.食品コード AND M_食品.食品枝番 = SW.食品枝番 " & Environment.NewLine
                strSQL += "LEFT JOIN M_業者 GY ON GY.業者コード = SW.業者コード " & Environment.NewLine
                strSQL += w_strSQLWhere
                strSQL += "ORDER BY SW.食品群, SW.食品コード, SW.食品枝番, SW.発注グループ番号 "
        End Select

        ' Returns the assembled statement, or the empty string set at the start.
        Return strSQL
    End Function
End Class
