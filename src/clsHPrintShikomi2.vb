''' <summary>
''' Produces the usage summary report in two stages: it builds a numbered work table, then lays the
''' data out per facility. subOvrMakeWkTbl copies implemented-menu rows from the W_使用量計算 work table
''' into W_使用量計算２. It numbers, through 集計用連番, the rows that share a dish and food but differ in
''' per-person grams or usage unit, then hands over to the base class before the table is dropped.
''' subOvrOutputData2 prints each facility across horizontal pages of up to six food types; page one
''' uses the Sheet2 layout with a total block and later pages use Sheet3's. subOvrDataCompSum,
''' through fncCompRyori22, folds comparison food types whose dish name matches into the first one
''' and adds their converted usage. The pro_intCol_* header columns and pro_strSheetNm are shared
''' state that must be set before each header is written.
''' </summary>
Public Class clsHPrintShikomi2
    Inherits clsHPrintShikomi2_3
    '========================================================================================
    'クラス  : clsHPrintShikomi2
    '概要    : 使用量集計表（栄養）２
    '========================================================================================

    Private Const pri_cSheetNm_P1 As String = "Sheet2"  'シート名(1ページ目)
    ''' <summary>
    ''' Every horizontal page after the first for a facility uses this layout, which has no total
    ''' block and so ends three columns earlier.
    ''' </summary>
    Private Const pri_cSheetNm_P2 As String = "Sheet3"  'シート名(2ページ目)

    ''' <summary>
    ''' Label printed in the meal-count row of block 1 on page one, above the three total columns.
    ''' </summary>
    Private Const pri_cTitle_Ttl As String = "合計"
    ''' <summary>
    ''' Width of the merged total label: with block 1's meal count at column 3, the label spans
    ''' columns 4 to 6, the same columns as the page-one totals.
    ''' </summary>
    Private Const pri_cCol_Num_Ttl As Integer = 3

    ''' <summary>
    ''' Ditto mark written over a food name in a comparison food type whose dish was folded into the
    ''' first food type, so the name itself shows only once.
    ''' </summary>
    Private Const pri_cMactch_Shn_Text As String = "〃"   '一致料理食品名置換文字

