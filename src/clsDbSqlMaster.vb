Option Explicit On

''' <summary>
''' マスター登録のSQL文字列生成クラス
''' </summary>
''' <remarks>データ種類ごとにマスターテーブルのSELECT文を組み立てる</remarks>
Public Class clsDbSqlMaster

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' SQL文字列生成処理
    ''' </summary>
    ''' <param name="prm_data_kind">取得データ種類</param>
    ''' <param name="prm_strSelect">Select文</param>
    ''' <param name="prm_strWhere">Where条件(タブ区切りの条件はANDで結合)</param>
    ''' <param name="prm_strTblNm">テーブル名</param>
    ''' <param name="prm_strFlg">フラグ</param>
    ''' <returns>SQL文字列</returns>
    Public Function fncGetSqlString(ByVal prm_data_kind As ComCalLib.clsEnum.e_data_kind, _
                                    Optional ByVal prm_strSelect As String = "", _
                                    Optional ByVal prm_strWhere As String = "", _
                                    Optional ByVal prm_strTblNm As String = "", _
                                    Optional ByVal prm_strFlg As String = "") As String

        ' strSql stays empty unless one case writes a full statement itself or the assembly after
        ' the Select Case runs, so a data kind that matches no case returns "".
        Dim strSql As String = ""
        ' "*" is replaced by the first tab field of prm_strSelect when that field is not blank.
        ' Many cases below assign strSel again, and that replaces the caller's list too.
        Dim strSel As String = "*"      '取得項目
        Dim strFrom As String = ""      'テーブル
        Dim strWhere As String = ""     '抽出条件
        Dim strOrder As String = ""     '並び順

        Try
            'パラメータからリスト作成
            Dim arrSelect() As String = prm_strSelect.Split(vbTab)
            ' Split returns at least one element even for "", so index 0 can be read safely on
            ' each array here. A Nothing argument makes Split throw, and the Catch below wraps it
            ' as ThrowException. For select, table name and flag, only the first field is read.
            ' For where, every field is used.
            Dim arrWhere() As String = prm_strWhere.Split(vbTab)
            Dim arrTblNm() As String = prm_strTblNm.Split(vbTab)
            Dim arrFlg() As String = prm_strFlg.Split(vbTab)

            ' where条件(空でない条件をANDで結合)
            For Each strW As String In arrWhere
                ' Blank or whitespace-only fields are skipped. Example: "A=1<TAB><TAB>B=2" becomes
                ' "(A=1) AND (B=2)". Each field is wrapped in parentheses, so an OR inside one
                ' field stays inside that field.
                If strW.Trim.Length > 0 Then
                    strWhere &= If(strWhere.Length > 0, " AND ", "") & "(" & strW & ")"
                End If
            Next
            ' This runs before the Select Case, so a case that assigns strSel discards whatever
            ' the caller passed here.
            If arrSelect(0).Trim.Length > 0 Then strSel = arrSelect(0)

            ' Each case picks the FROM text and a default ORDER BY. A kind not listed leaves
            ' strFrom empty, and then no SQL is built.
            Select Case prm_data_kind
                Case clsEnum.e_data_kind.m_system           'システム
                    strFrom = "M_システム"
                Case clsEnum.e_data_kind.m_sisetsu          '施設
                    strSel = "S.*"
                    strFrom = "M_施設 S"
                    ' The condition text has already been joined at this point. Callers can write
                    ' conditions with the full table name, and they are rewritten to the alias.
                    ' The same rewrite is done for RM, RD, SSY, ST and SNY below.
                    strWhere = strWhere.Replace("M_施設.", "S.")
                    strOrder = "S.施設番号"
                Case clsEnum.e_data_kind.m_kirikata         '切り方
                    strFrom = "M_切り方"
                    strOrder = "切り方コード"
                Case clsEnum.e_data_kind.m_sanchi           '産地
                    strFrom = "M_産地"
                    strOrder = "産地コード"
                Case clsEnum.e_data_kind.m_arlkmk           'アレルギー項目
                    strFrom = "M_アレルギー項目"
                    strOrder = "アレルギー項目コード"
                Case clsEnum.e_data_kind.m_shuuhouBun       '週報分類
                    strFrom = "M_週報分類"
                    strOrder = "週報分類コード"
                Case clsEnum.e_data_kind.m_shiharai         '支払分類
                    strFrom = "M_支払分類"
                    strOrder = "支払分類コード"
                Case clsEnum.e_data_kind.m_gyousha          '業者
                    strFrom = "M_業者"
                    strOrder = "業者コード"
                Case clsEnum.e_data_kind.m_seibun           '食品成分
                    strFrom = "M_食品成分"
                    strOrder = "食品成分群, 食品成分コード, 食品成分枝番"
                Case clsEnum.e_data_kind.m_shokuhin         '食品
                    strFrom = "M_食品"
                    strOrder = "食品群, 食品コード, 食品枝番"
                Case clsEnum.e_data_kind.m_arlshn           'アレルギー食品
                    strFrom = "M_アレルギー食品"
                    strOrder = "食品群, 食品コード, 食品枝番, アレルギー項目コード"
                Case clsEnum.e_data_kind.m_fukugou          '複合食品(作業テーブル指定可)
                    ' The caller's select list is kept only when it is not "*". Otherwise the
                    ' composite rows come back together with the food's 呼び名.
                    strSel = If(strSel = "*", "M_複合食品.*, SH.呼び名", strSel)
                    ' When the first table-name field is not empty, that table is read under the
                    ' alias M_複合食品, so the rest of the statement is the same for both tables. The
                    ' LEFT JOIN keeps component rows whose food is missing from M_食品, with 呼び名 as
                    ' NULL.
                    strFrom = If(arrTblNm(0).Length > 0, arrTblNm(0) & " M_複合食品", "M_複合食品") & _
                              " LEFT JOIN M_食品 SH ON SH.食品群 = M_複合食品.構成食品群 AND SH.食品コード = M_複合食品.構成食品コード AND SH.食品枝番 = M_複合食品.構成食品枝番"
                    ' Conditions written against the given table name are rewritten to the alias.
                    ' The match needs the trailing dot, so a bare column name is left as it is.
                    If arrTblNm(0).Length > 0 Then strWhere = strWhere.Replace(arrTblNm(0) & ".", "M_複合食品.")
                    strOrder = "M_複合食品.構成明細番号, M_複合食品.構成食品群, M_複合食品.構成食品コード, M_複合食品.構成食品枝番"
                Case clsEnum.e_data_kind.m_timekbn          '時間区分
                    strFrom = "M_時間区分"
                    strOrder = "時間区分"
                Case clsEnum.e_data_kind.m_holiday          '休日
                    strFrom = "M_休日"
                    strOrder = "休日年度, 休日開始年月日, 休日コード"
                Case clsEnum.e_data_kind.m_gamen_print      '画面帳票
                    strFrom = "M_画面帳票"
                    strOrder = "表示順序, 画面帳票番号"
                Case clsEnum.e_data_kind.m_kenshokukomoku   '検食項目
                    strFrom = "M_検食項目"
                    strOrder = "行番号"
                Case clsEnum.e_data_kind.m_kozuke           '個付単位
                    strFrom = "M_個付単位"
                    strOrder = "個付単位コード"
                Case clsEnum.e_data_kind.m_gakunen_cls      '学年クラス
                    strFrom = "M_学年クラス"
                    strOrder = "施設番号, 学年番号, クラス番号"
                Case clsEnum.e_data_kind.m_kijunchi         '基準値
                    strFrom = "M_基準値"
                    strOrder = "施設番号, 食種区分, 施設区分"
                Case clsEnum.e_data_kind.m_base_value       '施設の基準値(施設条件<TAB>基準値条件)
                    strSel = "M_基準値.*"
                    ' All tab fields are ANDed as for any other kind, so conditions on M_施設 and on
                    ' M_基準値 end up together in one WHERE.
                    strFrom = "M_基準値 INNER JOIN M_施設 ON M_基準値.施設区分 = M_施設.施設区分"
                    ' DESC puts the highest 施設番号 and 食種区分 first within the result.
                    strOrder = "M_基準値.施設番号 DESC, M_基準値.食種区分 DESC"
                Case clsEnum.e_data_kind.m_shokuhingun, clsEnum.e_data_kind.m_shokuhingun2  '食品群(条件は別名Aで書かれる)
                    ' Both kinds produce the same statement. Conditions must already use alias A,
                    ' because no rewrite is done here.
                    strSel = "A.食品群, A.食品群名"
                    strFrom = "M_食品群 A"
                    strOrder = "A.食品群"
                Case clsEnum.e_data_kind.m_shnkenshu        '検収項目
                    strFrom = "M_検収項目"
                    strOrder = "検収項目コード"
                Case clsEnum.e_data_kind.m_eiyoka           '栄養価
                    strFrom = "M_栄養価"
                    strOrder = "M_栄養価.栄養価番号"
                Case clsEnum.e_data_kind.m_ryokbn           '料理区分
                    strFrom = "M_料理区分"
                    strOrder = "料理区分"
                Case clsEnum.e_data_kind.m_zairyo           '材料
                    strFrom = "M_材料"
                    strOrder = "材料区分"
                Case clsEnum.e_data_kind.m_eda              '献立枝番
                    strFrom = "M_献立枝番"
                    strOrder = "献立枝番"
                Case clsEnum.e_data_kind.m_ryori            '料理(RM:料理)
                    strFrom = "M_料理 RM"
                    strWhere = strWhere.Replace("M_料理.", "RM.")
                    strOrder = "食種区分, 調理形態大分類, 調理形態小分類, 料理番号, 代替番号"
                Case clsEnum.e_data_kind.m_ryo_mei          '料理明細(食品名・アレルギー有無付き)
                    ' Both flags are 1 or 0. アレルギーフラグ is 1 when the food itself has a row in
                    ' M_アレルギー食品. 複合食品アレルギーフラグ is 1 when any component listed for the food in
                    ' M_複合食品 has such a row.
                    strSel = "RD.*, SH.呼び名, KK.切り方名" & Environment.NewLine & _
                             ", CASE WHEN EXISTS (SELECT * FROM M_アレルギー食品 AL WHERE AL.食品群 = RD.食品群 AND AL.食品コード = RD.食品コード AND AL.食品枝番 = RD.食品枝番) THEN 1 ELSE 0 END AS アレルギーフラグ" & Environment.NewLine & _
                             ", CASE WHEN EXISTS (SELECT * FROM M_複合食品 FK INNER JOIN M_アレルギー食品 AL ON AL.食品群 = FK.構成食品群 AND AL.食品コード = FK.構成食品コード AND AL.食品枝番 = FK.構成食品枝番 " & _
                             "WHERE FK.食品群 = RD.食品群 AND FK.食品コード = RD.食品コード AND FK.食品枝番 = RD.食品枝番) THEN 1 ELSE 0 END AS 複合食品アレルギーフラグ"
                    ' The LEFT JOINs keep detail rows whose food or cut is missing from the
                    ' masters, with NULL names.
                    strFrom = "M_料理明細 RD" & Environment.NewLine & _
                              "LEFT JOIN M_食品 SH ON SH.食品群 = RD.食品群 AND SH.食品コード = RD.食品コード AND SH.食品枝番 = RD.食品枝番" & Environment.NewLine & _
                              "LEFT JOIN M_切り方 KK ON KK.切り方コード = RD.切り方コード"
                    strWhere = strWhere.Replace("M_料理明細.", "RD.")
                    strOrder = "RD.食種区分, RD.調理形態大分類, RD.調理形態小分類, RD.料理番号, RD.代替番号, RD.明細番号"
                Case clsEnum.e_data_kind.m_ryo_mei2         '料理と料理明細(RM:料理 RD:料理明細)
                    strSel = "RM.*, RD.明細番号, RD.個付番号, RD.個付フラグ, RD.個付内容量, RD.食品群, RD.食品コード, RD.食品枝番" & _
                             ", RD.一人分量単位, RD.使用量単位, RD.一人分量1, RD.一人分量g1 AS [一人分量ｇ1], RD.一人分量2, RD.一人分量g2 AS [一人分量ｇ2]" & _
                             ", RD.単価, RD.熱損耗フラグ, RD.切り方コード"
                    ' The INNER JOIN matches on all five dish key columns, so a dish without
                    ' detail rows gives no rows here.
                    strFrom = "M_料理 RM INNER JOIN M_料理明細 RD" & Environment.NewLine & _
                              "ON RD.調理形態大分類 = RM.調理形態大分類 AND RD.調理形態小分類 = RM.調理形態小分類 AND RD.食種区分 = RM.食種区分" & _
                              " AND RD.代替番号 = RM.代替番号 AND RD.料理番号 = RM.料理番号"
                    ' Rows are sorted by 明細番号 alone. When the conditions cover several dishes,
                    ' rows of different dishes interleave.
                    strOrder = "RD.明細番号"
                Case clsEnum.e_data_kind.m_ryo_mei3         '料理一覧(料理ごとの食品行と栄養価) Select:栄養価式 Flg:基準個付番号
                    ' This kind writes the whole statement here. The assembly after the Select
                    ' Case is skipped because strSql is no longer empty. BRAKE_KEY joins the five
                    ' dish key columns with underscores: 1,2,3,0,10 gives "1_2_3_0_10". The whole
                    ' prm_strSelect, with tabs removed, goes in right after the flag columns, so
                    ' non-empty text must start with a comma. A numeric first flag field such as
                    ' "3" adds "AND RD.個付番号 IN (0, 3)" to the ON clause. Other detail rows drop
                    ' out, but the dish still appears. SE is not referenced anywhere else in this
                    ' statement.
                    strSql = "SELECT CAST(RM.調理形態大分類 AS NVARCHAR(5)) + '_' + CAST(RM.調理形態小分類 AS NVARCHAR(5)) + '_' + CAST(RM.食種区分 AS NVARCHAR(5))" & _
                             " + '_' + CAST(RM.代替番号 AS NVARCHAR(5)) + '_' + CAST(RM.料理番号 AS NVARCHAR(5)) AS BRAKE_KEY" & Environment.NewLine & _
                             ", RM.*" & Environment.NewLine & _
                             ", (SELECT MAX(CK.調理形態表示名) FROM M_調理形態 CK WHERE CK.調理形態大分類 = RM.調理形態大分類 AND CK.調理形態小分類 = RM.調理形態小分類) AS 調理形態表示名" & Environment.NewLine & _
                             ", CASE WHEN RD.個付番号 IS NULL THEN 0 ELSE RD.個付番号 END AS 個付番号, RD.明細番号" & Environment.NewLine & _
                             ", CASE WHEN SH.呼び名 IS NULL THEN '' ELSE SH.呼び名 END AS 呼び名" & Environment.NewLine & _
                             ", CASE WHEN EXISTS (SELECT * FROM M_アレルギー食品 AL WHERE AL.食品群 = RD.食品群 AND AL.食品コード = RD.食品コード AND AL.食品枝番 = RD.食品枝番) THEN 1 ELSE 0 END AS アレルギーフラグ" & Environment.NewLine & _
                             ", CASE WHEN EXISTS (SELECT * FROM M_複合食品 FK INNER JOIN M_アレルギー食品 AL ON AL.食品群 = FK.構成食品群 AND AL.食品コード = FK.構成食品コード AND AL.食品枝番 = FK.構成食品枝番 " & _
                             "WHERE FK.食品群 = RD.食品群 AND FK.食品コード = RD.食品コード AND FK.食品枝番 = RD.食品枝番) THEN 1 ELSE 0 END AS 複合食品アレルギーフラグ" & Environment.NewLine & _
                             prm_strSelect.Replace(vbTab, "") & Environment.NewLine & _
                             "FROM M_料理 RM" & Environment.NewLine & _
                             "LEFT JOIN M_料理明細 RD ON RD.調理形態大分類 = RM.調理形態大分類 AND RD.調理形態小分類 = RM.調理形態小分類 AND RD.食種区分 = RM.食種区分" & _
                             " AND RD.代替番号 = RM.代替番号 AND RD.料理番号 = RM.料理番号" & _
                             If(IsNumeric(arrFlg(0)), " AND RD.個付番号 IN (0, " & CInt(arrFlg(0)).ToString & ")", "") & Environment.NewLine & _
                             "LEFT JOIN M_食品 SH ON SH.食品群 = RD.食品群 AND SH.食品コード = RD.食品コード AND SH.食品枝番 = RD.食品枝番" & Environment.NewLine & _
                             "LEFT JOIN M_食品成分 SE ON SE.食品成分群 = SH.食品成分群 AND SE.食品成分コード = SH.食品成分コード AND SE.食品成分枝番 = SH.食品成分枝番" & Environment.NewLine & _
                             If(strWhere.Length > 0, "WHERE " & strWhere & Environment.NewLine, "") & _
                             "ORDER BY RM.調理形態大分類, RM.調理形態小分類, RM.料理番号, RM.食種区分, RM.代替番号, RD.個付番号, RD.明細番号"
                Case clsEnum.e_data_kind.m_shnksi           '食品構成
                    strFrom = "M_食品構成"
                    strOrder = "食品構成グループコード, 食品構成コード"
                Case clsEnum.e_data_kind.m_sisetu_shokusyu  '施設食種(Flg:並び順)
                    ' 食種名 falls back to the name in M_食種 when the facility's own name is NULL or
                    ' empty. 時間区分名 and 入所者区分名 below use the same fallback.
                    strSel = "SSY.施設番号, SSY.食種区分, SSY.表示順, SSY.換算率" & _
                             ", CASE WHEN SSY.食種名 IS NULL OR SSY.食種名 = '' THEN SY.食種名 ELSE SSY.食種名 END AS 食種名" & _
                             ", SY.食種略称, SY.治療食, SY.食種番号"
                    ' The LEFT JOIN keeps facility rows whose 食種区分 is missing from M_食種. Those
                    ' rows get NULL for the M_食種 columns.
                    strFrom = "M_施設食種 SSY LEFT JOIN M_食種 SY ON SY.食種区分 = SSY.食種区分"
                    strWhere = strWhere.Replace("M_施設食種.", "SSY.")
                    ' A non-blank first flag field replaces the whole ORDER BY and is inserted
                    ' unchanged. Blank keeps the default order.
                    strOrder = If(arrFlg(0).Trim.Length > 0, arrFlg(0), "SSY.施設番号, SSY.表示順, SSY.食種区分")
                Case clsEnum.e_data_kind.m_out_eiyoka, clsEnum.e_data_kind.m_out_eiyoka_all '出力栄養価設定
                    strSel = "M_出力栄養価設定.画面帳票番号, M_出力栄養価設定.デフォルト区分, M_出力栄養価設定.出力栄養価番号, M_出力栄養価設定.表示順序, M_栄養価.*"
                    strFrom = "M_出力栄養価設定 INNER JOIN M_栄養価 ON M_栄養価.栄養価番号 = M_出力栄養価設定.出力栄養価番号"
                    strOrder = "M_出力栄養価設定.画面帳票番号, M_出力栄養価設定.表示順序, M_出力栄養価設定.出力栄養価番号"
                Case clsEnum.e_data_kind.m_ouin             '押印
                    strFrom = "M_押印"
                    strOrder = "画面帳票番号, 出力項目番号"
                Case clsEnum.e_data_kind.m_netu             '熱損耗
                    strFrom = "M_熱損耗"
                    strOrder = "熱損耗番号"
                Case clsEnum.e_data_kind.m_shokusyu         '食種
                    strFrom = "M_食種"
                    strOrder = "食種区分"
                Case clsEnum.e_data_kind.m_sisetu_kbn       '施設区分
                    strFrom = "M_施設区分"
                    strOrder = "施設区分"
                Case clsEnum.e_data_kind.m_version_dist     'テーブル一覧
                    ' Putting DISTINCT inside strSel makes the assembled text "SELECT DISTINCT",
                    ' giving one row per table number and name pair.
                    strSel = "DISTINCT テーブル番号, テーブル名"
                    strFrom = "M_バージョン"
                    strOrder = "テーブル番号"
                Case clsEnum.e_data_kind.m_chouri           '調理形態
                    strFrom = "M_調理形態"
                    ' Conditions written for M_料理明細 or M_料理 are retargeted to M_調理形態, so the same
                    ' condition text can be passed for this kind.
                    strWhere = strWhere.Replace("M_料理明細.", "M_調理形態.").Replace("M_料理.", "M_調理形態.")
                    strOrder = "M_調理形態.表示順, M_調理形態.調理形態大分類, M_調理形態.調理形態小分類"
                Case clsEnum.e_data_kind.m_gakunen_kanzan   '学年換算(換算率条件<TAB>学年クラス条件)
                    strSel = "M_学年クラス.施設番号, M_学年クラス.学年番号, M_学年クラス.クラス番号, M_学年クラス.学年名, M_学年クラス.クラス名" & _
                             ", M_学年クラス.個付番号, M_学年クラス.施設区分, M_換算率.食種番号, M_換算率.換算率"
                    ' The INNER JOIN drops classes that have no 換算率 row for their facility and
                    ' grade. A grade with several rate rows gives one row per rate for each class.
                    strFrom = "M_学年クラス INNER JOIN M_換算率 ON M_換算率.施設番号 = M_学年クラス.施設番号 AND M_換算率.学年番号 = M_学年クラス.学年番号"
                    strOrder = "M_学年クラス.施設番号, M_学年クラス.学年番号, M_学年クラス.クラス番号"
                ' These three kinds share one statement. Any difference between them comes only
                ' from the caller's conditions.
                Case clsEnum.e_data_kind.m_koduke_set_base, clsEnum.e_data_kind.m_koduke_base, clsEnum.e_data_kind.m_koduke_set '個付設定
                    strFrom = "M_個付設定"
                    strOrder = "個付番号"
                Case clsEnum.e_data_kind.m_user             'ユーザー
                    strFrom = "M_ユーザー"
                    strOrder = "表示順, ユーザー名"
                Case clsEnum.e_data_kind.m_user2            'ユーザー(施設略称付き)
                    strSel = "M_ユーザー.ユーザー名, M_ユーザー.施設番号, M_施設.施設略称, M_ユーザー.管理者レベル, M_ユーザー.パスワード" & _
                             ", M_ユーザー.食品登録, M_ユーザー.料理登録, M_ユーザー.ユーティリティ登録, M_ユーザー.見積合算編集" & _
                             ", M_ユーザー.統一発注編集, M_ユーザー.献立原案作成, M_ユーザー.表示順, M_ユーザー.使用中状態"
                    ' The INNER JOIN leaves out users whose 施設番号 has no row in M_施設.
                    strFrom = "M_ユーザー INNER JOIN M_施設 ON M_施設.施設番号 = M_ユーザー.施設番号"
                    strOrder = "M_ユーザー.表示順, M_ユーザー.ユーザー名"
                Case clsEnum.e_data_kind.m_nyusyosya, clsEnum.e_data_kind.m_nyusyosya2   '入所者区分
                    strFrom = "M_入所者区分"
                    strOrder = "入所者区分"
                Case clsEnum.e_data_kind.m_sisetu_time      '施設時間
                    strFrom = "M_施設時間"
                    strOrder = "施設番号, 時間区分"
                Case clsEnum.e_data_kind.m_sisetu_time2     '施設時間(時間区分名付き)
                    strSel = "ST.施設番号, ST.時間区分, ST.表示, ST.予算, TK.時間区分略称, TK.時間区分名正式" & _
                             ", CASE WHEN ST.時間区分名 IS NULL OR ST.時間区分名 = '' THEN TK.時間区分名 ELSE ST.時間区分名 END AS 時間区分名"
                    ' The INNER JOIN drops facility time rows whose 時間区分 is missing from M_時間区分.
                    strFrom = "M_施設時間 ST INNER JOIN M_時間区分 TK ON TK.時間区分 = ST.時間区分"
                    strWhere = strWhere.Replace("M_施設時間.", "ST.")
                    strOrder = "ST.施設番号, ST.時間区分"
                Case clsEnum.e_data_kind.m_sisetu_nyuusyosya '施設入所者(入所者区分名付き)
                    strSel = "SNY.施設番号, SNY.入所者区分, SNY.入所者1, SNY.入所者2, SNY.入所者3, SNY.入所者4, SNY.入所者5" & _
                             ", SNY.換算率, SNY.対象, NK.職員フラグ" & _
                             ", CASE WHEN SNY.入所者区分名 IS NULL OR SNY.入所者区分名 = '' THEN NK.入所者区分名 ELSE SNY.入所者区分名 END AS 入所者区分名"
                    ' The INNER JOIN drops facility rows whose 入所者区分 has no master row in M_入所者区分.
                    strFrom = "M_施設入所者 SNY INNER JOIN M_入所者区分 NK ON NK.入所者区分 = SNY.入所者区分"
                    strWhere = strWhere.Replace("M_施設入所者.", "SNY.")
                    strOrder = "SNY.施設番号, SNY.入所者区分"
                Case clsEnum.e_data_kind.m_chokei           '調理形状
                    strFrom = "M_調理形状"
                    strOrder = "調理形状番号"
                Case clsEnum.e_data_kind.m_tokki            '特記事項
                    strFrom = "M_特記事項"
                    strOrder = "特記事項番号"
                Case clsEnum.e_data_kind.m_sippei           '疾病
                    strFrom = "M_疾病"
                    strOrder = "疾病番号"
                Case clsEnum.e_data_kind.m_shnksi_grp       '食品構成グループ
                    strFrom = "M_食品構成グループ"
                    strOrder = "食品構成グループコード"
                Case clsEnum.e_data_kind.m_byoutou          '病棟
                    strFrom = "M_棟"
                    strOrder = "施設番号, 表示順, 棟番号, 部屋番号"
                Case clsEnum.e_data_kind.m_shnksi_base_val  '食品構成基準値(基準値条件<TAB>食品構成条件)
                    strSel = "M_食品構成基準値.*"
                    ' The LEFT JOIN keeps base values that have no matching 食品構成 row. Only
                    ' M_食品構成基準値 columns are selected, so M_食品構成 columns can appear only in the
                    ' conditions.
                    strFrom = "M_食品構成基準値 LEFT JOIN M_食品構成 ON M_食品構成.食品構成グループコード = M_食品構成基準値.食品構成グループコード" & _
                              " AND M_食品構成.食品構成コード = M_食品構成基準値.食品構成コード"
                    strOrder = "M_食品構成基準値.施設番号, M_食品構成基準値.食種区分, M_食品構成基準値.食品構成コード"
                Case clsEnum.e_data_kind.m_shnksi_wariate   '食品構成割当
                    strFrom = "M_食品構成割当"
                    strOrder = "食品構成グループコード, 食品群, 食品コード, 食品枝番"
            End Select

            ' Example: kind m_kirikata with the where text "切り方コード>0" gives "SELECT *", "FROM
            ' M_切り方", "WHERE (切り方コード>0)" and "ORDER BY 切り方コード", each followed by a line break. The
            ' WHERE and ORDER BY lines are left out when they are empty.
            If strSql.Length = 0 AndAlso strFrom.Length > 0 Then
                strSql = "SELECT " & strSel & Environment.NewLine & _
                         "FROM " & strFrom & Environment.NewLine & _
                         If(strWhere.Length > 0, "WHERE " & strWhere & Environment.NewLine, "") & _
                         If(strOrder.Length > 0, "ORDER BY " & strOrder & Environment.NewLine, "")
            End If

        Catch ex As clsShard.ThrowException
            ' The method's route is added and the same exception is rethrown. Any other exception
            ' is wrapped in ThrowException below, with the original kept as its inner exception.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

        ' The result is the statement text only. It is empty when the data kind matched no case.
        Return strSql

    End Function

End Class
