Imports ComCalLib.clsEnum

Public Class clsDbSqlNm

    ''' <summary>
    ''' SQL文字列取得処理
    ''' </summary>
    ''' <param name="emGyoumuKind">業務区分</param>
    ''' <param name="prm_strSelect">SELECT句</param>
    ''' <param name="prm_strWhere">WHERE句</param>
    ''' <param name="prm_strTblNm">テーブル名称</param>
    ''' <returns>sql "Sql文字列"</returns>
    ''' <remarks>各画面で指定されたクエリを組み込む</remarks>
    Public Function fncGetSqlString(ByVal emGyoumuKind As e_data_kind, _
                                    Optional ByVal prm_strSelect As String = "", _
                                    Optional ByVal prm_strWhere As String = "", _
                                    Optional ByVal prm_strTblNm As String = "", _
                                    Optional ByVal prm_strFlg As String = "") As String
        Dim sql As String = ""
        Dim M具体系 As String = ""
        Dim strSel() As String          'SELECT句引数
        Dim strWhr() As String          'WHERE句引数
        Dim strTbl() As String          'テーブル名
        Dim strFlg() As String          'フラグ群
        Dim strWhrKariJoken As String = ""
        ' Each argument is split on tab characters, but only element 0 of the SELECT and WHERE
        ' arrays is read below. Splitting "" yields a one-element array holding "", so index 0
        ' exists for the default arguments, while a Nothing argument would throw here.
        strSel = prm_strSelect.Split(vbTab)
        strWhr = prm_strWhere.Split(vbTab)
        strTbl = prm_strTblNm.Split(vbTab)
        strFlg = prm_strFlg.Split(vbTab)
        ' dbMain is used by two cases: the facility list, for its number expression, and the
        ' order-group case, which runs a query through it and turns the rows into literal SELECTs.
        Dim dbMain As clsDbMain = New clsDbMain()
        ' The first WHERE element becomes a whole clause ending in a newline, or stays "" so the
        ' placeholder in each template disappears. For example, "施設番号 = 1" gives "WHERE 施設番号 = 1"
        ' plus a newline. Cases that add fixed conditions or table aliases rework this string
        ' before formatting.
        strWhrKariJoken = If(strWhr(0).Length > 0, _
                             "WHERE " + strWhr(0) + System.Environment.NewLine, "")
        ' Each case fills sql with one statement, and most of them return the key as KEY1 plus one
        ' name column.
        Select Case emGyoumuKind
            Case e_data_kind.m_shisetsu_sel, e_data_kind.n_sisetu     'M_施設テーブル名称取得用
                sql = _
                    "SELECT {0} AS KEY1, {2} +':'+ 施設名 AS 施設名 " + System.Environment.NewLine + _
                    "FROM M_施設 " + System.Environment.NewLine + _
                    "{1} " + _
                    "ORDER BY 施設番号" + System.Environment.NewLine
                ' The expression built here for 施設番号 fills {2} and is joined to 施設名 with ':'
                ' between them. The key column in {0} comes from the caller's first SELECT
                ' element, so this case needs that element to be non-empty to form a valid select
                ' list.
                M具体系 = dbMain.fncGetSqlStr("施設番号", 2)
                sql = String.Format(sql, strSel(0), strWhrKariJoken, M具体系)
            Case e_data_kind.m_konrei_sel, e_data_kind.n_eda     '献立枝番取得用
                ' STR(献立枝番,2) right-justifies the number in two characters, so branch 5 named X
                ' shows as " 5:X". A value too wide for the field is shown by STR as asterisks.
                sql = "SELECT 献立枝番 AS KEY1, STR(献立枝番,2) +':'+ 献立枝番名 AS 枝番名 " + System.Environment.NewLine + _
                      "FROM M_献立枝番 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 献立枝番 " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_konrei_genan_sel, e_data_kind.n_genkbn     '献立原案テーブル名称取得用
                sql = "SELECT 献立原案番号 AS KEY1, 献立原案名 " + System.Environment.NewLine + _
                      " FROM M_献立原案番号 " + System.Environment.NewLine + _
                      "{0} " + _
                      " ORDER BY 献立原案番号" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_shisetsu_syokushu_sel, e_data_kind.n_shokusyu    '予定献立 所外食の食種取得用
                ' With no caller condition, the clause starts as a bare "WHERE". Otherwise,
                ' references written as M_施設食種 become the alias A and the fixed condition is
                ' joined with AND. Example: "" gives "WHERE A.食種区分 > 0", while "M_施設食種.施設番号 = 3"
                ' gives "WHERE A.施設番号 = 3", a newline, and then "AND  A.食種区分 > 0".
                If (IsNothing(strWhrKariJoken) Or strWhrKariJoken.Length = 0) Then
                    strWhrKariJoken = strWhrKariJoken + "WHERE"
                Else
                    strWhrKariJoken = Replace(strWhrKariJoken, "M_施設食種", "A") + "AND "
                End If
                ' The 食種区分 > 0 filter is added in both branches, so categories of 0 or below never
                ' reach the list.
                strWhrKariJoken = strWhrKariJoken + " A.食種区分 > 0" + System.Environment.NewLine
                sql = _
                    "SELECT A.食種区分 AS KEY1, STR(A.食種区分,3) +':'+ B.食種名 AS 食種名 " + System.Environment.NewLine + _
                    "FROM M_施設食種 A INNER JOIN M_食種 B " + System.Environment.NewLine + _
                    "ON A.食種区分 = B.食種区分 " + System.Environment.NewLine + _
                    "{0} " + _
                    "ORDER BY A.表示順 " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_shisetsu_syokushu_cmb, e_data_kind.n_shokusyu_hatyu    '食種名コンボボックス用
                ' This is the same construction as the previous case, but caller references to
                ' M_施設 become the alias S and the fixed condition uses SS, matching the aliases of
                ' the innermost query. Replace swaps the text wherever it occurs in the condition.
                If (IsNothing(strWhrKariJoken) Or strWhrKariJoken.Length = 0) Then
                    strWhrKariJoken = strWhrKariJoken + "WHERE"
                Else
                    strWhrKariJoken = Replace(strWhrKariJoken, "M_施設", "S") + "AND "
                End If
                strWhrKariJoken = strWhrKariJoken + " SS.食種区分 > 0" + System.Environment.NewLine
                ' The innermost query builds a text sort key from the last three characters of
                ' '000'+表示順 and the last two of '000'+施設番号. For 表示順 5 and 施設番号 7 this gives '005'
                ' plus '07', which is '00507'. GROUP BY keeps each 食種区分's smallest key, so a
                ' category shared by several facilities appears once, placed by its lowest display
                ' order and then by facility number. A 表示順 of 1234 contributes only '234'.
                sql = _
                    "SELECT b.食種区分 AS KEY1, STR(b.食種区分,3) +':'+ c.食種名 AS [食種名] " + System.Environment.NewLine + _
                    " FROM ( " + System.Environment.NewLine + _
                    " SELECT 食種区分, MIN(ソート順) AS [ソート順] " + System.Environment.NewLine + _
                    " FROM ( " + System.Environment.NewLine + _
                    "  SELECT SUBSTRING('000'+CONVERT(NVARCHAR,SS.表示順),   LEN('000'+CONVERT(NVARCHAR,SS.表示順))   - 3 + 1, LEN('000'+CONVERT(NVARCHAR,SS.表示順))) " + System.Environment.NewLine + _
                    "        +SUBSTRING('000'+CONVERT(NVARCHAR,SS.施設番号), LEN('000'+CONVERT(NVARCHAR,SS.施設番号)) - 2 + 1, LEN('000'+CONVERT(NVARCHAR,SS.施設番号))) AS [ソート順] " + System.Environment.NewLine + _
                    " " + vbTab + "  , SS.食種区分  " + System.Environment.NewLine + _
                    "   FROM M_施設食種 SS " + System.Environment.NewLine + _
                    "  INNER JOIN M_施設 S " + System.Environment.NewLine + _
                    "     ON SS.施設番号 = S.施設番号 " + System.Environment.NewLine + _
                    "{0} " + _
                    " )a " + System.Environment.NewLine + _
                    " GROUP BY 食種区分 " + System.Environment.NewLine + _
                    " ) b " + System.Environment.NewLine + _
                    " INNER JOIN M_食種 c " + System.Environment.NewLine + _
                    "    ON b.食種区分 = c.食種区分 " + System.Environment.NewLine + _
                    " ORDER BY b.ソート順 " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_syokushu_sel, e_data_kind.n_shokusyu_mst    '食種表(集約設定)
                sql = "SELECT 食種区分 AS KEY1, STR(食種区分,3) +':'+ 食種名 AS 食種名 " + System.Environment.NewLine + _
                      "FROM M_食種 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 食種区分 " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_sisetsu_category_sel, e_data_kind.n_sisetukbn     '施設区分取得用
                sql = "SELECT 施設区分 AS KEY1, 施設区分名 " + System.Environment.NewLine + _
                      "FROM M_施設区分 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 施設区分" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_shisetsu_jikan_sel, e_data_kind.n_timekbn   '予定献立 所外食の時間区分取得用
                ' Callers write conditions against M_施設時間, and rewriting that name to A lets them
                ' work inside the join. The WHERE clause follows the ON clause, so it filters the
                ' joined rows.
                strWhrKariJoken = Replace(strWhrKariJoken, "M_施設時間", "A")
                sql = "SELECT B.時間区分 AS KEY1, B.時間区分名 " + System.Environment.NewLine + _
                      "FROM M_施設時間 A INNER JOIN M_時間区分 B " + System.Environment.NewLine + _
                      "ON A.時間区分 = B.時間区分 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY B.時間区分" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_gyousha_sel, e_data_kind.n_gyousha          'M_業者テーブル名称取得用
                sql = "SELECT 業者コード AS KEY1, STR(業者コード,3) +':'+ 業者名 AS 業者名 " + System.Environment.NewLine + _
                    "FROM M_業者 " + System.Environment.NewLine + _
                    "{0} " + _
                    "ORDER BY 業者コード " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_gyousha_mei_sel, e_data_kind.n_gyousha_rnm          'M_業者テーブル名称取得用(業者略称)
                sql = "SELECT 業者コード AS KEY1, STR(業者コード,3) +':'+ 業者略称 AS 業者名 " + System.Environment.NewLine + _
                    "FROM M_業者 " + System.Environment.NewLine + _
                    "{0} " + _
                    "ORDER BY 業者コード " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_syoubunrui_sel       'M_食品構成小分類テーブル名称取得用
                sql = "SELECT 小分類コード AS KEY1, 小分類名称 " + System.Environment.NewLine + _
                      "FROM M_食品構成小分類 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 小分類コード" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_syokuhin_kousei_sel, e_data_kind.n_shnksi  'M_食品構成テーブル名称取得用
                sql = "SELECT 食品構成コード AS KEY1, 食品構成名 " + System.Environment.NewLine + _
                      "FROM M_食品構成 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 食品構成コード" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.t_syokuhin_kousei_cmb     '食品構成設定の食品構成名称コンボボックス用

                ' Conditions on T_食品構成 become the alias A, so they restrict which subcategory
                ' codes from M_食品構成小分類 appear through the join.
                strWhrKariJoken = Replace(strWhrKariJoken, "T_食品構成", "A")
                sql = "SELECT B.小分類コード AS KEY1, B.小分類名称 " + System.Environment.NewLine + _
                      "FROM T_食品構成 A INNER JOIN M_食品構成小分類 B " + System.Environment.NewLine + _
                      "ON A.小分類コード = B.小分類コード " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY B.小分類コード " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)

            Case e_data_kind.m_syokuhin_seibun_sel  'M_食品成分テーブル名称取得用
                ' Both the key and the shown text are 週報用食品名, but rows are ordered by 食品成分群 and
                ' then code rather than by name.
                sql = "SELECT 週報用食品名 AS KEY1, 週報用食品名 " + System.Environment.NewLine + _
                      "FROM M_食品成分 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 食品成分群, 食品成分コード" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_sisand_sel, e_data_kind.n_Yobina           'M_食品テーブル名称取得用
                sql = "SELECT 呼び名 AS KEY1, 呼び名 " + System.Environment.NewLine + _
                      "FROM M_食品 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 食品群, 食品コード, 食品枝番" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_ko_tani_sel, e_data_kind.n_koduke_tani          'M_個付単位テーブル名称取得用
                sql = "SELECT 個付単位コード AS KEY1, 個付単位名 " + System.Environment.NewLine + _
                      " FROM M_個付単位 " + System.Environment.NewLine + _
                      "{0} " + _
                      " ORDER BY 個付単位コード ASC" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_gakunen_sel, e_data_kind.n_gakunen          'M_学年クラステーブル名称取得用
                sql = "SELECT 学年番号 AS KEY1, 学年名 " + System.Environment.NewLine + _
                      "FROM M_学年クラス " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 施設番号, 学年番号, クラス番号" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_syzm_sel, e_data_kind.n_sisetu_rnm             'M_施設テーブル名称取得用
                ' With STR width 2, facility 12 named X displays as "12:X", and facility 3
                ' displays as " 3:X".
                sql = "SELECT 施設番号 AS KEY1, STR(施設番号,2) +':'+ 施設略称 AS 施設略称 " + System.Environment.NewLine + _
                      "FROM M_施設 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 施設番号" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_chourikeitai_sel     'M_調理形態テーブル名称取得用
                sql = "SELECT 表示順 AS KEY1, 調理形態表示名 " + System.Environment.NewLine + _
                      "FROM M_調理形態 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 表示順" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.n_chourikeitai     '調理形態名称取得用(Select:KEY1項目 未指定時は調理形態名を表示)
                sql = "SELECT {0} AS KEY1, {1}, {2} " + System.Environment.NewLine + _
                      "FROM M_調理形態 " + System.Environment.NewLine + _
                      "{3} " + _
                      "ORDER BY 表示順" + System.Environment.NewLine
                ' With no first SELECT element, the key is 表示順 and the columns are 調理形態名 and then
                ' 調理形態表示名. With one, such as "調理形態小分類", the key is that column and the two name
                ' columns swap to 調理形態表示名 and then 調理形態名.
                sql = String.Format(sql, If(strSel(0).Length > 0, strSel(0), "表示順"), If(strSel(0).Length > 0, "調理形態表示名", "調理形態名"), _
                                    If(strSel(0).Length > 0, "調理形態名", "調理形態表示名"), strWhrKariJoken)
            Case e_data_kind.m_chourikeitai_Dsel, e_data_kind.n_chori_dai     'M_調理形態テーブル大分類のKEYと名称を取得
                sql = "SELECT 調理形態大分類 AS KEY1, 調理形態表示名 " + System.Environment.NewLine + _
                      "FROM M_調理形態 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 表示順" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_chourikeitai_Ssel, e_data_kind.n_chori_sho     'M_調理形態テーブル小分類のKEYと名称を取得
                sql = "SELECT 調理形態小分類 AS KEY1, 調理形態表示名 " + System.Environment.NewLine + _
                      "FROM M_調理形態 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 表示順" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_ryouritorokukubun_sel, e_data_kind.n_ryo_kbn 'M_料理区分テーブル名称取得用
                sql = "SELECT 料理区分 AS KEY1, 料理区分名 " + System.Environment.NewLine + _
                      " FROM M_料理区分 " + System.Environment.NewLine + _
                      "{0} " + _
                      " ORDER BY 料理区分 ASC" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_zairyou_sel, e_data_kind.n_zai_kbn          'M_材料テーブル名称取得用
                sql = "SELECT 材料区分 AS KEY1, 材料名 " + System.Environment.NewLine + _
                      " FROM M_材料 " + System.Environment.NewLine + _
                      "{0} " + _
                      " ORDER BY 材料区分 ASC" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_kogurishu_sel, e_data_kind.n_koduke_settei        'M_個付設定テーブル名称取得用
                sql = "SELECT 個付番号 AS KEY1, 個付表示名 " + System.Environment.NewLine + _
                      " FROM M_個付設定 " + System.Environment.NewLine + _
                      "{0} " + _
                      " ORDER BY 個付番号 ASC" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_ryouri_sel, e_data_kind.n_ryouri           'M_料理テーブル名称取得用
                sql = "SELECT 料理番号 AS KEY1, STR(料理番号,3) +':'+ 料理名 AS 料理名  " + System.Environment.NewLine + _
                      " FROM M_料理 " + System.Environment.NewLine + _
                      "{0} " + _
                      " ORDER BY 料理番号 ASC" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_ryouri_sel_ch, e_data_kind.n_ryouri2           'M_料理テーブル名称取得用
                ' This matches the previous case except for STR width 4, so dish 1234 shows as
                ' "1234:name". In a three-character field, STR would turn it into asterisks.
                sql = "SELECT 料理番号 AS KEY1, STR(料理番号,4) +':'+ 料理名 AS 料理名  " + System.Environment.NewLine + _
                      " FROM M_料理 " + System.Environment.NewLine + _
                      "{0} " + _
                      " ORDER BY 料理番号 ASC" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_shiharai_bunrui_sel, e_data_kind.n_siharaibun 'M_支払分類テーブル名称取得用
                sql = "SELECT 支払分類コード AS KEY1, 支払分類名 " + System.Environment.NewLine + _
                      "FROM M_支払分類 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 支払分類コード" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_shisetsu_sGrp_sel, e_data_kind.n_hatyu_grp_name 'グループ列の表示名称設定
                Dim dtData As DataTable
                ' Unlike the other cases, this one queries the database immediately and turns the
                ' rows into a statement of literal values. Rows arrive ordered by 発注グループ番号 and
                ' then 施設番号, so each group's facilities are adjacent, which the change test in the
                ' loop relies on.
                dtData = dbMain.fncGetQueryData("SELECT * FROM M_施設 ORDER BY 発注グループ番号, 施設番号", "", e_db_kind.main_db)
                Try
                    Dim intGrpNum As Integer = 0            'グループ番号
                    Dim strFclNames As String = ""          'グループに含まれる施設名称集
                    Dim arrGrps() As String = Nothing       '生成されたKEY1及び名称の配列
                    Dim intGrpsNum As Integer = 0           '生成されたKEY1及び名称の配列数
                    ' The loop walks the rows once, collecting facility abbreviations per group. A
                    ' group is stored only when the next group begins, so the last one is stored
                    ' after the loop. Example: rows (1,A), (1,B), (2,C) store group 1 with names
                    ' A,B when group 2 starts, then group 2 with C after the loop.
                    For i As Integer = 0 To dtData.Rows.Count - 1
                        If intGrpNum <> dtData.Rows(i)("発注グループ番号") Then
                            If strFclNames.Length > 0 Then
                                ' ReDim Preserve grows the array by one slot and keeps earlier
                                ' entries. Each entry joins the group number and its name text
                                ' with vbCr, so both travel in a single string.
                                ReDim Preserve arrGrps(intGrpsNum)
                                arrGrps(intGrpsNum) = intGrpNum.ToString + vbCr + strFclNames
                                intGrpsNum = intGrpsNum + 1
                            End If
                            intGrpNum = dtData.Rows(i)("発注グループ番号")
                            ' A new group's text starts with the pub_grp_items entry for that
                            ' number, then a full-width colon, then the first abbreviation passed
                            ' through dbMain.fncStzSql. Later rows of the same group append a
                            ' comma and the next abbreviation.
                            strFclNames = clsShard.pub_grp_items(intGrpNum) + "：" + dbMain.fncStzSql(dtData.Rows(i)("施設略称"))
                        Else
                            strFclNames = strFclNames + "," + dbMain.fncStzSql(dtData.Rows(i)("施設略称"))
                        End If
                    Next

                    ' This stores the group still open when the loop ends. With no rows at all, it
                    ' stores group 0 with empty names, so the statement is a single SELECT of KEY1
                    ' 0 and ''.
                    ReDim Preserve arrGrps(intGrpsNum)
                    arrGrps(intGrpsNum) = intGrpNum.ToString + vbCr + strFclNames
                    intGrpsNum = intGrpsNum + 1

                    '作成されたKEY1及び名称の配列からSQL文作成
                    For i As Integer = 0 To intGrpsNum - 1
                        If i > 0 Then
                            sql = sql + "UNION ALL " + System.Environment.NewLine
                        End If
                        ' Each entry is split back on vbCr into its number and name text and
                        ' becomes one literal SELECT. Entries after the first are preceded by
                        ' UNION ALL, so two groups give two SELECT lines with UNION ALL between
                        ' them, and the name text sits inside single quotes.
                        sql = sql + String.Format( _
                            "SELECT {0} AS KEY1, '{1}' AS 名称 ", _
                            arrGrps(i).Split(vbCr)(0), _
                            arrGrps(i).Split(vbCr)(1) _
                        ) + System.Environment.NewLine
                    Next

                Finally
                    ' The Finally block disposes the DataTable whether or not building the
                    ' statement throws.
                    If Not dtData Is Nothing Then
                        dtData.Dispose()
                    End If
                End Try

            Case e_data_kind.m_shokuhin_kousei_group_sel, e_data_kind.n_shnksi_grp    'M_食品構成グループテーブル名称取得
                sql = "SELECT 食品構成グループコード AS KEY1, STR(食品構成グループコード,3) + ':' + 食品構成グループ名 AS [食品構成グループ名] " + System.Environment.NewLine + _
                    "FROM M_食品構成グループ " + System.Environment.NewLine + _
                    "{0} " + _
                    "ORDER BY 食品構成グループコード" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)

            Case e_data_kind.m_shisetsu_syokushu_kubun_sel, e_data_kind.n_nyushosyakbn    'M_施設入所者区分コンボボックス名称取得用
                ' Conditions on M_施設入所者 become the alias A. STR(B.入所者区分,1) allows one character,
                ' so codes 0 to 9 show as "5:name", for example.
                strWhrKariJoken = Replace(strWhrKariJoken, "M_施設入所者", "A")
                sql = "SELECT B.入所者区分 AS KEY1, STR(B.入所者区分,1) + ':' + B.入所者区分名 [名称] " + System.Environment.NewLine + _
                      "FROM M_施設入所者 A INNER JOIN M_入所者区分 B " + System.Environment.NewLine + _
                      "ON A.入所者区分 = B.入所者区分 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY A.入所者区分 " + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_buil_syokushu_kubun_sel, e_data_kind.n_byoutou_byou    'M_棟コンボボックス名称取得用
                sql = "SELECT 棟番号 AS KEY1, STR(棟番号,2) + ':' + 名称 [名称]" + System.Environment.NewLine + _
                      "FROM M_棟 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 表示順" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)
            Case e_data_kind.m_room_syokushu_kubun_sel, e_data_kind.n_byoutou_heya    'M_部屋コンボボックス名称取得用
                sql = "SELECT 部屋番号 AS KEY1, STR(部屋番号,2) + ':' + 名称 [名称]  " + System.Environment.NewLine + _
                      "FROM M_棟 " + System.Environment.NewLine + _
                      "{0} " + _
                      "ORDER BY 表示順" + System.Environment.NewLine
                sql = String.Format(sql, strWhrKariJoken)

            Case e_data_kind.m_yotei_konrei_gennsann_kubun_sel, e_data_kind.n_base_kon_no   '献立原案テーブル名称取得用

                ' This case ignores the WHERE argument and has no placeholder. The inner GROUP BY
                ' reduces T_献立基本 to one row per 献立原案番号, which the outer query labels with STR
                ' width 2.
                sql = "SELECT 献立原案番号 AS KEY1, STR(献立原案番号,2) [名称] " + System.Environment.NewLine + _
                      "FROM ( SELECT 献立原案番号 FROM T_献立基本 GROUP BY 献立原案番号) A " + System.Environment.NewLine + _
                      "ORDER BY 献立原案番号 "
        End Select

        ' A kind matched by no case returns "".
        Return sql

    End Function

End Class