#Region "enum 一覧リスト作成列位置定義"
    Private Enum c_list22
        row_start_header = 3
        ''' <summary>
        ''' Row of the food-type names. Data rows start one below wkKsrCel (7), which is row 8.
        ''' </summary>
        row_start_m_header_sks = 6
        row_start_item = 8
    End Enum

    ''' <summary>
    ''' Page-one columns for block 1. Dish and food names share column 1 because the dish sits on
    ''' its own row above its foods, and each name is merged over three columns. Later blocks add 6
    ''' per block, and names add 3 more for the total block, so block 2 names sit at 10 to 12 and
    ''' its values at 13 to 15.
    ''' </summary>
    Private Enum c_list22_col_P1
        ryo_nm = 1
        shn_nm = 1
        ''' <summary>
        ''' The three total columns exist only on page one and are filled only for block 1 there.
        ''' </summary>
        shs1_kasyoku_ttl = 4
        shs1_tsiyou_ttl = 5
        shs1_tsiyou_tani_ttl = 6
        shs1_kasyoku = 7
        shs1_tsiyou = 8
        shs1_tsiyou_tani = 9
    End Enum

    ''' <summary>
    ''' Later-page columns: block n names start at 1 + 6(n-1) and its values at 4 + 6(n-1), so six
    ''' blocks end at column 36, the page-two col_max.
    ''' </summary>
    Private Enum c_list22_col_P2
        ryo_nm = 1
        shn_nm = 1
        shs1_kasyoku = 4
        shs1_tsiyou = 5
        shs1_tsiyou_tani = 6
    End Enum

    ''' <summary>
    ''' Header cell columns for page one. print_date and ouin sit three columns further right than
    ''' on later pages, matching the three-column total block. col_max 39 is where block 6 ends,
    ''' with names at 34 to 36 and values at 37 to 39.
    ''' </summary>
    Private Enum c_list22_header_col_P1
        title = 10
        shisetsu = 2
        kondate = 2
        koneda = 8
        print_date = 34
        ouin = 32
        ouin_offx = 2
        ouin_offy = 0
        col_max = 39
    End Enum

    Private Enum c_list22_header_col_P2
        title = 10
        shisetsu = 2
        kondate = 2
        koneda = 8
        print_date = 31
        ouin = 29
        ouin_offx = 5
        ouin_offy = 0
        col_max = 36
    End Enum

    Private Enum c_list22_m_header_col
        start_syokusyu = 1
        start_timekbn = 2
        start_syokusu = 3
        statr_ttl = 4
        start_kasyokuryou = 7
        start_tshiyouryou = 8
    End Enum

    ''' <summary>
    ''' Result codes of fncCompRyori22. The comparison looks only at the dish name, so it yields
    ''' AllMatch or NoMatchRyoNm, and subOvrDataCompSum acts only on AllMatch.
    ''' </summary>
    Private Enum e_RyouriComp22
        NoMatch = 0             '一致しない
        AllMatch = 1            '一致する
        NoMatchRyoNm = 2        '料理名が一致しない
        NoMatchShnCnt = 3       '料理の食品数が違う
        NoMatchShnNm = 4        '料理の食品名が一致しない
        NoMatchBunryo = 5       '食品の一人分量が一致しない
    End Enum

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first. The header columns and sheet are then set to the
        ' page-one layout so they hold usable values before any page is built; subOvrOutputData2
        ' resets them for each page.
        MyBase.New(prm_form)

        'ヘッダーパラメーター設定
        pro_intCol_title = c_list22_header_col_P1.title
        pro_intCol_shisetsu = c_list22_header_col_P1.shisetsu
        pro_intCol_kondate = c_list22_header_col_P1.kondate
        pro_intCol_koneda = c_list22_header_col_P1.koneda
        pro_intCol_print_date = c_list22_header_col_P1.print_date
        pro_intCol_ouin = c_list22_header_col_P1.ouin
        pro_intCol_ouin_offx = c_list22_header_col_P1.ouin_offx
        pro_intCol_ouin_offy = c_list22_header_col_P1.ouin_offy
        pro_intCol_max = c_list22_header_col_P1.col_max
        pro_strSheetNm = pri_cSheetNm_P1 'シート名(1ページ目)
    End Sub

#Region "作業テーブル作成"
    ''' <summary>
    ''' 作業テーブル作成
    ''' </summary>
    ''' <param name="prm_WkSumTblName"></param>
    ''' <param name="prm_hachu_grp_no"></param>
    ''' <param name="prm_term_from"></param>
    ''' <param name="prm_term_to"></param>
    ''' <param name="prm_kon_eda"></param>
    ''' <param name="prm_blnSum"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrMakeWkTbl(ByVal prm_WkSumTblName As String,
                        ByVal prm_hachu_grp_no As Integer,
                        ByVal prm_term_from As String,
                        ByVal prm_term_to As String,
                        ByVal prm_kon_eda As Integer,
                        ByVal prm_blnSum As Boolean)

        ' Builds W_使用量計算２ in three steps. It creates the table and fills it from W_使用量計算 for the
        ' order group, period and menu branch. It then numbers same dish-and-food rows whose
        ' per-person grams or unit differ. When the table holds more than one facility/branch
        ' pair, it renumbers matching dishes across them by dish name. Only after that is the base
        ' method called, while the table still exists. Statements are gathered in this array and
        ' each step runs them as one batch through fncDbExec.
        Dim sql() As String = Nothing       'SQL文
        ' The name is formed from pub_strWkPlace and a fixed name; the same prefix locates the
        ' W_使用量計算 source table in the queries below.
        Dim wkCstm_B As String = clsShard.pub_strWkPlace + "W_使用量計算２"    '作業テーブル名

        Try
            '=============================================
            '作業テーブル作成
            '=============================================
            Dim wk_index As Integer = -1        ' INDEX
            Dim strSQL_U As String = ""         'UPDATE SQL文
            Dim strSQL As String = ""
            Dim wh_bind As String = ""
            ' This counter is reused twice. In the first numbering pass it counts rows inside a
            ' dish-and-food group; in the second it holds the number looked up for a
            ' grams-and-unit key.
            Dim wk_grp_cmp_count As Integer = 0

            '今回レコード
            Dim wk_shisetsu_no As Integer = -1
            Dim iTime_kbn As Integer = -1
            Dim iSyokusyu As Integer = -1
            Dim iKoneda As Integer = -1
            Dim iKondate As String = ""
            Dim iRecipe_No As Integer = 0
            Dim iShn_cd_gun As Integer = 0
            Dim iShn_cd As Integer = 0
            Dim iShn_cd_eda As String = ""
            Dim wkDbKanzan_Now As Double = 0                '現在(今回)の一人分量g
            Dim wkTani_Now As Integer = 0                   '現在(今回)の単位

            '前レコード
            Dim w_shisetsu_no As Integer = -1
            ' These previous-row fields detect group changes. Their -1, 0 and empty starting
            ' values make the first row start a new group unless every one of its key fields
            ' equals them.
            Dim w_Time_kbn As Integer = -1
            Dim w_Syokusyu As Integer = -1
            Dim w_Koneda As Integer = -1
            Dim w_Kondate As String = ""
            Dim w_Recipe_No As Integer = 0
            Dim w_shn_cd_gun As Integer = 0
            Dim w_shn_cd As Integer = 0
            Dim w_shn_cd_eda As String = ""
            Dim wkDbKanzan_W As Double = 0
            Dim wkTani_W As Integer = 0

            '「集計用連番」：「料理と食品は同じで単位が使用量のみ異なるもの」の集計用連番加算に利用

            '(共通) WHERE区作成
            If prm_kon_eda >= 0 Then
                wh_bind = "= {0} "
            Else
                wh_bind = "> {0} "
            End If
            wh_bind = String.Format(wh_bind, prm_kon_eda)

            ' SQL分作成
            ' 説明：テンポラリーテーブルの存在チェック。存在する時は削除する 
            pro_clsCom.subDropWkTable(wkCstm_B)

            wk_index += 1
            ReDim Preserve sql(wk_index)
            ' The column order must match what the INSERT's SELECT returns, because the INSERT
            ' gives no column list: all W_使用量計算 columns first, then 集計用連番 and 調理形態表示順 last.
            sql(wk_index) = "CREATE TABLE [{0}]( "
            sql(wk_index) += vbTab & "[施設番号] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[時間区分] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[食種区分] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[献立枝番] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[献立日] [nvarchar](8) NOT NULL,"
            sql(wk_index) += vbTab & "[連番] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[調理形態大分類] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[調理形態小分類] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[料理番号] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[料理名] [nvarchar](50) NOT NULL,"
            sql(wk_index) += vbTab & "[食品群] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[食品コード] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[食品枝番] [nvarchar](1) NOT NULL,"
            sql(wk_index) += vbTab & "[一人分量単位] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[一人分量] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[一人分量g] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[使用量単位] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[合計使用量] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[合計使用量g] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[使用量g1] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[使用量g2] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[使用量g3] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[使用量g4] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[使用量g5] [money] NOT NULL,"
            sql(wk_index) += vbTab & "[人数1] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[人数2] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[人数3] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[人数4] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[人数5] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[個人主食料理番号] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[料理内表示番号] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[発注登録区分] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[献立料理番号] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[使用日] [nvarchar](8) NOT NULL,"
            sql(wk_index) += vbTab & "[使用時間区分] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[熱損耗フラグ] [bit] NOT NULL,"
            sql(wk_index) += vbTab & "[切り方コード] [smallint] NOT NULL,"
            ' 集計用連番 separates rows of one dish and food that differ only in grams or unit; it
            ' starts at 1 and the passes below raise it.
            sql(wk_index) += vbTab & "[集計用連番] [smallint] NOT NULL,"
            sql(wk_index) += vbTab & "[調理形態表示順] [smallint] NOT NULL"
            sql(wk_index) += ") "

            sql(wk_index) = String.Format(sql(wk_index), wkCstm_B)

            wk_index += 1
            ReDim Preserve sql(wk_index)
            ' The key lets the second numbering pass update exactly one row per statement by
            ' facility, time, food type, branch, date and 連番. A duplicate key in the source rows
            ' makes the INSERT fail.
            sql(wk_index) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
            sql(wk_index) += "PRIMARY KEY(施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番)"
            sql(wk_index) = String.Format(sql(wk_index), wkCstm_B)

            '処理実行
            pro_clsDb.fncDbExec(sql, "", Nothing, 1, 10)

            '================================================================================
            ' 作業テーブル[{0}]にデータ追加
            '================================================================================
            sql = Nothing
            wk_index = -1

            wk_index += 1
            ReDim Preserve sql(wk_index)
            'SQL文作成[PK含まず]
            sql(wk_index) = "INSERT INTO [{0}] " & System.Environment.NewLine
            ' Every copied row starts with number 1, so the first pass only needs statements for
            ' numbers 2 and up.
            sql(wk_index) += "SELECT UC.*, 1 [集計用連番]" & System.Environment.NewLine
            ' The display order comes from the cooking-style master row for the major class with
            ' minor class 0 and a non-empty name. Without such a row it is 9900 plus the major
            ' class, so class 3 gives 9903.
            sql(wk_index) += ", CASE WHEN CK.調理形態名 IS NULL THEN (9900 + UC.調理形態大分類) ELSE CK.表示順 END [調理形態表示順] " & System.Environment.NewLine
            sql(wk_index) += "FROM [{1}W_使用量計算] UC " & System.Environment.NewLine
            ' Only menus whose calendar row for time category 0 has 実施フラグ 1 are copied. The same
            ' join recurs in the numbering query, so both steps see the same menus.
            sql(wk_index) += "INNER JOIN T_献立カレンダー KC" & System.Environment.NewLine
            sql(wk_index) += " ON UC.施設番号 = KC.施設番号" & System.Environment.NewLine
            sql(wk_index) += " AND KC.時間区分=0" & System.Environment.NewLine
            sql(wk_index) += " AND UC.食種区分 = KC.食種区分" & System.Environment.NewLine
            sql(wk_index) += " AND UC.献立枝番 = KC.献立枝番" & System.Environment.NewLine
            sql(wk_index) += " AND UC.献立日 = KC.献立日" & System.Environment.NewLine
            sql(wk_index) += " AND KC.実施フラグ = 1" & System.Environment.NewLine '実施フラグ=1:実施 0:未実施
            sql(wk_index) += "LEFT JOIN M_調理形態 CK" & System.Environment.NewLine
            sql(wk_index) += " ON UC.調理形態大分類 = CK.調理形態大分類" & System.Environment.NewLine
            sql(wk_index) += " AND CK.調理形態小分類 = 0" & System.Environment.NewLine
            sql(wk_index) += " AND CK.調理形態名 <> '' " & System.Environment.NewLine
            ' Facilities come from the M_施設 rows with the given order group number, so one call
            ' covers every facility in the group.
            sql(wk_index) += "WHERE UC.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={2}) " & System.Environment.NewLine
            ' This step filters by 使用日; the numbering query below filters by 献立日.
            sql(wk_index) += "AND UC.使用日 BETWEEN '{3}' AND '{4}' " & System.Environment.NewLine
            sql(wk_index) += "AND UC.献立枝番 {5} " & System.Environment.NewLine
            sql(wk_index) = String.Format(sql(wk_index), wkCstm_B, clsShard.pub_strWkPlace, prm_hachu_grp_no, prm_term_from, prm_term_to, wh_bind)

            '処理実行
            If Not IsNothing(sql) Then
                pro_clsDb.fncDbExec(sql, "", Nothing, 1, 10)
            End If

            sql = Nothing
            wk_index = -1
            '================================================================================
            ' テンポラリーテーブルにデータ追加 End
            '================================================================================

            '================================================================================
            ' 集計用連番作成
            '================================================================================
            '料理名, 単位, 料理内表示番号の順で取得
            strSQL = "SELECT UC.施設番号, UC.使用時間区分 [時間区分], UC.食種区分, UC.献立枝番, UC.使用日 [献立日], MIN(UC.連番) [連番], UC.料理番号, MIN(UC.料理内表示番号) [料理内表示番号]" & System.Environment.NewLine
            strSQL += ", UC.食品群, UC.食品コード, UC.食品枝番, UC.一人分量g, UC.使用量単位 " & System.Environment.NewLine
            strSQL += "FROM [{0}W_使用量計算]" & " UC" & System.Environment.NewLine
            ' Joining the new work table limits the rows to those that were actually copied into
            ' it.
            strSQL += "INNER JOIN [{1}] MS" & System.Environment.NewLine
            strSQL += "ON UC.施設番号 = MS.施設番号 AND UC.時間区分=MS.時間区分 AND UC.献立枝番 = MS.献立枝番 " & System.Environment.NewLine
            strSQL += "AND UC.献立日 = MS.献立日 AND UC.料理番号 = MS.料理番号 " & System.Environment.NewLine
            strSQL += "AND UC.食品群 = MS.食品群 AND UC.食品コード = MS.食品コード AND UC.食品枝番 = MS.食品枝番" & System.Environment.NewLine
            strSQL += "INNER JOIN T_献立カレンダー KC" & System.Environment.NewLine
            strSQL += " ON UC.施設番号 = KC.施設番号" & System.Environment.NewLine
            strSQL += " AND KC.時間区分=0" & System.Environment.NewLine
            strSQL += " AND UC.食種区分 = KC.食種区分" & System.Environment.NewLine
            strSQL += " AND UC.献立枝番 = KC.献立枝番" & System.Environment.NewLine
            strSQL += " AND UC.献立日 = KC.献立日" & System.Environment.NewLine
            strSQL += " AND KC.実施フラグ = 1" & System.Environment.NewLine '実施フラグ=1:実施 0:未実施
            ' The facility, period and branch filters are formatted from the same parameters as
            ' the INSERT.
            strSQL += "WHERE UC.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={2}) " & System.Environment.NewLine
            strSQL += "AND UC.献立日 BETWEEN '{3}' AND '{4}' " & System.Environment.NewLine
            strSQL += "AND UC.献立枝番 {5} " & System.Environment.NewLine
            strSQL += "GROUP BY UC.施設番号, UC.使用時間区分, UC.食種区分, UC.献立枝番, UC.使用日, UC.料理番号, UC.食品群, UC.食品コード, UC.食品枝番, UC.一人分量g, UC.使用量単位 "
            ' Sorting by dish and food before 料理内表示番号 keeps every grams-and-unit variant of one
            ' dish and food next to each other, which the counting loop depends on.
            strSQL += "ORDER BY UC.施設番号, UC.使用時間区分, UC.食種区分, UC.献立枝番, UC.使用日, UC.食品群, UC.食品コード, UC.食品枝番, UC.料理番号, 料理内表示番号"

            strSQL = String.Format(strSQL, clsShard.pub_strWkPlace, wkCstm_B, prm_hachu_grp_no, prm_term_from, prm_term_to, wh_bind)

            Dim dt As System.Data.DataTable = pro_clsDb.fncGetQueryData(strSQL)

            Try
                ' Walks the sorted rows, counting within each run of equal facility, time, food
                ' type, branch, date, dish and food. For a run of 10 g unit 1, 15 g unit 1 and 10
                ' g unit 2, the counter reads 1, 2, 3; the first row keeps its stored 1 and the
                ' others get UPDATEs setting 2 and 3.
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim row As System.Data.DataRow = dt.Rows(i)

                    wk_shisetsu_no = row("施設番号")
                    iTime_kbn = row("時間区分")
                    iSyokusyu = row("食種区分")
                    iKoneda = row("献立枝番")
                    iKondate = row("献立日")

                    iRecipe_No = row("料理番号")

                    iShn_cd_gun = row("食品群")
                    iShn_cd = row("食品コード")
                    iShn_cd_eda = row("食品枝番")

                    wkDbKanzan_Now = row("一人分量g")
                    wkTani_Now = row("使用量単位")

                    '前レコードと料理・食品が一致しなければ連番を初期化
                    If w_shisetsu_no <> wk_shisetsu_no OrElse
                       w_Time_kbn <> iTime_kbn OrElse
                       w_Syokusyu <> iSyokusyu OrElse
                       w_Koneda <> iKoneda OrElse
                       w_Kondate <> iKondate OrElse
                       w_Recipe_No <> iRecipe_No OrElse
                       w_shn_cd_gun <> iShn_cd_gun OrElse
                       w_shn_cd <> iShn_cd OrElse
                       w_shn_cd_eda <> iShn_cd_eda Then
                        ' Grams and unit are not part of this test, so each new grams-and-unit
                        ' variant of the same dish and food continues the count instead of
                        ' restarting it.
                        wk_grp_cmp_count = 0
                    End If

                    wk_grp_cmp_count += 1

                    If wk_grp_cmp_count > 1 Then
                        wk_index += 1
                        ReDim Preserve sql(wk_index)
                        ' The UPDATE also matches on grams and unit, so the number goes to every
                        ' work-table row of that variant, whatever its 連番.
                        strSQL_U = "UPDATE [{0}] " & System.Environment.NewLine
                        strSQL_U += "SET 集計用連番 = {1} " & System.Environment.NewLine
                        strSQL_U += "WHERE 施設番号 = '{2}' " & System.Environment.NewLine
                        strSQL_U += "AND 使用時間区分 = {3} " & System.Environment.NewLine
                        strSQL_U += "AND 食種区分 = {4} " & System.Environment.NewLine
                        strSQL_U += "AND 献立枝番 = {5} " & System.Environment.NewLine
                        strSQL_U += "AND 使用日 = '{6}' " & System.Environment.NewLine
                        strSQL_U += "AND 料理番号 = {7} " & System.Environment.NewLine
                        strSQL_U += "AND 食品群 = {8} " & System.Environment.NewLine
                        strSQL_U += "AND 食品コード = {9} " & System.Environment.NewLine
                        strSQL_U += "AND 食品枝番 = '{10}' " & System.Environment.NewLine
                        strSQL_U += "AND 一人分量g = '{11}' " & System.Environment.NewLine
                        strSQL_U += "AND 使用量単位 = '{12}' " & System.Environment.NewLine
                        sql(wk_index) = String.Format(strSQL_U, wkCstm_B, wk_grp_cmp_count, wk_shisetsu_no, iTime_kbn, iSyokusyu, iKoneda, iKondate, iRecipe_No,
                                                      iShn_cd_gun, iShn_cd, iShn_cd_eda, wkDbKanzan_Now, wkTani_Now)
                    End If

                    w_shisetsu_no = wk_shisetsu_no
                    w_Time_kbn = iTime_kbn
                    w_Syokusyu = iSyokusyu
                    w_Koneda = iKoneda
                    w_Kondate = iKondate
                    w_Recipe_No = iRecipe_No
                    w_shn_cd_gun = iShn_cd_gun
                    w_shn_cd = iShn_cd
                    w_shn_cd_eda = iShn_cd_eda

                    wkDbKanzan_W = row("一人分量g")
                    wkTani_W = row("使用量単位")

                Next
            Finally
                ' The DataTable is disposed even when building a statement throws.
                If IsNothing(dt) = False Then
                    dt.Dispose()
                End If
            End Try

            ' All updates of this pass run together after reading. When there are no variants, sql
            ' is still Nothing and nothing runs.
            If Not IsNothing(sql) Then
                pro_clsDb.fncDbExec(sql, "", Nothing, 1, 10)
            End If

            '================================================================================
            ' データ分割による同一料理の集計
            '================================================================================

            ' データ取得(料理･食品名, 単位が複数あるレシピを抽出)
            strSQL = String.Format("SELECT DISTINCT 施設番号, 献立枝番 FROM [{0}] ", wkCstm_B)
            Dim wkDt As System.Data.DataTable = pro_clsDb.fncGetQueryData(strSQL)

            Try
                If wkDt.Rows.Count > 1 Then
                    ' Maps a grams-and-unit key to its number within the current dish-and-food
                    ' group; the map is cleared at each group change.
                    Dim wkBunryoDic As New System.Collections.Hashtable
                    Dim wkBunryoKey As String = ""
                    sql = Nothing
                    wk_index = -1
                    wk_grp_cmp_count = 1

                    ' Selects every work-table row whose group of date, time, food type, display
                    ' order, dish name and food has more than one grams-and-unit variant. The
                    ' inner query yields one row per variant and HAVING counts those rows. Groups
                    ' are joined on dish name rather than dish number and span facilities and
                    ' branches, so equal dishes from different facilities share one numbering.
                    strSQL = "select b.* FROM [{0}] b" & System.Environment.NewLine
                    strSQL += "inner join (" & System.Environment.NewLine
                    strSQL += "  SELECT 献立日, 時間区分, 食種区分, 調理形態表示順, 料理名, 食品群, 食品コード, 食品枝番 " & System.Environment.NewLine
                    strSQL += "  FROM (" & System.Environment.NewLine
                    strSQL += "	  SELECT UC.献立日, UC.時間区分, UC.食種区分" & System.Environment.NewLine
                    strSQL += "	  , CASE WHEN CK.調理形態名 IS NULL THEN (9900 + UC.調理形態大分類) ELSE CK.表示順 END [調理形態表示順]" & System.Environment.NewLine
                    strSQL += "	  , UC.料理名, UC.食品群, UC.食品コード, UC.食品枝番, UC.一人分量g, UC.使用量単位 " & System.Environment.NewLine
                    strSQL += "	  FROM [{0}] UC" & System.Environment.NewLine
                    strSQL += "	  LEFT JOIN M_調理形態 CK " & System.Environment.NewLine
                    strSQL += "	  ON  UC.調理形態大分類 = CK.調理形態大分類 " & System.Environment.NewLine
                    strSQL += "	  AND CK.調理形態小分類 = 0 " & System.Environment.NewLine
                    strSQL += "	  AND CK.調理形態名 <> '' " & System.Environment.NewLine
                    strSQL += "	  GROUP BY UC.献立日, UC.時間区分, UC.食種区分" & System.Environment.NewLine
                    strSQL += "	  , CASE WHEN CK.調理形態名 IS NULL THEN (9900 + UC.調理形態大分類) ELSE CK.表示順 END" & System.Environment.NewLine
                    strSQL += "	  , UC.料理名, UC.食品群, UC.食品コード, UC.食品枝番, UC.一人分量g, UC.使用量単位 " & System.Environment.NewLine
                    strSQL += "  ) a" & System.Environment.NewLine
                    strSQL += "  GROUP BY 献立日, 時間区分, 食種区分, 調理形態表示順, 料理名, 食品群, 食品コード, 食品枝番 " & System.Environment.NewLine
                    strSQL += "  HAVING COUNT(使用量単位) > 1" & System.Environment.NewLine
                    strSQL += "  ) c" & System.Environment.NewLine
                    strSQL += "on b.献立日=c.献立日 and b.時間区分=c.時間区分 and b.食種区分=c.食種区分 and b.調理形態表示順=c.調理形態表示順 and b.料理名=c.料理名" & System.Environment.NewLine
                    strSQL += "and b.食品群=c.食品群 and b.食品コード=c.食品コード and b.食品枝番=c.食品枝番 " & System.Environment.NewLine
                    ' Sorting by the group fields first keeps each group contiguous. Facility,
                    ' branch and 料理内表示番号 then decide which variant is met first and so is numbered
                    ' 1.
                    strSQL += "ORDER BY b.献立日, b.時間区分, b.食種区分, b.調理形態表示順, b.料理名, b.食品群, b.食品コード, b.食品枝番, b.施設番号, b.献立枝番, b.料理内表示番号  " & System.Environment.NewLine
                    strSQL = String.Format(strSQL, wkCstm_B)

                    ' Holds only the rows of groups with several variants; all other rows keep the
                    ' numbers from the first pass.
                    Dim wkDt2 As System.Data.DataTable = pro_clsDb.fncGetQueryData(strSQL)

                    Try
                        ' wkDt2・・・料理名, 単位が複数ある一覧データ
                        '料理毎に集計するために食品群・食品コード、枝番に一致するレコードをカウントしていく
                        Dim wkHitori As Decimal
                        If wkDt2.Rows.Count > 0 Then
                            '集計する食品の一人分量と単位をキーにする
                            wkHitori = Decimal.Parse(wkDt2.Rows(0)("一人分量g"))
                            wkBunryoKey = wkHitori.ToString("0000.00") & wkDt2.Rows(0)("使用量単位").ToString
                            wkBunryoDic(wkBunryoKey) = 1
                        End If

                        For i As Integer = 0 To wkDt2.Rows.Count - 1

                            Dim wkRow As System.Data.DataRow = wkDt2.Rows(i)

                            ' The empty Then keeps the map while consecutive rows stay in the same
                            ' group. Any differing field starts a new group with an empty map.
                            If i > 0 AndAlso wkDt2.Rows(i - 1)("献立日") = wkRow("献立日") AndAlso
                               wkDt2.Rows(i - 1)("時間区分") = wkRow("時間区分") AndAlso
                               wkDt2.Rows(i - 1)("食種区分") = wkRow("食種区分") AndAlso
                               wkDt2.Rows(i - 1)("調理形態表示順") = wkRow("調理形態表示順") AndAlso
                               wkDt2.Rows(i - 1)("料理名") = wkRow("料理名") AndAlso
                               wkDt2.Rows(i - 1)("食品群") = wkRow("食品群") AndAlso
                               wkDt2.Rows(i - 1)("食品コード") = wkRow("食品コード") AndAlso
                               wkDt2.Rows(i - 1)("食品枝番") = wkRow("食品枝番") Then
                            Else
                                '1レコード前の献立日付, 時間区分...と現レコード値が1項目でも違っていたらカウント初期化
                                wk_grp_cmp_count = 0
                                wkBunryoDic.Clear()
                            End If

                            ' Grams are formatted with four integer digits and two decimals, and
                            ' the unit is appended, so 12.5 g with unit 2 gives the key 0012.502.
                            wkHitori = Decimal.Parse(wkRow("一人分量g"))
                            'キー=1人分量g + 単位の文字列で登録されていれば集計用連番に割り当てる連番を登録する
                            wkBunryoKey = wkHitori.ToString("0000.00") & wkRow("使用量単位").ToString
                            If Not wkBunryoDic.ContainsKey(wkBunryoKey) Then
                                ' A new key gets the next number after those already seen in this
                                ' group, so keys met in the order A, B, A are numbered 1, 2, 1.
                                wk_grp_cmp_count = wkBunryoDic.Count + 1
                                wkBunryoDic(wkBunryoKey) = wk_grp_cmp_count
                            Else
                                ' A key seen before reuses its number, so equal grams and unit in
                                ' different facilities or branches get the same number.
                                wk_grp_cmp_count = wkBunryoDic(wkBunryoKey)
                            End If

                            '料理名が同じで単位が違う同一レシピのみ対象
                            If wk_grp_cmp_count >= 1 Then
                                ' Every row is written, including those numbered 1, so a number
                                ' set by the earlier pass is replaced.
                                wk_index += 1
                                ReDim Preserve sql(wk_index)
                                ' Updates a single row by its primary key. It uses the stored 時間区分
                                ' and 献立日 columns rather than the use time and use date that the
                                ' first pass matched on.
                                strSQL_U = "UPDATE [{0}] " & System.Environment.NewLine
                                strSQL_U += "SET 集計用連番 = {1} " & System.Environment.NewLine
                                strSQL_U += "WHERE 施設番号 = {2} " & System.Environment.NewLine
                                strSQL_U += "AND 時間区分 = {3} " & System.Environment.NewLine
                                strSQL_U += "AND 食種区分 = {4} " & System.Environment.NewLine
                                strSQL_U += "AND 献立枝番 = {5} " & System.Environment.NewLine
                                strSQL_U += "AND 献立日 = '{6}' " & System.Environment.NewLine
                                strSQL_U += "AND 連番 = {7} " & System.Environment.NewLine
                                sql(wk_index) = String.Format(strSQL_U, wkCstm_B, wk_grp_cmp_count, wkRow("施設番号"), wkRow("時間区分"), wkRow("食種区分"),
                                                              wkRow("献立枝番"), wkRow("献立日"), wkRow("連番"))

                            End If
                        Next

                    Finally

                        If IsNothing(wkDt2) = False Then
                            wkDt2.Dispose()
                        End If
                    End Try

                    ' All second-pass updates run in one batch, after wkDt2 has been disposed.
                    If Not IsNothing(sql) Then
                        pro_clsDb.fncDbExec(sql, "", Nothing, 1, 10)
                    End If
                End If
            Finally
                If IsNothing(wkDt) = False Then
                    wkDt.Dispose()
                End If

            End Try

            ' The base class continues with the numbered table while it still exists; the Finally
            ' drops it afterwards, on success or error.
            MyBase.subOvrMakeWkTbl(prm_WkSumTblName, prm_hachu_grp_no, prm_term_from, prm_term_to, prm_kon_eda, prm_blnSum)
        Catch ex As clsShard.ThrowException
            '呼び出し元メソッドをエラーメッセージに追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' A ThrowException that already carries a call path is rethrown with this class and
            ' method appended, so the path grows outward from the point of failure.
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped once in a ThrowException that keeps the original as
            ' its inner exception, so callers need to catch only that type.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                               System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                               System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            '作業テーブルを削除
            pro_clsCom.subDropWkTable(wkCstm_B)
        End Try

    End Sub
