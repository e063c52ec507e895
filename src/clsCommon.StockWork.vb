' Builds the daily stock summary work table [W_在庫集計] for one order group over a date range, in a
' fixed order of steps. It fills the date work table, then reads the resident master to split
' resident categories into a resident group and a staff group. Next it recreates four intermediate
' work tables and fills them from T_献立予定食品 and M_食品. It then inserts one row per day and stock
' food into the summary, joined to purchases, issues and T_在庫, optionally preceded by carry-over
' rows. Each step reads tables filled by the one before it, so the order of the batches cannot
' change, and the intermediate tables are dropped in the Finally block once created.
Option Strict Off
Option Explicit On

Imports CalmakeDatabase
Imports System.Data.SqlServerCe
Imports System.Reflection
Imports FarPoint.Win

Partial Public Class clsCommon

    ''' <summary>
    ''' 日別在庫ワークテーブルを設定する
    ''' </summary>
    ''' <param name="prm_hachu_grp_no">発注集計グループ番号</param>
    ''' <param name="prm_term_from">献立日FROM</param>
    ''' <param name="prm_term_to">献立日TO</param>
    ''' <remarks>
    ''' 設定するテーブル：
    '''   [W_在庫集計]
    ''' </remarks>
    Public Sub subSetDayWkZaikoTbl(ByVal prm_hachu_grp_no As Integer, ByVal prm_term_from As String, ByVal prm_term_to As String _
                                 , Optional ByVal prm_shn_code As String = "" _
                                 , Optional ByVal prm_kurikosi_ym As String = "" _
                                 , Optional ByVal prm_join_shn_wk As Boolean = False)

        Dim objDb As New clsDbMain
        Dim objCommon As New clsCommon
        Dim objDate As New clsDate

        Dim intDimCnt As Integer        '配列定義数

        Dim i As Integer

        Dim strCntgNm As String
        Dim strWkTbl As String
        Dim strWkTbl_zaiko As String
        Dim strWkTbl_nhs As String
        Dim strWkTbl_us As String

        Dim strWkTbl_mShoku As String

        Dim strWkTblW_YobiDy As String                       'W_日付

        ' Every work table name carries the clsShard.pub_strWkPlace prefix, so all work tables in
        ' this method share that location.
        strWkTbl = clsShard.pub_strWkPlace & "W_在庫集計"
        strWkTblW_YobiDy = clsShard.pub_strWkPlace & "W_日付"

        intDimCnt = -1

        strCntgNm = ""

        '日付ワークテ－ブル作成
        subSetDayWkTbl(prm_term_from, prm_term_to)

        strWkTbl_mShoku = clsShard.pub_strWkPlace & "M_食品"

        ' Both arrays stay Nothing when the master has no rows of that kind; the IsNothing checks
        ' below rely on this.
        Dim stuNyusyoKbnList() As String = Nothing
        Dim stuNotNyusyoKbnList() As String = Nothing

        Dim intNyusyoCount As Integer = 0
        Dim intNotNyusyoCount As Integer = 0

        '入所者の分割をチェック
        Using dt As DataTable = objDb.fncGetTblData(clsEnum.e_data_kind.m_nyusyosha, "", "", "", "", "", clsEnum.e_db_kind.Main)

            ' Sorts each category by 職員フラグ: 0 goes to the resident list, any other value to the
            ' staff list. Each array grows by one with ReDim Preserve. For example, rows (区分1,
            ' flag 0), (区分2, flag 0), (区分3, flag 1) give residents {1,2} and staff {3}.
            For i = 0 To dt.Rows.Count - 1
                With dt.Rows(i)
                    If .Item("職員フラグ") = 0 Then
                        ReDim Preserve stuNyusyoKbnList(intNyusyoCount)
                        stuNyusyoKbnList(intNyusyoCount) = .Item("入所者区分")
                        intNyusyoCount += 1
                    Else
                        ReDim Preserve stuNotNyusyoKbnList(intNotNyusyoCount)
                        stuNotNyusyoKbnList(intNotNyusyoCount) = .Item("入所者区分")
                        intNotNyusyoCount += 1
                    End If
                End With
            Next

        End Using

        ' These hold SQL expressions, not numbers. They add up the per-category columns of the NH
        ' and US aliases in the final insert.
        Dim strKonyusHkin1 As String = ""   '入所者用分割購入量１
        Dim strKonyusHkin2 As String = ""   '職員用分割購入量２
        Dim strHaraidasiHkin1 As String = "" '入所者用分割払出量１
        Dim strHaraidasiHkin2 As String = "" '職員用分割払出量２

        '入所者用
        If IsNothing(stuNyusyoKbnList) Then
            strKonyusHkin1 = "0"
            strHaraidasiHkin1 = "0"
        Else
            ' For residents {1,2} this builds "NH.購入量g1+NH.購入量g2" and "US.払出量g1+US.払出量g2".
            ' Category values must be 1 to 5, because the work tables only have columns g1 to g5.
            For i = 0 To stuNyusyoKbnList.Length - 1
                strKonyusHkin1 = strKonyusHkin1 & If(i = 0, "", "+") & "NH.購入量g" & stuNyusyoKbnList(i)
                strHaraidasiHkin1 = strHaraidasiHkin1 & If(i = 0, "", "+") & "US.払出量g" & stuNyusyoKbnList(i)
            Next
        End If

        '職員用
        If IsNothing(stuNotNyusyoKbnList) Then
            strKonyusHkin2 = "0"
            strHaraidasiHkin2 = "0"
        Else
            For i = 0 To stuNotNyusyoKbnList.Length - 1
                strKonyusHkin2 = strKonyusHkin2 & If(i = 0, "", "+") & "NH.購入量g" & stuNotNyusyoKbnList(i)
                strHaraidasiHkin2 = strHaraidasiHkin2 & If(i = 0, "", "+") & "US.払出量g" & stuNotNyusyoKbnList(i)
            Next
        End If

        'テーブル名格納
        strWkTbl_zaiko = clsShard.pub_strWkPlace & "W_献立予定在庫食品"
        Dim strWDayKS As String = clsShard.pub_strWkPlace & "W_食品日別展開"
        strWkTbl_nhs = clsShard.pub_strWkPlace & "W_購入量集計"
        strWkTbl_us = clsShard.pub_strWkPlace & "W_払出量集計"

        'ワークテーブルドロップ
        subDropWkTable(strWkTbl_zaiko, "", clsEnum.e_db_kind.Main)
        ' Dropping first clears tables left by an earlier run, so the CREATE TABLE statements
        ' below do not collide with them.
        subDropWkTable(strWDayKS, "", clsEnum.e_db_kind.Main)
        subDropWkTable(strWkTbl_nhs, "", clsEnum.e_db_kind.Main)
        subDropWkTable(strWkTbl_us, "", clsEnum.e_db_kind.Main)

        ' Statements collect in this array, grown one slot at a time, and each fncDbExecNoTran
        ' call runs them as one batch. intWriteCount always indexes the last slot filled.
        Dim dblWkTbl_SQL() As String = Nothing
        Dim intWriteCount As Integer = -1

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)
        ' The summary table is emptied, not dropped, so it must already exist; the rows inserted
        ' at the end replace its contents.
        dblWkTbl_SQL(intWriteCount) = String.Format("DELETE FROM [{0}]", strWkTbl)

        Dim strSql21 As String = ""

        Dim blnWkTblWrited As Boolean = False


        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        ' {0} stays in the text until the String.Format call after the column list fills in the
        ' table name.
        dblWkTbl_SQL(intWriteCount) = "CREATE TABLE [{0}]( "

        dblWkTbl_SQL(intWriteCount) &= "	[献立日] [nvarchar](8) NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[納品日] [nvarchar](8) NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[施設番号] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品群] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品コード] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品枝番] [nvarchar](1) NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[使用量単位] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[納品量単位] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g1] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g2] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g3] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g4] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g5] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g1] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g2] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g3] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g4] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g5] [money] NOT NULL "

        dblWkTbl_SQL(intWriteCount) &= ") "

        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWkTbl_zaiko)

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        dblWkTbl_SQL(intWriteCount) = "CREATE TABLE [{0}]( "
        dblWkTbl_SQL(intWriteCount) &= "	[年月日] [nvarchar](8) NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品群] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品コード] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品枝番] [nvarchar](1) NOT NULL "
        dblWkTbl_SQL(intWriteCount) &= ") "
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWDayKS)

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)
        ' The key matches the columns the insert fills. A duplicate in [W_日付] or in the M_食品 rows
        ' selected would make that insert fail.
        dblWkTbl_SQL(intWriteCount) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
        dblWkTbl_SQL(intWriteCount) &= "PRIMARY KEY(年月日, 食品群, 食品コード, 食品枝番)"
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWDayKS)

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        dblWkTbl_SQL(intWriteCount) = "CREATE TABLE [{0}]( "
        dblWkTbl_SQL(intWriteCount) &= "	[納品日] [nvarchar](8) NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品群] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品コード] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品枝番] [nvarchar](1) NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g1] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g2] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g3] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g4] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[購入量g5] [money] NOT NULL "
        dblWkTbl_SQL(intWriteCount) &= ") "
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWkTbl_nhs)

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        ' The grouped insert from [W_献立予定在庫食品] produces one row per delivery day and food, so this
        ' key holds.
        dblWkTbl_SQL(intWriteCount) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
        dblWkTbl_SQL(intWriteCount) &= "PRIMARY KEY(納品日, 食品群, 食品コード, 食品枝番)"
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWkTbl_nhs)

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        dblWkTbl_SQL(intWriteCount) = "CREATE TABLE [{0}]( "
        dblWkTbl_SQL(intWriteCount) &= "	[献立日] [nvarchar](8) NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品群] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品コード] [smallint] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[食品枝番] [nvarchar](1) NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g1] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g2] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g3] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g4] [money] NOT NULL, "
        dblWkTbl_SQL(intWriteCount) &= "	[払出量g5] [money] NOT NULL "
        dblWkTbl_SQL(intWriteCount) &= ") "
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWkTbl_us)

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        dblWkTbl_SQL(intWriteCount) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
        dblWkTbl_SQL(intWriteCount) &= "PRIMARY KEY(献立日, 食品群, 食品コード, 食品枝番)"
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWkTbl_us)

        '【ワークテーブル作成】
        objDb.fncDbExecNoTran(dblWkTbl_SQL, "", Nothing, 1, 10, clsEnum.e_db_kind.Main)

        ' The counter and array are reset so the next batch starts at slot 0 and holds only its
        ' own statements.
        intWriteCount = -1
        dblWkTbl_SQL = Nothing

        Dim strAddSQL As String = ""

        ' Both halves of the UNION share this grouping, so each half gives one row per use day,
        ' delivery day, facility, food and units.
        Dim strGroupBy As String = "GROUP BY KS.使用日, KS.納品日 ,KS.施設番号, KS.食品群, KS.食品コード ,KS.食品枝番, KS.使用量単位 ,KS.納品量単位"

        strAddSQL &= "SELECT KS.使用日 [献立日], KS.納品日 ,KS.施設番号, KS.食品群, KS.食品コード ,KS.食品枝番, KS.使用量単位, KS.納品量単位 " & Environment.NewLine
        ' An issue amount is counted only when SN shows the facility has residents of that
        ' category. Otherwise the CASE adds 0.
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分1=1 THEN 発注量g  ELSE 0 END),2) [払出量g1] " & Environment.NewLine
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分2=1 THEN 発注量g2 ELSE 0 END),2) [払出量g2] " & Environment.NewLine
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分3=1 THEN 発注量g3 ELSE 0 END),2) [払出量g3] " & Environment.NewLine
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分4=1 THEN 発注量g4 ELSE 0 END),2) [払出量g4] " & Environment.NewLine
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分5=1 THEN 発注量g5 ELSE 0 END),2) [払出量g5] " & Environment.NewLine
        ' The delivered amount is converted by the factor chosen by 納品量単位: 0 gives 0, 1 to 4 use
        ' 換算1 to 換算4, and 5 to 8 use ロット換算1 to ロット換算4. Each row is rounded to 4 places and the sum
        ' to 2. For example, 2 × 0.12345 gives 0.2469, which sums to 0.25. Any other unit yields
        ' NULL, which SUM skips.
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分1=1 THEN ROUND(KS.納品量  * CASE 納品量単位 WHEN 0 THEN 0 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 WHEN 5 THEN SH.ロット換算1 WHEN 6 THEN SH.ロット換算2 WHEN 7 THEN SH.ロット換算3 WHEN 8 THEN SH.ロット換算4 END,4) ELSE 0 END),2) [購入量g1] " & Environment.NewLine
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分2=1 THEN ROUND(KS.納品量2 * CASE 納品量単位 WHEN 0 THEN 0 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 WHEN 5 THEN SH.ロット換算1 WHEN 6 THEN SH.ロット換算2 WHEN 7 THEN SH.ロット換算3 WHEN 8 THEN SH.ロット換算4 END,4) ELSE 0 END),2) [購入量g2] " & Environment.NewLine
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分3=1 THEN ROUND(KS.納品量3 * CASE 納品量単位 WHEN 0 THEN 0 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 WHEN 5 THEN SH.ロット換算1 WHEN 6 THEN SH.ロット換算2 WHEN 7 THEN SH.ロット換算3 WHEN 8 THEN SH.ロット換算4 END,4) ELSE 0 END),2) [購入量g3] " & Environment.NewLine
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分4=1 THEN ROUND(KS.納品量4 * CASE 納品量単位 WHEN 0 THEN 0 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 WHEN 5 THEN SH.ロット換算1 WHEN 6 THEN SH.ロット換算2 WHEN 7 THEN SH.ロット換算3 WHEN 8 THEN SH.ロット換算4 END,4) ELSE 0 END),2) [購入量g4] " & Environment.NewLine
        strAddSQL &= ",ROUND(SUM(CASE WHEN SN.入所者区分5=1 THEN ROUND(KS.納品量5 * CASE 納品量単位 WHEN 0 THEN 0 WHEN 1 THEN SH.換算1 WHEN 2 THEN SH.換算2 WHEN 3 THEN SH.換算3 WHEN 4 THEN SH.換算4 WHEN 5 THEN SH.ロット換算1 WHEN 6 THEN SH.ロット換算2 WHEN 7 THEN SH.ロット換算3 WHEN 8 THEN SH.ロット換算4 END,4) ELSE 0 END),2) [購入量g5] " & Environment.NewLine
        ' {0} is left open for a table hint and {1} takes the order group number; both are filled
        ' by the String.Format calls below.
        strAddSQL &= "FROM T_献立予定食品 KS {0}" & Environment.NewLine
        strAddSQL &= "INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 AND SI.発注グループ番号={1} " & Environment.NewLine
        ' SN reduces M_施設入所者 to one row per facility with a 0/1 flag for each category 1 to 5, set
        ' by MAX when any resident row has that category.
        strAddSQL &= "INNER JOIN (SELECT 施設番号 " & Environment.NewLine
        strAddSQL &= "             , MAX(CASE WHEN 入所者区分=1 THEN 1 ELSE 0 END) [入所者区分1] " & Environment.NewLine
        strAddSQL &= "             , MAX(CASE WHEN 入所者区分=2 THEN 1 ELSE 0 END) [入所者区分2] " & Environment.NewLine
        strAddSQL &= "             , MAX(CASE WHEN 入所者区分=3 THEN 1 ELSE 0 END) [入所者区分3] " & Environment.NewLine
        strAddSQL &= "             , MAX(CASE WHEN 入所者区分=4 THEN 1 ELSE 0 END) [入所者区分4] " & Environment.NewLine
        strAddSQL &= "             , MAX(CASE WHEN 入所者区分=5 THEN 1 ELSE 0 END) [入所者区分5] " & Environment.NewLine
        strAddSQL &= "             FROM M_施設入所者 GROUP BY 施設番号) SN ON SI.施設番号=SN.施設番号 " & Environment.NewLine
        strAddSQL &= "INNER JOIN M_食品 SH " & Environment.NewLine
        ' Only foods with 在庫区分=1 enter the stock calculation.
        strAddSQL &= "  ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番=SH.食品枝番 AND SH.在庫区分=1 " & Environment.NewLine

        ' prm_shn_code is group, code and branch separated by tabs. For example, "3<TAB>120<TAB>A"
        ' adds SH.食品群=3, SH.食品コード=120 and SH.食品枝番='A'. Integer.Parse throws on a non-numeric group
        ' or code, and fewer than three parts throws an index error. The branch text also passes
        ' through String.Format again, so it must not contain braces.
        If prm_shn_code.Length > 0 Then
            strAddSQL &= String.Format("	AND SH.食品群={0} AND SH.食品コード={1} AND SH.食品枝番='{2}' ", Integer.Parse(prm_shn_code.Split(vbTab)(0)), Integer.Parse(prm_shn_code.Split(vbTab)(1)), fncSqlLiteralText(prm_shn_code.Split(vbTab)(2))) & Environment.NewLine
        End If

        ' When requested, only foods also listed in the [M_食品] work table are kept.
        If prm_join_shn_wk Then
            strAddSQL &= String.Format("INNER JOIN [{0}] SHW ", strWkTbl_mShoku) & Environment.NewLine
            strAddSQL &= "  ON SH.食品群=SHW.食品群 AND SH.食品コード=SHW.食品コード AND SH.食品枝番=SHW.食品枝番 " & Environment.NewLine
        End If

        ' Fills {1} with the group number while writing "{0}" back, so the template keeps its hint
        ' placeholder for the two uses below.
        strAddSQL = String.Format(strAddSQL, "{0}", prm_hachu_grp_no)

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        dblWkTbl_SQL(intWriteCount) = "INSERT INTO [{0}] " & Environment.NewLine

        '確定済はここまで行う
        dblWkTbl_SQL(intWriteCount) &= String.Format(strAddSQL, "")
        dblWkTbl_SQL(intWriteCount) &= "WHERE KS.使用日 BETWEEN '{1}' AND '{2}' " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= strGroupBy & Environment.NewLine

        '未確定はここまで行う
        dblWkTbl_SQL(intWriteCount) &= "UNION ALL " & Environment.NewLine
        ' The second half takes rows delivered within the range but used after its end, read
        ' through the named index hint. Because the first half needs a use day in range and this
        ' half needs one past the end, no row is counted twice.
        dblWkTbl_SQL(intWriteCount) &= String.Format(strAddSQL, "WITH(INDEX(IDX_T_献立予定食品_6)) ")
        dblWkTbl_SQL(intWriteCount) &= "WHERE KS.納品日 BETWEEN '{1}' AND '{2}' AND KS.使用日>'{2}'" & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= strGroupBy & Environment.NewLine

        ' {1} and {2} are the quoted range bounds. Dates are compared as text, so the bounds must
        ' use the same fixed eight-character form as the nvarchar(8) columns for BETWEEN to follow
        ' date order.
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWkTbl_zaiko, fncSqlLiteralText(prm_term_from), fncSqlLiteralText(prm_term_to))


        '【ワークテーブル作成】
        objDb.fncDbExecNoTran(dblWkTbl_SQL, "", Nothing, 1, 10, clsEnum.e_db_kind.Main)


        intWriteCount = -1
        dblWkTbl_SQL = Nothing

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)
        ' This cross join of each stock food with each date in [W_日付] gives one row per day per
        ' food. That grid is what makes the summary have a row even on days with no activity.
        dblWkTbl_SQL(intWriteCount) = "INSERT INTO [{0}] " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "SELECT 年月日, 食品群, 食品コード, 食品枝番  " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "      FROM M_食品, [{1}] DY  " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "      WHERE 在庫区分=1 " & Environment.NewLine

        ' Uses the same tab-separated food filter as above, so the grid and the aggregated amounts
        ' cover the same single food.
        If prm_shn_code.Length > 0 Then
            dblWkTbl_SQL(intWriteCount) &= String.Format("	AND 食品群={0} AND 食品コード={1} AND 食品枝番='{2}' ", Integer.Parse(prm_shn_code.Split(vbTab)(0)), Integer.Parse(prm_shn_code.Split(vbTab)(1)), fncSqlLiteralText(prm_shn_code.Split(vbTab)(2))) & Environment.NewLine
        End If

        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWDayKS, strWkTblW_YobiDy)

        objDb.fncDbExecNoTran(dblWkTbl_SQL, "", Nothing, 1, 10, clsEnum.e_db_kind.Main)

        intWriteCount = -1
        dblWkTbl_SQL = Nothing

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        ' Purchases are summed per delivery day across facilities and units, because purchases
        ' land on the day they are delivered.
        dblWkTbl_SQL(intWriteCount) = "INSERT INTO [{0}] " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "SELECT KS.納品日, KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= ", SUM([購入量g1]), SUM([購入量g2]), SUM([購入量g3]), SUM([購入量g4]), SUM([購入量g5]) " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "FROM [{1}] KS " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "GROUP BY KS.納品日, KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWkTbl_nhs, strWkTbl_zaiko)

        objDb.fncDbExecNoTran(dblWkTbl_SQL, "", Nothing, 1, 10, clsEnum.e_db_kind.Main)

        intWriteCount = -1
        dblWkTbl_SQL = Nothing

        intWriteCount += 1
        ReDim Preserve dblWkTbl_SQL(intWriteCount)

        ' Issues are summed per menu day, because they leave stock on the day they are used.
        dblWkTbl_SQL(intWriteCount) = "INSERT INTO [{0}] " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "SELECT KS.献立日, KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= ", SUM([払出量g1]), SUM([払出量g2]), SUM([払出量g3]), SUM([払出量g4]), SUM([払出量g5]) " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "FROM [{1}] KS " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) &= "GROUP BY KS.献立日, KS.食品群, KS.食品コード, KS.食品枝番 " & Environment.NewLine
        dblWkTbl_SQL(intWriteCount) = String.Format(dblWkTbl_SQL(intWriteCount), strWkTbl_us, strWkTbl_zaiko)

        objDb.fncDbExecNoTran(dblWkTbl_SQL, "", Nothing, 1, 10, clsEnum.e_db_kind.Main)

        ' Set only once all four intermediate tables exist and are filled. The Finally block drops
        ' them only when this is True, and a failure earlier leaves them for the drops at the
        ' start of the next run.
        blnWkTblWrited = True


        Try

            'データ取得'在庫集計ワークテーブルへ

            '日付分のレコードを作成するため
            dblWkTbl_SQL = Nothing
            ' The collected statement text starts empty, so the final batch holds exactly one
            ' statement.
            intWriteCount = -1

            '繰越があろうとなかろうと追加する
            strCntgNm &= "INSERT INTO [{0}] " & Environment.NewLine

            '在庫の期間が入っている場合
            If prm_kurikosi_ym.Length > 0 Then
                '施設・明細・食品が在庫にある場合
                strCntgNm &= "SELECT 年月日, 食品群, 食品コード, 食品枝番 " & Environment.NewLine
                strCntgNm &= ", 在庫単位 " & Environment.NewLine
                strCntgNm &= ", 0 [購入量g_入所者] " & Environment.NewLine
                strCntgNm &= ", 0 [購入量g_職員] " & Environment.NewLine
                strCntgNm &= ", 0 [払出量g_入所者] " & Environment.NewLine
                strCntgNm &= ", 0 [払出量g_職員] " & Environment.NewLine
                strCntgNm &= ", 在庫量g [在庫調整量] " & Environment.NewLine
                strCntgNm &= ", 備考 " & Environment.NewLine
                strCntgNm &= "FROM T_在庫 " & Environment.NewLine
                ' This fragment is formatted on the spot. Only the {0} in the INSERT line stays
                ' open for the final String.Format.
                strCntgNm &= String.Format("WHERE 発注集計グループ={0} AND 年月日='{1}00' ", prm_hachu_grp_no, fncSqlLiteralText(prm_kurikosi_ym)) & Environment.NewLine

                If prm_shn_code.Length > 0 Then
                    strCntgNm &= String.Format("	AND 食品群={0} AND 食品コード={1} AND 食品枝番='{2}' ", Integer.Parse(prm_shn_code.Split(vbTab)(0)), Integer.Parse(prm_shn_code.Split(vbTab)(1)), fncSqlLiteralText(prm_shn_code.Split(vbTab)(2))) & Environment.NewLine
                End If

                strCntgNm &= "UNION ALL " & Environment.NewLine

            End If

            ' One output row is made per row of [W_食品日別展開]. Purchases are joined by delivery day,
            ' issues by menu day, and stock adjustments by day and order group.
            strCntgNm &= "SELECT DY.年月日, DY.食品群, DY.食品コード, DY.食品枝番 " & Environment.NewLine
            ' 99 marks a day and food with no T_在庫 row for this group. In that case the adjustment
            ' is 0 and the note is an empty string.
            strCntgNm &= ", CASE WHEN ZK.食品群 IS NULL THEN 99 ELSE ZK.在庫単位 END [在庫単位] " & Environment.NewLine
            ' The CASE guard keeps the value 0 when there is no NH row for that day. The ELSE
            ' branch adds the categories gathered from the resident master.
            strCntgNm &= ", CASE WHEN NH.食品群 IS NULL THEN 0 ELSE " & strKonyusHkin1 & " END [購入量g_入所者] " & Environment.NewLine
            strCntgNm &= ", CASE WHEN NH.食品群 IS NULL THEN 0 ELSE " & strKonyusHkin2 & " END [購入量g_職員] " & Environment.NewLine
            strCntgNm &= ", CASE WHEN US.食品群 IS NULL THEN 0 ELSE " & strHaraidasiHkin1 & " END [払出量g_入所者] " & Environment.NewLine
            strCntgNm &= ", CASE WHEN US.食品群 IS NULL THEN 0 ELSE " & strHaraidasiHkin2 & " END [払出量g_職員] " & Environment.NewLine
            strCntgNm &= ", CASE WHEN ZK.食品群 IS NULL THEN 0 ELSE ZK.在庫量g END [在庫調整量] " & Environment.NewLine
            strCntgNm &= ", CASE WHEN ZK.食品群 IS NULL THEN '' ELSE ZK.備考 END [備考] " & Environment.NewLine
            strCntgNm &= String.Format("FROM [{0}] DY ", strWDayKS) & Environment.NewLine
            If prm_join_shn_wk Then
                strCntgNm &= String.Format("	INNER JOIN [{0}] SHW ", strWkTbl_mShoku) & Environment.NewLine
                strCntgNm &= "  ON DY.食品群=SHW.食品群 AND DY.食品コード=SHW.食品コード AND DY.食品枝番=SHW.食品枝番 " & Environment.NewLine
            End If
            strCntgNm &= String.Format("LEFT JOIN [{0}] NH", strWkTbl_nhs)
            strCntgNm &= "  ON DY.年月日=NH.納品日 AND DY.食品群=NH.食品群 AND DY.食品コード=NH.食品コード AND DY.食品枝番=NH.食品枝番 " & Environment.NewLine
            strCntgNm &= String.Format("LEFT JOIN [{0}] US", strWkTbl_us)
            strCntgNm &= "  ON DY.年月日=US.献立日 AND DY.食品群=US.食品群 AND DY.食品コード=US.食品コード AND DY.食品枝番=US.食品枝番 " & Environment.NewLine
            strCntgNm &= "LEFT JOIN T_在庫 ZK  " & Environment.NewLine

            ' {2} is the order group number. It limits stock adjustments to this group, in the
            ' same way the carry-over rows are limited.
            strCntgNm &= "  ON DY.年月日=ZK.年月日 AND DY.食品群=ZK.食品群 AND DY.食品コード=ZK.食品コード AND DY.食品枝番=ZK.食品枝番 AND ZK.発注集計グループ={2} "

            intWriteCount += 1
            ReDim Preserve dblWkTbl_SQL(intWriteCount)
            ' {0} becomes the summary table. The fragments for the date and food tables were
            ' already formatted into the text.
            dblWkTbl_SQL(intWriteCount) = String.Format(strCntgNm, strWkTbl, strWkTblW_YobiDy, prm_hachu_grp_no, prm_term_from, prm_term_to)

            objDb.fncDbExec(dblWkTbl_SQL, "", Nothing, 1, 10, clsEnum.e_db_kind.Main)

        Catch ex As clsShard.ThrowException
            ' An exception already wrapped by this program gets this method added to its route and
            ' is rethrown unchanged. Any other exception is wrapped once with this method's type
            ' and name.
            ex.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod().DeclaringType.ToString(), MethodBase.GetCurrentMethod().Name, "")
        Finally

            ' Only the four intermediate tables are dropped. [W_在庫集計] and [W_日付] are left for the
            ' caller to read.
            If blnWkTblWrited Then
                'ワークテーブルドロップ
                subDropWkTable(strWkTbl_zaiko, "", clsEnum.e_db_kind.Main)
                subDropWkTable(strWDayKS, "", clsEnum.e_db_kind.Main)
                subDropWkTable(strWkTbl_nhs, "", clsEnum.e_db_kind.Main)
                subDropWkTable(strWkTbl_us, "", clsEnum.e_db_kind.Main)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' SQL文字列リテラル内に埋め込む値の単一引用符を二重化する
    ''' </summary>
    Private Shared Function fncSqlLiteralText(ByVal prm_value As String) As String
        ' Nothing becomes an empty string. Otherwise each single quote is doubled, so O'K becomes
        ' O''K and stays inside the quoted SQL literal.
        If prm_value Is Nothing Then
            Return ""
        End If
        Return prm_value.Replace("'", "''")
    End Function


End Class