#End Region

    '------------------------------------------------------------------------------------
    ' FUNCTION NAME   : subOvrOutputData2
    '
    ' FUNCTION        : データ出力
    '------------------------------------------------------------------------------------
    ' PARAMETER 
    '    Input    :
    '    Output   :
    '------------------------------------------------------------------------------------
    ' FUNCTION VALUE  : なし
    '------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrOutputData2(ByVal prm_strOutput As strOutPut)
        '------------------------------------------------------------------------------------
        Try
            ' Prints each facility of prm_strOutput, from index 1 up, as one or more horizontal
            ' pages of up to six food-type blocks. Within a page, time categories 1 to 7 are
            ' visited in order. A time that has rows gets a header row with its name, meal counts
            ' and column labels, followed by each dish with its foods. Blocks of one dish are
            ' printed side by side on the same rows. Each dish takes its full reserved height, so
            ' the blocks stay aligned.
            Dim wkEdaKnma As Integer = 0
            Dim wkRowRyouri As Integer = 0          '料理出力開始行
            Dim wkRow As Integer = 0                '時間区分の行数
            Dim wkRow_m As Integer = 0              '出力行
            Dim wkCol As Integer = 0                '出力列
            Dim wkMaxRowCnt As Integer = 0          '料理の最大行数
            Dim wkIntKasyokuRyou As Integer = 0
            Dim wkinti As Integer = 0
            Dim wkashokuryou As Integer = 0
            Dim wkKasyokuRyou As String = ""
            Dim wkShiyouryou As String = ""
            Dim wkKasyokuRyouTtl As String = ""
            Dim wkFlgRyouriPrint As Boolean = False
            Dim wkPageMax As Integer = 0            '帳票横方向ページ数
            Dim wkSkCnt As Integer = 0
            Dim wkPageCnt As Integer = 0            '出力ページ数
            Dim wkKsrCel As Integer = 7
            Dim wkEdaFull As Integer = 0
            Dim wkSkCnt_max As Integer = 0
            Dim wkStr As String = ""

            Dim wkCol_Ryo As Integer = 0
            Dim wkCol_Shn As Integer = 0
            Dim wkCol_Kasyoku_ttl As Integer = 0
            Dim wkCol_Tsiyou_ttl As Integer = 0
            Dim wkCol_Shiyouryou_ttl As Integer = 0
            Dim wkCol_Kasyoku As Integer = 0
            Dim wkCol_Tsiyou As Integer = 0
            Dim wkCol_Shiyouryou As Integer = 0

            ' This is the text actually printed as the meal count; it is blanked when
            ' fncGetSisetuKijunSsu returns e_kijun_shokusuu.ryouri.
            Dim kasyokuryou As String = CStr(0)
            Dim wkAlrgn As String
            Dim iTime_kbn As Integer

            ' 施設毎のデータを出力
            For strDataCnt As Integer = 1 To UBound(prm_strOutput.strOutPutData)

                '帳票横方向ページ数取得
                wkSkCnt_max = pro_srtKonSyokushu(strDataCnt).intShokushuCnt
                ' Takes the ceiling of food types over six. 14 food types give 14 \ 6 = 2 plus 1
                ' for the remainder, so 3 pages; 12 give exactly 2; with none, the facility gets
                ' no page.
                wkPageMax = wkSkCnt_max \ 6 + If(wkSkCnt_max Mod 6 > 0, 1, 0)

                For intLoopCnt As Integer = 0 To wkPageMax - 1
                    ' Page one takes the layout with the total block. The header fields must be
                    ' set before subOvrHeadItemSet writes the header.
                    If intLoopCnt = 0 Then

                        pro_strSheetNm = pri_cSheetNm_P1 'シート名(1ページ目)
                        'ヘッダーパラメーター設定
                        pro_intCol_title = c_list22_header_col_P1.title
                        pro_intCol_shisetsu = c_list22_header_col_P1.shisetsu
                        pro_intCol_kondate = c_list22_header_col_P1.kondate
                        pro_intCol_koneda = c_list22_header_col_P1.koneda
                        pro_intCol_print_date = c_list22_header_col_P1.print_date
                        pro_intCol_ouin = c_list22_header_col_P1.ouin
                        pro_intCol_ouin_offx = c_list22_header_col_P1.ouin_offx
                        pro_intCol_ouin_offy = c_list22_header_col_P1.ouin_offy
                        pro_intCol_max = c_list22_header_col_P1.col_max

                        ' The dish and food columns for this page are picked here and used by the
                        ' dish loop below.
                        wkCol_Ryo = CInt(c_list22_col_P1.ryo_nm)
                        wkCol_Shn = CInt(c_list22_col_P1.shn_nm)

                        wkCol_Kasyoku_ttl = CInt(c_list22_col_P1.shs1_kasyoku_ttl)
                        wkCol_Tsiyou_ttl = CInt(c_list22_col_P1.shs1_tsiyou_ttl)
                        wkCol_Shiyouryou_ttl = CInt(c_list22_col_P1.shs1_tsiyou_tani_ttl)

                        wkCol_Kasyoku = CInt(c_list22_col_P1.shs1_kasyoku)
                        wkCol_Tsiyou = CInt(c_list22_col_P1.shs1_tsiyou)
                        wkCol_Shiyouryou = CInt(c_list22_col_P1.shs1_tsiyou_tani)

                    Else
                        ' Later pages leave the total columns at their page-one values; those
                        ' values are read only when intLoopCnt is 0.
                        pro_strSheetNm = pri_cSheetNm_P2 'シート名(2ページ目)
                        'ヘッダーパラメーター設定
                        pro_intCol_title = c_list22_header_col_P2.title
                        pro_intCol_shisetsu = c_list22_header_col_P2.shisetsu
                        pro_intCol_kondate = c_list22_header_col_P2.kondate
                        pro_intCol_koneda = c_list22_header_col_P2.koneda
                        pro_intCol_print_date = c_list22_header_col_P2.print_date
                        pro_intCol_ouin = c_list22_header_col_P2.ouin
                        pro_intCol_ouin_offx = c_list22_header_col_P2.ouin_offx
                        pro_intCol_ouin_offy = c_list22_header_col_P2.ouin_offy
                        pro_intCol_max = c_list22_header_col_P2.col_max

                        wkCol_Ryo = CInt(c_list22_col_P2.ryo_nm)
                        wkCol_Shn = CInt(c_list22_col_P2.shn_nm)

                        wkCol_Kasyoku = CInt(c_list22_col_P2.shs1_kasyoku)
                        wkCol_Tsiyou = CInt(c_list22_col_P2.shs1_tsiyou)
                        wkCol_Shiyouryou = CInt(c_list22_col_P2.shs1_tsiyou_tani)
                    End If

                    'ページヘッダー設定
                    Call subOvrHeadItemSet()

                    ' データセット
                    wkPageCnt += 1

                    ' wkPageCnt counts across all facilities, so every page except the very first
                    ' calls subNewPage.
                    If wkPageCnt > 1 Then subNewPage("Sheet1")

                    Call subPageFormat(prm_strOutput.strOutPutData(strDataCnt).intOutRow)
                    ' Index offset of this page's first food type: the second page (intLoopCnt 1)
                    ' starts at food type 7.
                    wkSkCnt = 6 * intLoopCnt

                    ' Full pages hold six blocks and the last page holds the rest, so 14 food
                    ' types give 6, 6 and 2, and 12 give 6 and 6.
                    If intLoopCnt < wkPageMax - 1 Then
                        wkEdaFull = 6
                    Else
                        wkEdaFull = wkSkCnt_max - wkSkCnt
                    End If

                    wkEdaKnma = 0

                    ' The menu date goes to row 5 at the page's kondate column.
                    Call subDataItemSet(pro_intCol_kondate, 5, prm_strOutput.strOutPutData(strDataCnt).strKonDate)

                    For iSyusLoop As Integer = 1 To wkEdaFull
                        ' The food-type name column is 1 + 6(n-1), plus 3 on page one for blocks
                        ' after the first to skip the total columns. Block 2 therefore sits at
                        ' column 10 on page one and at column 7 on later pages.
                        wkCol = (1 + (6 * (iSyusLoop - 1)))
                        If intLoopCnt = 0 And iSyusLoop > 1 Then
                            wkCol = wkCol + 3
                        End If
                        Call subDataItemSet((wkCol), c_list22.row_start_m_header_sks, prm_strOutput.strOutPutData(strDataCnt).strSyokusyuNm((iSyusLoop + wkSkCnt)))
                    Next

                    ' Rows are advanced before each write, so starting at 7 puts the first time
                    ' header on row 8.
                    wkRow_m = wkKsrCel

                    iTime_kbn = 1

                    Do
                        ' wkRow only decides whether this time category has any rows; its total is
                        ' not used for positioning.
                        wkRow = 0

                        For iRecipeLoop As Integer = 1 To pro_ChouriDispMax
                            ' The key is the normal date, time and slot, such as "<date>-2-3" for
                            ' time 2 slot 3; pro_TimeRyoMax under that key bounds the dish loop
                            ' for the slot.
                            wkStr = String.Format("{0}-{1}-{2}", prm_strOutput.strOutPutData(strDataCnt).strKonDateNormal, iTime_kbn, iRecipeLoop)

                            For iRyoLoop As Integer = 1 To CInt(pro_TimeRyoMax(wkStr))
                                ' Adds the reserved row height of each dish in each slot of this
                                ' time.
                                wkRow = wkRow + (prm_strOutput.strOutPutData(strDataCnt).strTimeInfo(iTime_kbn, iRecipeLoop).intMaxRowCnt(iRyoLoop))
                            Next
                        Next

                        ' A time category with no rows gets neither a header nor dish rows.
                        If wkRow > 0 Then
                            wkRow_m += 1

                            For intTimeRyoLoop As Integer = 1 To pro_ChouriDispMax
                                ' The time name comes from the first slot that has one and is
                                ' written at column 2.
                                If prm_strOutput.strOutPutData(strDataCnt).strTimeInfo(iTime_kbn, intTimeRyoLoop).strTimeNm <> "" Then
                                    Call subDataItemSet(2, wkRow_m, prm_strOutput.strOutPutData(strDataCnt).strTimeInfo(iTime_kbn, intTimeRyoLoop).strTimeNm)
                                    Exit For
                                End If
                            Next

                            '食数
                            For iSyusLoop As Integer = 1 To wkEdaFull
                                ' The meal count sits in the third name column of each block:
                                ' column 3 for block 1 on page one, 12 for its block 2, and 9 for
                                ' block 2 on later pages.
                                wkCol = 3 + (6 * (iSyusLoop - 1))
                                If intLoopCnt = 0 And iSyusLoop > 1 Then
                                    wkCol = wkCol + 3
                                End If

                                wkIntKasyokuRyou = 0

                                ' Exit For leaves only the dish loop. Each slot therefore
                                ' contributes its first non-zero count, and a later slot's count
                                ' replaces an earlier one; with none, the count prints as 0食.
                                For jLoop As Integer = 1 To pro_ChouriDispMax
                                    wkStr = String.Format("{0}-{1}-{2}", prm_strOutput.strOutPutData(strDataCnt).strKonDateNormal, iTime_kbn, jLoop)
                                    For ksLoop As Integer = 1 To CInt(pro_TimeRyoMax(wkStr))
                                        ' Food types are indexed from wkSkCnt on, so block 1 of
                                        ' the second page reads food type 7.
                                        If prm_strOutput.strOutPutData(strDataCnt).strTimeInfo(iTime_kbn, jLoop).strRyouri(ksLoop).intSyokusu(iSyusLoop + wkSkCnt) > 0 Then
                                            wkIntKasyokuRyou = prm_strOutput.strOutPutData(strDataCnt).strTimeInfo(iTime_kbn, jLoop).strRyouri(ksLoop).intSyokusu(iSyusLoop + wkSkCnt)
                                            Exit For
                                        End If
                                    Next
                                Next

                                wkKasyokuRyou = wkIntKasyokuRyou.ToString + "食"

                                kasyokuryou = wkKasyokuRyou

                                ' Only the printed text is blanked. The usage checks below test
                                ' wkKasyokuRyou, which still holds the 食 text.
                                If pro_clsCom.fncGetSisetuKijunSsu(pro_srtCdtn.srtShisetsu.intNo, 1, "") = clsEnum.e_kijun_shokusuu.ryouri Then kasyokuryou = ""

                                Call subDataItemSet((wkCol), wkRow_m, kasyokuryou)
                                Call subCellAlignHzn((wkCol), wkRow_m, (wkCol), wkRow_m, clsEnum.e_alm_hzn.right)

                                ' On page one, block 1 also gets the merged 合計 label after its
                                ' count: count at 3, the label over 4 to 6, then the column labels
                                ' at 7 and at 8 to 9.
                                If intLoopCnt = 0 And iSyusLoop = 1 Then
                                    wkCol += 1
                                    Call subDataItemSet((wkCol), wkRow_m, pri_cTitle_Ttl)
                                    Call subCellAlignHzn((wkCol), wkRow_m, (wkCol), wkRow_m, clsEnum.e_alm_hzn.center)
                                    ' The label spans pri_cCol_Num_Ttl columns, and wkCol then
                                    ' moves to the last of them.
                                    Call subMergeCells((wkCol), wkRow_m, (wkCol + pri_cCol_Num_Ttl - 1), wkRow_m)
                                    wkCol += pri_cCol_Num_Ttl - 1
                                End If
                                wkCol += 1

                                ' Column labels: pro_cMH_Kasyokuryou sits over the per-person
                                ' column and pro_cMH_Shiyouryou is merged over the usage and unit
                                ' columns, for example at 4 and at 5 to 6 on later pages.
                                Call subDataItemSet((wkCol), wkRow_m, pro_cMH_Kasyokuryou)
                                Call subSetColumnFit(wkCol, wkRow_m)
                                wkCol += 1
                                Call subDataItemSet((wkCol), wkRow_m, pro_cMH_Shiyouryou)
                                Call subCellAlignHzn((wkCol), wkRow_m, (wkCol), wkRow_m, clsEnum.e_alm_hzn.center)
                                Call subMergeCells((wkCol), wkRow_m, (wkCol + 1), wkRow_m)
                            Next

                            ' The header row's font, height and bottom border span columns 1 to
                            ' pro_intCol_max, which differs by page layout.
                            Call subSetFont(1, wkRow_m, pro_intCol_max, wkRow_m, "", 11)
                            Call subSetRowHeight(wkRow_m, 15)
                            Call subSetLineBottom(1, pro_intCol_max, wkRow_m, AdvanceSoftware.VBReport7.BorderStyle.Thin, AdvanceSoftware.VBReport7.xlColor.Black, False)

                            '料理・食品の出力
                            For iRecipeLoop As Integer = 1 To pro_ChouriDispMax
                                wkStr = String.Format("{0}-{1}-{2}", prm_strOutput.strOutPutData(strDataCnt).strKonDateNormal, iTime_kbn, iRecipeLoop)

                                With prm_strOutput.strOutPutData(strDataCnt).strTimeInfo(iTime_kbn, iRecipeLoop)

                                    For intRyouriRow As Integer = 1 To CInt(pro_TimeRyoMax(wkStr))
                                        ' This flag is reset per dish. The first food type that
                                        ' has the dish opens its rows, and the rest reuse them.
                                        wkFlgRyouriPrint = False

                                        '食種数分
                                        For intSksCount As Integer = 1 To wkEdaFull
                                            ' Row height reserved for this dish in every block,
                                            ' counting the dish line and its food lines.
                                            wkMaxRowCnt = .intMaxRowCnt(intRyouriRow)

                                            With .strRyouri(intRyouriRow).strSyokusyu(intSksCount + wkSkCnt)

                                                ' Food types that do not have this dish print
                                                ' nothing for it.
                                                If .blnExist Then

                                                    '一行
                                                    For crenb As Integer = 1 To UBound(.strShn)

                                                        '料理の１行目
                                                        If crenb = 1 Then
                                                            ' The first food type that prints takes a fresh row
                                                            ' and remembers it. Later food types jump back to
                                                            ' that row, so their blocks line up beside the
                                                            ' first.
                                                            If wkFlgRyouriPrint = False Then
                                                                wkRow_m += 1
                                                                wkRowRyouri = wkRow_m
                                                                wkFlgRyouriPrint = True
                                                            Else
                                                                wkRow_m = wkRowRyouri
                                                            End If

                                                            wkCol = wkCol_Ryo + (6 * (intSksCount - 1))
                                                            If intLoopCnt = 0 And intSksCount > 1 Then
                                                                wkCol = wkCol + 3
                                                            End If
                                                            ' The dish name is merged over three columns, and
                                                            ' subSetColumnFit follows each merged name.
                                                            Call subDataItemSet(wkCol, wkRow_m, .strRyouriNm)

                                                            Call subMergeCells(wkCol, wkRow_m, (wkCol + 3 - 1), wkRow_m)
                                                            Call subSetColumnFit(wkCol, wkRow_m)

                                                            ' The dish's total meal count goes only to block 1
                                                            ' of page one, at column 4.
                                                            If intLoopCnt = 0 And intSksCount = 1 Then
                                                                wkCol = wkCol_Kasyoku_ttl + (6 * (intSksCount - 1))
                                                                wkashokuryou = .intSyokusuTtl
                                                                wkKasyokuRyouTtl = wkashokuryou.ToString + "食"
                                                                Call subDataItemSet(wkCol, wkRow_m, wkKasyokuRyouTtl)
                                                                Call subCellAlignHzn(wkCol, wkRow_m, wkCol, wkRow_m, clsEnum.e_alm_hzn.right)
                                                            End If

                                                            wkCol = wkCol_Kasyoku + (6 * (intSksCount - 1))

                                                            ' Each block's own meal count sits at its per-person
                                                            ' column, which is column 7 for block 1 of page one.
                                                            wkinti = .intSyokusu
                                                            wkShiyouryou = wkinti.ToString + "食"

                                                            Call subDataItemSet(wkCol, wkRow_m, wkShiyouryou)
                                                            Call subCellAlignHzn(wkCol, wkRow_m, wkCol, wkRow_m, clsEnum.e_alm_hzn.right)

                                                        End If
                                                        ' Each food prints on the row below the previous
                                                        ' one, so with the dish at row R its foods fill R+1
                                                        ' onward.
                                                        wkRow_m += 1

                                                        With .strShn(crenb)

                                                            If .strSyokuhinNm <> "" Then

                                                                ' A full-width space keeps plain names aligned with
                                                                ' marked ones. The allergy mark replaces it when the
                                                                ' option is on and the food is flagged; foods folded
                                                                ' by subOvrDataCompSum have the flag cleared.
                                                                wkAlrgn = "　"

                                                                If pro_srtCdtn.blnAlrMark And .blnAlrFlg Then wkAlrgn = clsShard.pub_strAryMark
                                                                wkCol = wkCol_Shn + (6 * (intSksCount - 1))
                                                                If intLoopCnt = 0 And intSksCount > 1 Then
                                                                    wkCol = wkCol + 3
                                                                End If
                                                                Call subDataItemSet(wkCol, wkRow_m, wkAlrgn + .strSyokuhinNm)
                                                                Call subMergeCells(wkCol, wkRow_m, (wkCol + 3 - 1), wkRow_m)
                                                                Call subSetColumnFit(wkCol, wkRow_m)
                                                            End If

                                                            ' Per-food totals are also printed only in block 1
                                                            ' of page one: per-person total, usage total and
                                                            ' unit at columns 4 to 6.
                                                            If intLoopCnt = 0 And intSksCount = 1 Then
                                                                wkCol = wkCol_Kasyoku_ttl + (6 * (intSksCount - 1))
                                                                Call subDataItemSet(wkCol, wkRow_m, .dblHitoriBunTtl)

                                                                If wkKasyokuRyou <> "" Then
                                                                    wkCol = wkCol_Tsiyou_ttl + (6 * (intSksCount - 1))
                                                                    ' The usage is converted from Decimal to Double
                                                                    ' before it is written.
                                                                    Call subDataItemSet(wkCol, wkRow_m, Convert.ToDouble(.decSiyoryoTtl))
                                                                    wkCol = wkCol_Shiyouryou_ttl + (6 * (intSksCount - 1))
                                                                    Call subDataItemSet(wkCol, wkRow_m, .strTaniTtl)
                                                                End If
                                                            End If

                                                            wkCol = wkCol_Kasyoku + (6 * (intSksCount - 1))

                                                            ' Per-person amount, then usage and unit, go to the
                                                            ' block's three value columns.
                                                            Call subDataItemSet(wkCol, wkRow_m, .dblHitoriBun)

                                                            If wkKasyokuRyou <> "" Then
                                                                wkCol = wkCol_Tsiyou + (6 * (intSksCount - 1))
                                                                Call subDataItemSet(wkCol, wkRow_m, Convert.ToDouble(.decSiyoryo))
                                                                wkCol = wkCol_Shiyouryou + (6 * (intSksCount - 1))
                                                                Call subDataItemSet(wkCol, wkRow_m, .strTani)
                                                            End If
                                                        End With
                                                    Next

                                                End If

                                                ' Pads the block to wkMaxRowCnt rows. With 3 foods
                                                ' and 6 reserved rows the loop runs for 5 and 6,
                                                ' leaving the row at R+5, so rows R to R+5 are used.
                                                ' Because each later food type rewinds to the dish
                                                ' row, the position after the loop comes from the
                                                ' last food type processed.
                                                wkEdaKnma = UBound(.strShn)
                                                If wkEdaKnma > 0 Then
                                                    wkEdaKnma += 2

                                                    For ikj As Integer = wkEdaKnma To wkMaxRowCnt
                                                        wkRow_m += 1
                                                    Next
                                                End If

                                            End With

                                        Next

                                        ' 料理がなかったので行を進める
                                        If Not wkFlgRyouriPrint Then
                                            ' No food type printed this dish, so its reserved
                                            ' height is skipped to keep later dishes on their
                                            ' expected rows.
                                            wkRow_m += prm_strOutput.strOutPutData(strDataCnt).strTimeInfo(iTime_kbn, iRecipeLoop).intMaxRowCnt(intRyouriRow)
                                        End If

                                        '最終行
                                        Call subSetLineBottom(1, pro_intCol_max, wkRow_m, AdvanceSoftware.VBReport7.BorderStyle.Thin, AdvanceSoftware.VBReport7.xlColor.Black, False)
                                    Next

                                End With
                            Next

                        End If

                        iTime_kbn += 1
                    Loop While iTime_kbn <= 7

                    ' Unused template rows below the data are deleted. For example, an output row
                    ' count of 40 deletes rows 48 to 65 (the second argument is the last row, not a count).
                    If prm_strOutput.strOutPutData(strDataCnt).intOutRow > 0 And
                                prm_strOutput.strOutPutData(strDataCnt).intOutRow < 57 Then
                        Call subRowDelete(prm_strOutput.strOutPutData(strDataCnt).intOutRow + wkKsrCel + 1, 57 + wkKsrCel + 1)

                        '最終行
                        Call subSetLineBottom(1, pro_intCol_max, prm_strOutput.strOutPutData(strDataCnt).intOutRow + wkKsrCel, AdvanceSoftware.VBReport7.BorderStyle.Thin, AdvanceSoftware.VBReport7.xlColor.Black, False)
                    End If

                    ' ページごとに改ページ
                    Call subNewPageLine(7, pro_intCol_max, 57, prm_strOutput.strOutPutData(strDataCnt).intOutRow)

                    ' When fncPrgrsBarCountUp returns False the method returns at once, leaving
                    ' the remaining pages and facilities unprinted.
                    If Not fncPrgrsBarCountUp() Then
                        Exit Sub
                    End If

                Next

            Next


        Catch ex As clsShard.ThrowException

            '呼び出し元メソッドをエラーメッセージに追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' Errors are handled as in subOvrMakeWkTbl: the path is appended to a ThrowException,
            ' and any other exception is wrapped.
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                               System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                               System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '------------------------------------------------------------------------------------
    ' FUNCTION NAME   : subOvrDataCompSum
    '
    ' FUNCTION        : 特別食比較用データの分量・食数集計データをセットする
    '------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrDataCompSum(ByVal prm_SyokusyuNm() As String, ByVal prm_intSyokusyuCnt As Integer, ByRef prm_Output4 As strOutPut4)
        '------------------------------------------------------------------------------------
        ' 食種毎比較(比較元食種、比較先食種の料理が一致している時に集計する)
        '戻り値=0:一致しない,1:一致する,2:料理名が一致しない,3:料理の食品数が違う,4:料理の食品名が一致しない,5:食品の一人分量が一致しない

        Try
            ' Expects strSyokusyu to hold the displayed food types at 1 to prm_intSyokusyuCnt,
            ' with comparison copies at the same positions plus prm_intSyokusyuCnt. The first copy
            ' is compared with each later copy. On a dish-name match, the displayed entry is
            ' relabelled and its meals are added to entry 1's total. Each of its foods that pairs
            ' with a food of entry 1 has its usage added to entry 1's total and its name replaced
            ' by the ditto mark. prm_Output4 is changed in place through ByRef.
            Dim wkRet As Integer = 0

            '食数分比較する
            For k As Integer = prm_intSyokusyuCnt + 2 To prm_intSyokusyuCnt * 2

                ' With 3 food types the copies are 4 to 6: copy 4 is compared with 5 and 6, and
                ' matches change displayed entries 2 and 3. With a single food type the loop runs
                ' zero times.
                wkRet = fncCompRyori22(prm_Output4.strSyokusyu(prm_intSyokusyuCnt + 1), prm_Output4.strSyokusyu(k))

                ' Only AllMatch is acted on; any other result leaves both entries unchanged.
                If wkRet = e_RyouriComp22.AllMatch Then
                    '帳票には元となる単位の料理名の一行目にくっ付ける

                    prm_Output4.strSyokusyu(k - prm_intSyokusyuCnt).strRyouriNm = "※" & prm_SyokusyuNm(1)
                    ' Meals of the folded food type are added to entry 1's total, which the report
                    ' prints in the total column.
                    prm_Output4.strSyokusyu(1).intSyokusuTtl += prm_Output4.strSyokusyu(k - prm_intSyokusyuCnt).intSyokusu

                    '出力済みしたレシピの食品使用量を加算
                    For shnCntLoop As Integer = 1 To UBound(prm_Output4.strSyokusyu(prm_intSyokusyuCnt + 1).strShn)
                        ' Foods pair on group, code, branch and 集計用連番. blnSum on the comparison
                        ' copy stops one food from being paired twice, and Exit For takes only the
                        ' first free match for each food of entry 1.
                        For shn2CntLoop As Integer = 1 To UBound(prm_Output4.strSyokusyu(k).strShn)
                            If prm_Output4.strSyokusyu(prm_intSyokusyuCnt + 1).strShn(shnCntLoop).intShnGun = prm_Output4.strSyokusyu(k).strShn(shn2CntLoop).intShnGun And
                                prm_Output4.strSyokusyu(prm_intSyokusyuCnt + 1).strShn(shnCntLoop).intShnCode = prm_Output4.strSyokusyu(k).strShn(shn2CntLoop).intShnCode And
                                prm_Output4.strSyokusyu(prm_intSyokusyuCnt + 1).strShn(shnCntLoop).strShnEda = prm_Output4.strSyokusyu(k).strShn(shn2CntLoop).strShnEda And
                                prm_Output4.strSyokusyu(prm_intSyokusyuCnt + 1).strShn(shnCntLoop).intSumRenban = prm_Output4.strSyokusyu(k).strShn(shn2CntLoop).intSumRenban And
                                Not prm_Output4.strSyokusyu(k).strShn(shn2CntLoop).blnSum Then
                                Dim talsiyoryoMae As Decimal
                                Dim talsiyoryo As Decimal
                                Dim tansiyoryo2 As Decimal

                                ' Usage is read from the displayed entry at the copy's food
                                ' position, while the unit and factor come from entry 1 at the
                                ' source position. Entry 1 and the first copy must therefore list
                                ' foods in the same order, and so must each displayed entry and
                                ' its copy.
                                talsiyoryoMae = prm_Output4.strSyokusyu(k - prm_intSyokusyuCnt).strShn(shn2CntLoop).decSiyoryo
                                talsiyoryo = 0
                                tansiyoryo2 = 0

                                ' When the units differ, usage is scaled by the folded food's
                                ' dblKanzan over entry 1's: 3 at factor 50 becomes 150, and
                                ' dividing by 100 gives 1.5.
                                If prm_Output4.strSyokusyu(1).strShn(shnCntLoop).intTani <> prm_Output4.strSyokusyu(k - prm_intSyokusyuCnt).strShn(shn2CntLoop).intTani Then
                                    talsiyoryoMae *= Decimal.Parse(prm_Output4.strSyokusyu(k - prm_intSyokusyuCnt).strShn(shn2CntLoop).dblKanzan)

                                    tansiyoryo2 = talsiyoryoMae / Decimal.Parse(prm_Output4.strSyokusyu(1).strShn(shnCntLoop).dblKanzan)
                                    '内部保持小数点誤差防止の為に再設定

                                    If Convert.ToDouble(tansiyoryo2) < 0.005 And
                                        tansiyoryo2 > 0 Then
                                        ' A positive result below 0.005 would round to 0, so it is
                                        ' kept as 0.01 instead; 0.004 becomes 0.01.
                                        talsiyoryo = 0.01D
                                    Else
                                        talsiyoryo = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, tansiyoryo2, 2)
                                    End If
                                Else
                                    ' With the same unit, the usage is added unchanged.
                                    talsiyoryo = talsiyoryoMae
                                End If

                                prm_Output4.strSyokusyu(1).strShn(shnCntLoop).decSiyoryoTtl += talsiyoryo
                                ' The folded food prints as the ditto mark with no allergy mark,
                                ' while entry 1 carries the summed usage.
                                prm_Output4.strSyokusyu(k - prm_intSyokusyuCnt).strShn(shn2CntLoop).strSyokuhinNm = pri_cMactch_Shn_Text
                                prm_Output4.strSyokusyu(k - prm_intSyokusyuCnt).strShn(shn2CntLoop).blnAlrFlg = False
                                '出力済み食品に印を付ける
                                prm_Output4.strSyokusyu(k).strShn(shn2CntLoop).blnSum = True

                                Exit For

                            End If
                        Next
                    Next

                End If

            Next

        Catch ex As clsShard.ThrowException
            '呼び出し元メソッドをエラーメッセージに追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                               System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                               System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
#Region "fncCompRyori22"
    '------------------------------------------------------------------------------------
    ' FUNCTION NAME   : fncCompRyori22
    '
    ' FUNCTION        : 料理の食品情報が一致しているかどうかをチェックする
    '------------------------------------------------------------------------------------
    ' PARAMETER 
    '    Input    :
    '    Output   :
    '------------------------------------------------------------------------------------
    ' FUNCTION VALUE  : 
    '------------------------------------------------------------------------------------
    Private Function fncCompRyori22(ByVal prm_strCompMoto As strOutPut5, ByVal prm_strCompSaki As strOutPut5) As Integer
        '------------------------------------------------------------------------------------
        Dim wkReturn As Integer = 0

        '戻り値=0:一致しない,1:一致する,2:料理名が一致しない,3:料理の食品数が違う,4:料理の食品名が一致しない,5:食品の一人分量が一致しない

        Try

            ' Compares only the dish names of the two entries. Food counts, names and amounts are
            ' not checked here, so any two entries with the same dish name count as AllMatch.
            If prm_strCompMoto.strRyouriNm <> prm_strCompSaki.strRyouriNm Then
                wkReturn = e_RyouriComp22.NoMatchRyoNm
                Return wkReturn
            End If

            wkReturn = e_RyouriComp22.AllMatch

        Catch ex As clsShard.ThrowException
            '呼び出し元メソッドをエラーメッセージに追加
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                               System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                               System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return wkReturn

    End Function
#End Region

End Class
