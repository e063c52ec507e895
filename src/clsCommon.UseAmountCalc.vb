' Builds the work table W_使用量計算, which holds usage amounts per ingredient for an order group over
' a menu period, or for one facility when prm_sisetu_no_serch is set. subInsUseRyoCalc first fills
' W_料理調理日 with each dish's cooking date and cooking time slot, reading five days past the period
' so that dishes cooked ahead are found. It then moves the period end to the latest menu date
' found there. When fncGetSisetuKijunSsu returns e_kijun_shokusuu.ryouri, the work passes to
' subInsUseRyoCalcRyoSsu; otherwise meal counts are summed into W_食数集計, individually planned meals
' tallied in W_料理人数集計 are optionally subtracted, and portions are multiplied by head counts. The
' work tables must be filled in this order because each INSERT joins the earlier ones; W_料理人数集計,
' W_食数集計 and W_基本食数 are dropped on exit, while W_使用量計算 and W_料理調理日 are left in place.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class clsCommon

    '---------------------------------------------------------------------------------------
    ' Method   : subInsUseRyoCalc
    ' Content  : 使用量計算データワーク処理
    ' Argument : prm_hachu_grp_no : 発注グループ番号（施設番号検索時は施設番号）
    '          : prm_term_from : 期間（自）年月日
    '          : prm_term_to   : 期間（至）年月日
    '          : prm_gyo_cd    : 業者コード
    '          : prm_hachu_kbn : 発注区分
    '          : prm_kojin_kami : 個人献立人数加味区分(False:加味しない,True:加味する)
    '          : prm_sisetu_no_serch : 施設番号検索フラグ
    '          : prm_ryo_ssu_kami : 料理毎食数加味フラグ
    ' Return   : None
    '---------------------------------------------------------------------------------------
    Public Sub subInsUseRyoCalc(ByVal prm_hachu_grp_no As Integer _
                                 , ByVal prm_term_from As String _
                                 , ByVal prm_term_to As String _
                                 , Optional ByVal prm_gyo_cd As String = "" _
                                 , Optional ByVal prm_hachu_kbn As clsEnum.e_hacchu_kbn = -1 _
                                 , Optional ByVal prm_kojin_kami As Boolean = False _
                                 , Optional ByVal prm_sisetu_no_serch As Boolean = False _
                                 , Optional ByVal prm_ryo_ssu_kami As Boolean = True)

        Dim objDb As New clsDbMain
        ' A second clsCommon instance serves fncGetSisetuKijunSsu, subInsUseRyoCalcRyoSsu and
        ' fncGetKojinSyusyokuKami, while fncGetHattyuGrpSisetuNo, subSetBaseSsuWk,
        ' subSetDayWkKojinTbl and subDropWkTable run on this instance.
        Dim V_subInsUseRyoCalc As New clsCommon
        Dim V_clsDay As New clsDate

        Dim strWk As String
        Dim strWk2 As String
        Dim strSelWk As String
        Dim strUpdWk As String
        Dim asSql() As String
        Dim intCnt As Integer
        ' strTargetDayTo is the real end of the range for every query after the cooking-date work
        ' table is built; strAddDayTo is only the widened bound used to fill that table.
        Dim strTargetDayTo As String
        Dim strAddDayTo As String

        Dim intSisetNo() As Integer
        ' blnWkAfterCreDelete becomes True only after the CREATE batch succeeds, so the Finally
        ' block below drops work tables only when they were made in this call.
        Dim blnWkAfterCreDelete As Boolean

        '個人主食マスタに表示順100の主食が1種類の献立を個人化する。(副食のみの献立は加味しない)
        Dim blnKojinKami As Boolean

        'WK
        Dim strUSedRyoWk As String = clsShard.pub_strWkPlace & "W_使用量計算"   '使用量計算
        ' strSymbol is the name of a regular table, with no pub_strWkPlace prefix; it is spliced
        ' with String.Format into both the KSM subquery and the main usage INSERT.
        Dim strSymbol As String = "T_献立予定食品"
        ' W_料理調理日 is emptied and refilled here but never created or dropped, so it must already
        ' exist, and its rows stay after the method ends.
        Dim strRyoTyoriWk As String = clsShard.pub_strWkPlace & "W_料理調理日"  '料理調理日
        strTargetDayTo = ""
        intCnt = -1
        strWk = ""
        ' W_料理人数集計 and W_食数集計 are dropped and recreated with primary keys below; W_基本食数 is filled
        ' by subSetBaseSsuWk and dropped in Finally.
        Dim strRyoSsuWk As String = clsShard.pub_strWkPlace & "W_料理人数集計"   '料理人数集計
        Dim strSsuWk As String = clsShard.pub_strWkPlace & "W_食数集計"         '食数集計
        Dim strKihonWk As String = clsShard.pub_strWkPlace & "W_基本食数"       '基本食数集計
        Dim strKojinWk As String
        Dim dsKesidate As DataTable
        blnWkAfterCreDelete = False

        '献立日から5日先の日付を取得
        strAddDayTo = V_clsDay.fncGetAddDateYYYYMMDD(prm_term_to, 5, DateInterval.Day)

        '----------------------------------------------------------------------------------
        '    料理の仮調理日ワークを作成する
        '----------------------------------------------------------------------------------
        Erase asSql
        ' The same asSql and intCnt pair is reused for each batch: reset to -1, bump, then ReDim
        ' Preserve, so index 0 holds the first statement.
        intCnt = -1

        intCnt = intCnt + 1
        ReDim Preserve asSql(intCnt)
        ' Clearing the cooking-date table before the INSERT means rows from an earlier run cannot
        ' double the join matches later.
        asSql(intCnt) = String.Format("DELETE FROM [{0}]", strRyoTyoriWk)

        ' The DELETE runs as its own batch, so it is finished before the INSERT below is built and
        ' run.
        objDb.fncDbExec(asSql, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

        ' Placeholders: {0} is the group or facility number, {1} and {2} are the quoted date
        ' bounds, {3} is the target table, and {4} and {5} are the numeric values of the
        ' facility-setting and all-weekday enums.
        strWk2 = "INSERT INTO [{3}] " & System.Environment.NewLine
        strWk2 = strWk2 & "SELECT KR.[献立日] ,KR.[施設番号], KR.[時間区分], KR.[食種区分], KR.[献立枝番], KR.[料理番号] " & System.Environment.NewLine
        strWk2 = strWk2 & "      ,KR.[明細数],KR.[調理形態大分類],KR.[調理形態小分類],KR.[料理名],KR.[料理名かな] " & System.Environment.NewLine
        strWk2 = strWk2 & "      ,KR.[食数1], KR.[食数2], KR.[食数3], KR.[食数4], KR.[食数5] " & System.Environment.NewLine
        ' The cooking date stays equal to the menu date when 調理日設定 is 0, or when it asks for the
        ' facility setting and no STD row matches; otherwise it moves back by the day count taken
        ' from STD or from the dish itself. Style 112 formats the result as yyyymmdd. Example: a
        ' direct setting of 2 gives a cooking date two days before 献立日.
        strWk2 = strWk2 & "      ,CASE WHEN KR.調理日設定=0 OR (KR.調理日設定={4} AND STD.施設番号 IS NULL) THEN KR.献立日 ELSE CONVERT(NVARCHAR,DATEADD(day,(case when KR.調理日設定={4} THEN STD.調理日設定 ELSE KR.調理日設定 END)*-1,CONVERT(datetime,KR.献立日)),112) END [調理日] " & System.Environment.NewLine
        ' The cooking time slot follows the same fallback. With the facility setting it takes the
        ' value from the time-slot-0, all-weekday STT row unless that value is 0; otherwise the
        ' dish's own 調理時間区分 is used unless it is 0. In every zero case the menu's 時間区分 is kept.
        strWk2 = strWk2 & "      ,CASE WHEN KR.調理日設定=0 OR (KR.調理日設定={4} AND STT.施設番号 IS NULL) THEN KR.時間区分 " & System.Environment.NewLine
        strWk2 = strWk2 & "            ELSE CASE WHEN KR.調理日設定={4} THEN CASE WHEN STT.調理日設定=0  THEN KR.時間区分 ELSE STT.調理日設定 END " & System.Environment.NewLine
        strWk2 = strWk2 & "                                             ELSE CASE WHEN KR.調理時間区分=0 THEN KR.時間区分 ELSE KR.調理時間区分 END " & System.Environment.NewLine
        strWk2 = strWk2 & "                 END " & System.Environment.NewLine
        strWk2 = strWk2 & "       END [調理時間区分] " & System.Environment.NewLine
        strWk2 = strWk2 & "      ,KR.[料理番号] [調理日内料理番号] " & System.Environment.NewLine
        strWk2 = strWk2 & "      ,KR.[調理指示] " & System.Environment.NewLine
        strWk2 = strWk2 & "FROM T_献立予定料理 KR " & System.Environment.NewLine
        strWk2 = strWk2 & "INNER JOIN M_施設 SI ON KR.施設番号=SI.施設番号 " & System.Environment.NewLine
        ' STD matches the facility, time slot and weekday with an effective date range that covers
        ' the menu date; DATEPART(DW) follows the server's DATEFIRST setting, so 曜日区分 must be
        ' stored in that numbering.
        strWk2 = strWk2 & "LEFT JOIN M_施設調理日設定 STD on KR.施設番号=STD.施設番号 and KR.時間区分=STD.時間区分 AND DATEPART(DW, KR.献立日)= STD.曜日区分 and STD.適用開始日<=KR.献立日 and STD.適用終了日>=KR.献立日" & System.Environment.NewLine
        strWk2 = strWk2 & "LEFT JOIN M_施設調理日設定 STT on KR.施設番号=STT.施設番号 and STT.時間区分=0 AND STT.曜日区分={5} and STT.適用開始日<=KR.献立日 and STT.適用終了日>=KR.献立日 " & System.Environment.NewLine
        ' When searching by facility, prm_hachu_grp_no carries a facility number and is compared
        ' with 施設番号 instead of 発注グループ番号; every later query uses the same switch.
        If prm_sisetu_no_serch = False Then
            strWk2 = strWk2 & "WHERE SI.発注グループ番号={0} AND KR.献立日 BETWEEN '{1}' AND '{2}' " & System.Environment.NewLine
        Else
            strWk2 = strWk2 & "WHERE SI.施設番号={0} AND KR.献立日 BETWEEN '{1}' AND '{2}' " & System.Environment.NewLine
        End If

        ' Single quotes in the date strings are doubled so each stays one SQL literal; the end
        ' bound is strAddDayTo, five days after prm_term_to, so dishes served after the period but
        ' cooked within it are caught. Integer.Parse on the enums yields their numeric values,
        ' which works because Option Strict is Off.
        strWk = String.Format(strWk2 _
                              , prm_hachu_grp_no _
                              , Replace(prm_term_from, "'", "''") _
                              , Replace(strAddDayTo, "'", "''") _
                              , strRyoTyoriWk _
                              , Integer.Parse(clsEnum.e_tyoribi_settei.sisetu) _
                              , Integer.Parse(clsEnum.e_youbi_kbn.all))

        objDb.fncDbExec(New String() {strWk}, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

        '----------------------------------------------------------------------------------
        ' 各献立料理の仮調理日を決定する
        '----------------------------------------------------------------------------------
        '前調理の料理名と調理日内料理番号を更新する
        strUpdWk = "  "
        ' Dishes cooked on another day get ' *前調理' added to their name and a renumbered 調理日内料理番号 =
        ' 4000 + days ahead × 1000 + 時間区分 × 100 + 料理番号. Example: dish 5 in slot 3 cooked two days
        ' early becomes 4000+2000+300+5 = 6305, which sets it apart from same-day dishes that keep
        ' their plain number.
        strUpdWk = "UPDATE [{0}] "
        strUpdWk = strUpdWk & "SET 料理名=料理名+' *前調理' "
        strUpdWk = strUpdWk & "  , 調理日内料理番号=4000+(DATEDIFF(DAY, CONVERT(datetime,調理日),CONVERT(datetime,献立日))*1000)+(時間区分*100)+料理番号 "
        strUpdWk = strUpdWk & "WHERE 献立日<>調理日 "

        strWk = String.Format(strUpdWk, strRyoTyoriWk)

        objDb.fncDbExec(New String() {strWk}, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

        strSelWk = ""
        ' Takes the latest menu date in the cooking-date table, which can be up to five days after
        ' prm_term_to.
        strSelWk = String.Format("SELECT TOP (1) 献立日 FROM [{0}] ORDER BY 献立日 DESC ", strRyoTyoriWk) & System.Environment.NewLine

        dsKesidate = objDb.fncGetQueryData(strSelWk, "", clsEnum.e_db_kind.none)
        Try
            ' If the table is empty the end falls back to prm_term_to; otherwise every later query
            ' runs to the latest menu date found, so menu dates past prm_term_to are included.
            If dsKesidate.Rows.Count > 0 Then
                strTargetDayTo = CStr(dsKesidate.Rows(0)("献立日"))
            Else
                strTargetDayTo = prm_term_to
            End If
        Finally
            ' The Finally block disposes the DataTable whether or not reading the date throws.
            If Not dsKesidate Is Nothing Then dsKesidate.Dispose()
        End Try

        ' The second argument is 0 for a facility search and 1 for an order-group search; only a
        ' result of e_kijun_shokusuu.ryouri goes to subInsUseRyoCalcRyoSsu, which is not given
        ' prm_kojin_kami or prm_ryo_ssu_kami.
        If V_subInsUseRyoCalc.fncGetSisetuKijunSsu(prm_hachu_grp_no, If(prm_sisetu_no_serch = True, 0, 1), "") = clsEnum.e_kijun_shokusuu.ryouri Then
            Call V_subInsUseRyoCalc.subInsUseRyoCalcRyoSsu(prm_hachu_grp_no _
                                                          , prm_term_from _
                                                          , strTargetDayTo _
                                                          , prm_gyo_cd _
                                                          , prm_hachu_kbn _
                                                          , prm_sisetu_no_serch)
        Else
            ' Individual menus are counted only when the caller asks for it and
            ' fncGetKojinSyusyokuKami also returns True for the group.
            blnKojinKami = False
            If prm_kojin_kami Then
                blnKojinKami = V_subInsUseRyoCalc.fncGetKojinSyusyokuKami(prm_hachu_grp_no)
            End If

            '----------------------------------------------------------------------------------
            '　　使用量計算
            '----------------------------------------------------------------------------------
            Call subDropWkTable(strRyoSsuWk, "", clsEnum.e_db_kind.none)
            ' Both drops come before the CREATE TABLE statements below, so a leftover table from
            ' an earlier run cannot make CREATE fail.
            Call subDropWkTable(strSsuWk, "", clsEnum.e_db_kind.none)

            Erase asSql
            intCnt = -1

            intCnt = intCnt + 1

            ReDim Preserve asSql(intCnt)
            ' W_使用量計算 is emptied, never created, here: TRUNCATE on SQL Server, DELETE elsewhere.
            ' It must already exist, and it starts empty, which the headcount INSERT below relies
            ' on.
            If clsShard.pub_DbKind = clsEnum.e_db_kind.sqlsvr Then
                asSql(intCnt) = String.Format("TRUNCATE TABLE [{0}]", strUSedRyoWk)
            Else
                asSql(intCnt) = String.Format("DELETE FROM [{0}]", strUSedRyoWk)
            End If

            intCnt = intCnt + 1
            ReDim Preserve asSql(intCnt)
            ' W_料理人数集計 stores, for each menu key and staple dish number (親料理番号), how many
            ' individual-menu residents fall in each of the five resident categories.
            asSql(intCnt) = "CREATE TABLE [{0}]( "
            asSql(intCnt) = asSql(intCnt) & vbTab & "[施設番号] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[時間区分] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[食種区分] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[献立枝番] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[献立日] [nvarchar](8) NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[親料理番号] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[人数1] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[人数2] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[人数3] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[人数4] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[人数5] [smallint] NOT NULL"
            asSql(intCnt) = asSql(intCnt) & ") "
            asSql(intCnt) = String.Format(asSql(intCnt), strRyoSsuWk)

            intCnt = intCnt + 1
            ReDim Preserve asSql(intCnt)
            ' The primary key matches the GROUP BY of the INSERT that fills this table, so each
            ' menu key and staple dish gets one row.
            asSql(intCnt) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
            asSql(intCnt) = asSql(intCnt) & "PRIMARY KEY( 献立日, 施設番号, 時間区分 , 食種区分, 献立枝番,親料理番号)"
            asSql(intCnt) = String.Format(asSql(intCnt), strRyoSsuWk)

            intCnt = intCnt + 1
            ReDim Preserve asSql(intCnt)
            ' W_食数集計 stores, for each menu key, the base meal count and the scheduled meal count
            ' for each of the five resident categories.
            asSql(intCnt) = "CREATE TABLE [{0}]( "
            asSql(intCnt) = asSql(intCnt) & vbTab & "[施設番号] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[時間区分] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[食種区分] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[献立枝番] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[献立日] [nvarchar](8) NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[基本食数1] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[基本食数2] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[基本食数3] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[基本食数4] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[基本食数5] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[予定食数1] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[予定食数2] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[予定食数3] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[予定食数4] [smallint] NOT NULL,"
            asSql(intCnt) = asSql(intCnt) & vbTab & "[予定食数5] [smallint] NOT NULL"
            asSql(intCnt) = asSql(intCnt) & ") "
            asSql(intCnt) = String.Format(asSql(intCnt), strSsuWk)

            intCnt = intCnt + 1
            ReDim Preserve asSql(intCnt)
            asSql(intCnt) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
            asSql(intCnt) = asSql(intCnt) & "PRIMARY KEY(献立日, 施設番号, 時間区分 , 食種区分, 献立枝番)"
            asSql(intCnt) = String.Format(asSql(intCnt), strSsuWk)

            'ワークテーブルを作成する
            objDb.fncDbExec(asSql, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

            ' Any failure in the statements before this point escapes unwrapped, because the Try
            ' starts below.
            blnWkAfterCreDelete = True

            Try

                ' For a group search the facilities come from fncGetHattyuGrpSisetuNo; for a
                ' facility search a one-element array holds the given number.
                If prm_sisetu_no_serch = False Then
                    intSisetNo = fncGetHattyuGrpSisetuNo(prm_hachu_grp_no)
                Else
                    Dim intSisetNo_Wk(0) As Integer
                    intSisetNo_Wk(0) = prm_hachu_grp_no
                    intSisetNo = intSisetNo_Wk
                End If

                '基本食数マスタの食数を集計する
                Call subSetBaseSsuWk(intSisetNo, prm_term_from, strTargetDayTo, strKihonWk)

                '個人献立人数加味の場合、献立日毎に個人献立予定を作成
                If blnKojinKami = True Then
                    ' The individual-menu rows are set up first, because the INSERT below reads
                    ' the W_個人献立 work table built for the same group and period.
                    Call subSetDayWkKojinTbl(prm_hachu_grp_no, prm_term_from, strTargetDayTo, True, True, True)

                    '個人献立予定ワークから料理内ごとの集計データを作成
                    Erase asSql
                    ' This batch holds two statements that run in array order: individual usage
                    ' rows go into W_使用量計算, then headcounts are summed from those rows into
                    ' W_料理人数集計.
                    intCnt = -1
                    intCnt = intCnt + 1
                    ReDim Preserve asSql(intCnt)

                    ' Inserts one usage row per ingredient of each individual-menu dish, with five
                    ' category headcounts counted from W_個人献立. Each dish is renumbered under the
                    ' day's staple dish from KRM, and 発注登録区分 is taken from the matching planned
                    ' food in KSM.
                    strWk = "INSERT INTO [{0}] " & System.Environment.NewLine
                    strWk = strWk & "SELECT KR.施設番号, KR.時間区分, KR.食種区分, KR.献立枝番, KR.献立日 " & System.Environment.NewLine
                    strWk = strWk & ", (KR.料理連番*1000)+KR.明細番号 [連番] " & System.Environment.NewLine
                    strWk = strWk & ", KR.調理形態大分類, KR.調理形態小分類 " & System.Environment.NewLine
                    ' 料理番号 = staple number × 100 + rank. Example: staple dish 2 with rank 3 gives
                    ' 203, which the headcount INSERT later maps back to 2.
                    strWk = strWk & ", (KRM.主食料理番号*100+KR.料理連番) [料理番号], KR.料理名 " & System.Environment.NewLine
                    strWk = strWk & ", KR.食品群, KR.食品コード, KR.食品枝番 " & System.Environment.NewLine
                    strWk = strWk & ", KR.一人分量単位, KR.一人分量1, KR.一人分量g1 " & System.Environment.NewLine
                    strWk = strWk & ", CASE WHEN KR.一人分量単位=0 THEN 1 ELSE KR.一人分量単位 END [使用量単位] " & System.Environment.NewLine
                    ' The total is in kilograms (grams / 1000) when the food has no master row or
                    ' its unit is 0 or 1; otherwise it is the sum of amounts in the portion's own
                    ' unit. Either way it is rounded to two places.
                    strWk = strWk & ",ROUND(CASE WHEN SH2.食品群 IS NULL OR KR.一人分量単位=0 OR KR.一人分量単位=1 " & System.Environment.NewLine
                    strWk = strWk & "            THEN (使用量g1+使用量g2+使用量g3+使用量g4+使用量g5)/1000 " & System.Environment.NewLine
                    strWk = strWk & "	        ELSE 使用量1+使用量2+使用量3+使用量4+使用量5 END,2) [合計使用量] " & System.Environment.NewLine
                    strWk = strWk & ", KR.使用量g1+KR.使用量g2+KR.使用量g3+KR.使用量g4+KR.使用量g5 [合計使用量g] " & System.Environment.NewLine
                    strWk = strWk & ", KR.使用量g1,KR.使用量g2,KR.使用量g3,KR.使用量g4,KR.使用量g5 " & System.Environment.NewLine
                    strWk = strWk & ", KR.人数1,KR.人数2,KR.人数3,KR.人数4,KR.人数5 " & System.Environment.NewLine
                    strWk = strWk & ", KR.個人主食料理番号 , KR.明細番号 [料理内表示番号] " & System.Environment.NewLine
                    strWk = strWk & ",CASE WHEN KSM.発注登録区分 IS NULL THEN 0 ELSE KSM.発注登録区分 END [発注登録区分] " & System.Environment.NewLine
                    strWk = strWk & ",KRM.主食料理番号 [献立料理番号] ,KR.献立日[使用日], KR.時間区分 [使用時間区分], KR.熱損耗フラグ, KR.切り方コード " & System.Environment.NewLine
                    strWk = strWk & "FROM ( " & System.Environment.NewLine
                    strWk = strWk & "	SELECT A.* " & System.Environment.NewLine
                    ' Grams per category: with unit 0, net grams per person × headcount; otherwise
                    ' portion × headcount × conversion factor. Example: portion 2, factor 50 and 3
                    ' residents give 300 g for 使用量g1, and 6 for 使用量1.
                    strWk = strWk & "	, CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数1, 2) ELSE ROUND(一人分量1 * 人数1 * 換算,2) END [使用量g1] " & System.Environment.NewLine
                    strWk = strWk & "	, CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数2, 2) ELSE ROUND(一人分量1 * 人数2 * 換算,2) END [使用量g2] " & System.Environment.NewLine
                    strWk = strWk & "	, CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数3, 2) ELSE ROUND(一人分量1 * 人数3 * 換算,2) END [使用量g3] " & System.Environment.NewLine
                    strWk = strWk & "	, CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数4, 2) ELSE ROUND(一人分量1 * 人数4 * 換算,2) END [使用量g4] " & System.Environment.NewLine
                    strWk = strWk & "	, CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数5, 2) ELSE ROUND(一人分量1 * 人数5 * 換算,2) END [使用量g5] " & System.Environment.NewLine
                    strWk = strWk & "	, ROUND(一人分量1 * 人数1 ,2) [使用量1], ROUND(一人分量1 * 人数2 ,2) [使用量2] , ROUND(一人分量1 * 人数3 ,2) [使用量3], ROUND(一人分量1 * 人数4 ,2) [使用量4] " & System.Environment.NewLine
                    strWk = strWk & "	, ROUND(一人分量1 * 人数5 ,2) [使用量5] " & System.Environment.NewLine
                    strWk = strWk & "	FROM ( " & System.Environment.NewLine
                    strWk = strWk & "		SELECT KR.* " & System.Environment.NewLine
                    strWk = strWk & "		, RM.料理名,RM.料理番号 [個人主食料理番号],RD.明細番号,RD.食品群, RD.食品コード,RD.食品枝番,RD.一人分量単位,RD.一人分量1,RD.一人分量g1 " & System.Environment.NewLine
                    ' Net grams: with no food master row the stored gram portion is used. With
                    ' unit 0 the gram portion is divided by the share left after 廃棄率, and a rate
                    ' of 100 counts as 0. Units 1 to 4 multiply the portion by 換算1 to 換算4.
                    strWk = strWk & "		, CASE WHEN SH.食品群 IS NULL THEN RD.一人分量g1 " & System.Environment.NewLine
                    strWk = strWk & "					 ELSE CASE 一人分量単位 WHEN 0 THEN ROUND(一人分量g1 / ((100-CASE WHEN SH.廃棄率=100 THEN 0 ELSE SH.廃棄率 END)/100),2) " & System.Environment.NewLine
                    strWk = strWk & "							   WHEN 1 THEN 一人分量1*換算1 WHEN 2 THEN 一人分量1*換算2 WHEN 3 THEN 一人分量1*換算3 " & System.Environment.NewLine
                    strWk = strWk & "							   WHEN 4 THEN 一人分量1*換算4 END END [純一人分量g] " & System.Environment.NewLine
                    ' 換算 is 1 when the food has no master row or the unit is 0; otherwise it is
                    ' the conversion column for the unit. A unit outside 0 to 4 leaves both 換算 and
                    ' 純一人分量g NULL.
                    strWk = strWk & "		, CASE WHEN SH.食品群 IS NULL THEN 1 " & System.Environment.NewLine
                    strWk = strWk & "					 ELSE CASE 一人分量単位 WHEN 0 THEN 1 WHEN 1 THEN 換算1 WHEN 2 THEN 換算2 WHEN 3 THEN 換算3 WHEN 4 THEN 換算4 " & System.Environment.NewLine
                    strWk = strWk & "					 END END [換算] " & System.Environment.NewLine
                    strWk = strWk & "             , RD.熱損耗フラグ, RD.切り方コード " & System.Environment.NewLine
                    strWk = strWk & "		FROM ( " & System.Environment.NewLine
                    strWk = strWk & "			SELECT KK1.施設番号, KK1.時間区分, KK1.食種区分, KK1.献立枝番, KK1.献立日, KK1.調理形態大分類, KK1.調理形態小分類, KK1.料理番号 " & System.Environment.NewLine
                    strWk = strWk & "			, KK1.人数1, KK1.人数2, KK1.人数3, KK1.人数4, KK1.人数5 " & System.Environment.NewLine
                    ' The self join ranks each dish inside its menu key by 調理形態小分類 × 100000 +
                    ' 料理番号: each dish counts the dishes whose key is not larger than its own.
                    ' Example: keys 100003, 100007 and 200001 get ranks 1, 2 and 3.
                    strWk = strWk & "			, COUNT(KK2.料理番号) [料理連番] " & System.Environment.NewLine
                    strWk = strWk & "         FROM ( " & System.Environment.NewLine
                    strWk = strWk & "			  SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 調理形態大分類, 調理形態小分類, 料理番号 " & System.Environment.NewLine
                    ' Each individual-menu row counts once toward the category in 入所者区分, so 人数1 to
                    ' 人数5 are resident counts per category.
                    strWk = strWk & "			  , SUM(CASE WHEN 入所者区分=1 THEN 1 ELSE 0 END) [人数1] " & System.Environment.NewLine
                    strWk = strWk & "			  , SUM(CASE WHEN 入所者区分=2 THEN 1 ELSE 0 END) [人数2] " & System.Environment.NewLine
                    strWk = strWk & "			  , SUM(CASE WHEN 入所者区分=3 THEN 1 ELSE 0 END) [人数3] " & System.Environment.NewLine
                    strWk = strWk & "			  , SUM(CASE WHEN 入所者区分=4 THEN 1 ELSE 0 END) [人数4] " & System.Environment.NewLine
                    strWk = strWk & "			  , SUM(CASE WHEN 入所者区分=5 THEN 1 ELSE 0 END) [人数5] " & System.Environment.NewLine
                    strWk = strWk & "           FROM [{1}] " & System.Environment.NewLine
                    strWk = strWk & "			  GROUP BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 調理形態大分類, 調理形態小分類, 料理番号 " & System.Environment.NewLine
                    strWk = strWk & "         ) KK1 " & System.Environment.NewLine
                    strWk = strWk & "         INNER JOIN ( " & System.Environment.NewLine
                    strWk = strWk & "			  SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 調理形態大分類, 調理形態小分類, 料理番号 " & System.Environment.NewLine
                    strWk = strWk & "           FROM [{1}] " & System.Environment.NewLine
                    strWk = strWk & "			  GROUP BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 調理形態大分類, 調理形態小分類, 料理番号 " & System.Environment.NewLine
                    strWk = strWk & "         ) KK2 " & System.Environment.NewLine
                    strWk = strWk & "         ON KK1.施設番号=KK2.施設番号 AND KK1.時間区分=KK2.時間区分 AND KK1.食種区分=KK2.食種区分 " & System.Environment.NewLine
                    strWk = strWk & "           AND KK1.献立枝番=KK2.献立枝番 AND KK1.献立日=KK2.献立日 " & System.Environment.NewLine
                    strWk = strWk & "           AND ((KK1.調理形態小分類*100000)+KK1.料理番号) >=((KK2.調理形態小分類*100000)+KK2.料理番号) " & System.Environment.NewLine
                    strWk = strWk & "         GROUP BY KK1.施設番号, KK1.時間区分, KK1.食種区分, KK1.献立枝番, KK1.献立日, KK1.調理形態大分類, KK1.調理形態小分類, KK1.料理番号 " & System.Environment.NewLine
                    strWk = strWk & "			, KK1.人数1, KK1.人数2, KK1.人数3, KK1.人数4, KK1.人数5 " & System.Environment.NewLine
                    strWk = strWk & "		) KR " & System.Environment.NewLine
                    ' Dish details come from the master entries with 食種区分 0 and 代替番号 0, joined to
                    ' their detail lines; a dish missing from M_料理 produces no rows.
                    strWk = strWk & "		INNER JOIN M_料理 RM " & System.Environment.NewLine
                    strWk = strWk & "		ON   RM.調理形態大分類=KR.調理形態大分類 AND RM.調理形態小分類=KR.調理形態小分類 " & System.Environment.NewLine
                    strWk = strWk & "		AND RM.食種区分=0 AND RM.代替番号=0 AND RM.料理番号=KR.料理番号 " & System.Environment.NewLine
                    strWk = strWk & "		INNER JOIN M_料理明細 RD " & System.Environment.NewLine
                    strWk = strWk & "		ON   RM.調理形態大分類=RD.調理形態大分類 AND RM.調理形態小分類=RD.調理形態小分類 " & System.Environment.NewLine
                    strWk = strWk & "		AND RM.食種区分=RD.食種区分 AND RM.代替番号=RD.代替番号 AND RM.料理番号=RD.料理番号 " & System.Environment.NewLine
                    strWk = strWk & "		LEFT JOIN M_食品 SH ON SH.食品群=RD.食品群 AND SH.食品コード=RD.食品コード AND SH.食品枝番=RD.食品枝番 " & System.Environment.NewLine
                    strWk = strWk & "	) A " & System.Environment.NewLine
                    strWk = strWk & ") KR " & System.Environment.NewLine

                    ' KRM picks, for each menu key in the period, the lowest 料理番号 whose 調理形態大分類
                    ' has a 小分類 0 entry with 表示順 100. Because this is an INNER JOIN, individual
                    ' rows on days with no such dish are left out.
                    strWk = strWk & "INNER JOIN ( " & System.Environment.NewLine
                    strWk = strWk & "  SELECT KR.施設番号, KR.時間区分, KR.食種区分, KR.献立枝番, KR.献立日 " & System.Environment.NewLine
                    strWk = strWk & "       , MIN(KR.料理番号) [主食料理番号] " & System.Environment.NewLine
                    strWk = strWk & "  FROM T_献立予定料理 KR " & System.Environment.NewLine
                    strWk = strWk & "  INNER JOIN M_調理形態 TK " & System.Environment.NewLine
                    strWk = strWk & "    ON KR.調理形態大分類=TK.調理形態大分類 AND TK.調理形態小分類=0 " & System.Environment.NewLine
                    If prm_sisetu_no_serch = False Then
                        strWk += "  WHERE KR.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={2})  "
                    Else
                        strWk += "  WHERE KR.施設番号={2}  "
                    End If
                    strWk += "    AND KR.献立日 BETWEEN '{3}' AND '{4}'  "
                    strWk = strWk & "    AND TK.表示順=100 " & System.Environment.NewLine
                    strWk = strWk & "  GROUP BY KR.施設番号, KR.時間区分, KR.食種区分, KR.献立枝番, KR.献立日 " & System.Environment.NewLine
                    strWk = strWk & ") KRM " & System.Environment.NewLine
                    strWk = strWk & "ON KRM.施設番号=KR.施設番号 AND KRM.時間区分=KR.時間区分 AND KRM.食種区分=KR.食種区分 " & System.Environment.NewLine
                    strWk = strWk & "AND KRM.献立枝番=KR.献立枝番 AND KRM.献立日=KR.献立日 " & System.Environment.NewLine
                    strWk = strWk & "LEFT JOIN M_食品 SH2 ON KR.食品群=SH2.食品群 AND KR.食品コード=SH2.食品コード AND KR.食品枝番=SH2.食品枝番 " & System.Environment.NewLine

                    ' KSM takes the highest 発注登録区分 among planned foods with the same key, food and
                    ' portion, limited to 食種区分 other than 0 and to a ステータス equal to the numeric
                    ' value of e_jenre_cd.ryouri; when nothing matches, the outer CASE gives 0.
                    strWk = strWk & "LEFT JOIN ( " & System.Environment.NewLine
                    strWk = strWk & "  SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日 " & System.Environment.NewLine
                    strWk = strWk & "       , KS.食品群, KS.食品コード, KS.食品枝番 " & System.Environment.NewLine
                    strWk = strWk & "       , KS.一人分量単位, KS.一人分量1, KS.一人分量g1 " & System.Environment.NewLine
                    strWk = strWk & "       , MAX(KS.発注登録区分) [発注登録区分] " & System.Environment.NewLine
                    strWk = strWk & String.Format("  FROM [{0}] KS ", strSymbol) & System.Environment.NewLine
                    strWk = strWk & "  LEFT JOIN M_食品 SH ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番=SH.食品枝番 " & System.Environment.NewLine
                    If prm_sisetu_no_serch = False Then
                        strWk += "  WHERE KS.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={2})  "
                    Else
                        strWk += "  WHERE KS.施設番号={2} "
                    End If
                    strWk += "    AND KS.献立日 BETWEEN '{3}' AND '{4}'  "
                    strWk = strWk & "    AND KS.ステータス={5} AND KS.食種区分<>0 " & System.Environment.NewLine
                    strWk = strWk & "  GROUP BY KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日 " & System.Environment.NewLine
                    strWk = strWk & "         , KS.食品群, KS.食品コード, KS.食品枝番, KS.一人分量単位, KS.一人分量1, KS.一人分量g1 " & System.Environment.NewLine
                    strWk = strWk & ") KSM " & System.Environment.NewLine
                    strWk = strWk & "ON KSM.施設番号=KR.施設番号 AND KSM.時間区分=KR.時間区分 AND KSM.食種区分=KR.食種区分 " & System.Environment.NewLine
                    strWk = strWk & "AND KSM.献立枝番=KR.献立枝番 AND KSM.献立日=KR.献立日 " & System.Environment.NewLine
                    strWk = strWk & "AND KSM.食品群=KR.食品群 AND KSM.食品コード=KR.食品コード AND KSM.食品枝番=KR.食品枝番 " & System.Environment.NewLine
                    strWk = strWk & "AND KSM.一人分量単位=KR.一人分量単位 AND KSM.一人分量1=KR.一人分量1 AND KSM.一人分量g1=KR.一人分量g1 " & System.Environment.NewLine

                    strKojinWk = clsShard.pub_strWkPlace & "W_個人献立"

                    ' Placeholders: {0} is the usage table, {1} the individual-menu work table,
                    ' {2} the group or facility number, {3} and {4} the quoted date bounds, {5}
                    ' the status value.
                    asSql(intCnt) = String.Format(strWk _
                                                  , strUSedRyoWk _
                                                  , strKojinWk _
                                                  , prm_hachu_grp_no _
                                                  , Replace(prm_term_from, "'", "''") _
                                                  , Replace(strTargetDayTo, "'", "''") _
                                                  , Integer.Parse(clsEnum.e_jenre_cd.ryouri))

                    intCnt = intCnt + 1
                    ReDim Preserve asSql(intCnt)

                    strWk = "INSERT INTO [{0}] " & System.Environment.NewLine
                    strWk = strWk & "SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日 " & System.Environment.NewLine
                    ' Per dish number, MAX collapses that dish's ingredient rows to one headcount;
                    ' then the numbers are cut back to the staple (ROUND with a nonzero third
                    ' argument truncates) and summed. Example: dishes 203 with 2 residents and 204
                    ' with 1 give staple 2 a total of 3.
                    strWk = strWk & ", ROUND(料理番号/100,0,1) [親料理番号] " & System.Environment.NewLine
                    strWk = strWk & ",SUM(人数1) [人数1],SUM(人数2) [人数2],SUM(人数3) [人数3],SUM(人数4) [人数4],SUM(人数5) [人数5] " & System.Environment.NewLine
                    strWk = strWk & "FROM ( " & System.Environment.NewLine
                    strWk = strWk & "  SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号 " & System.Environment.NewLine
                    strWk = strWk & "  ,MAX(人数1) [人数1],MAX(人数2) [人数2],MAX(人数3) [人数3],MAX(人数4) [人数4],MAX(人数5) [人数5] " & System.Environment.NewLine
                    strWk = strWk & "  FROM [{1}] " & System.Environment.NewLine
                    strWk = strWk & "  GROUP BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号 " & System.Environment.NewLine
                    strWk = strWk & "  ) UCSUM " & System.Environment.NewLine
                    strWk = strWk & "GROUP BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, ROUND(料理番号/100,0,1) " & System.Environment.NewLine

                    asSql(intCnt) = String.Format(strWk, strRyoSsuWk, strUSedRyoWk)

                    ' This must run before the general INSERT below; otherwise the headcount total
                    ' would also read the general rows.
                    objDb.fncDbExec(asSql, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

                End If

                '食　数　集　計
                strWk = String.Format("INSERT INTO [{0}] ", strSsuWk) & System.Environment.NewLine
                ' One row per menu key: for each resident category of the facility, base counts
                ' come from the matching W_基本食数 row and scheduled counts from T_食数予定, with a
                ' missing match counted as 0.
                strWk = strWk & "      SELECT KY.施設番号, KY.時間区分, KY.食種区分, KY.献立枝番, KY.献立日   " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=1 THEN SK.人数 ELSE 0 END END) [基本食数1] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=2 THEN SK.人数 ELSE 0 END END) [基本食数2] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=3 THEN SK.人数 ELSE 0 END END) [基本食数3] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=4 THEN SK.人数 ELSE 0 END END) [基本食数4] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SK.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=5 THEN SK.人数 ELSE 0 END END) [基本食数5] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=1 THEN SY.人数 ELSE 0 END END) [予定食数1] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=2 THEN SY.人数 ELSE 0 END END) [予定食数2] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=3 THEN SY.人数 ELSE 0 END END) [予定食数3] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=4 THEN SY.人数 ELSE 0 END END) [予定食数4] " & System.Environment.NewLine
                strWk = strWk & "      , SUM(CASE WHEN SY.施設番号 IS NULL THEN 0 ELSE CASE WHEN SN.入所者区分=5 THEN SY.人数 ELSE 0 END END) [予定食数5] " & System.Environment.NewLine
                strWk = strWk & "      FROM T_献立予定 KY " & System.Environment.NewLine
                strWk = strWk & "      INNER JOIN M_施設 SI ON KY.施設番号=SI.施設番号 " & System.Environment.NewLine
                strWk = strWk & "      INNER JOIN M_施設入所者 SN ON KY.施設番号=SN.施設番号 " & System.Environment.NewLine
                strWk = strWk & "      LEFT JOIN T_食数予定 SY " & System.Environment.NewLine
                strWk = strWk & "		    ON KY.施設番号=SY.施設番号 AND KY.時間区分=SY.時間区分 AND KY.食種区分=SY.食種区分 AND KY.献立枝番=SY.献立枝番 AND KY.献立日=SY.献立日 " & System.Environment.NewLine
                ' Only facility-wide scheduled counts (学年番号 0 and クラス番号 0) count, matched to the
                ' category through 設定区分.
                strWk = strWk & "	       AND SY.学年番号=0 AND SY.クラス番号=0 AND SN.入所者区分=SY.設定区分 " & System.Environment.NewLine
                ' SKB and SKB2 keep the latest 適応開始日 not after the menu date. Example: starts A <
                ' B, both on or before 献立日: the SKB=A row finds SKB2=B and is filtered out, so
                ' only B remains. A facility with no base rows keeps a NULL SKB and adds 0.
                strWk = strWk & "      LEFT JOIN (SELECT DISTINCT 適応開始日, 施設番号 FROM [{3}]) SKB " & System.Environment.NewLine
                strWk = strWk & "		    ON KY.献立日>=SKB.適応開始日 " & System.Environment.NewLine
                strWk = strWk & "		    AND KY.施設番号=SKB.施設番号 " & System.Environment.NewLine
                strWk = strWk & "      LEFT JOIN (SELECT DISTINCT 適応開始日, 施設番号 FROM [{3}]) SKB2 " & System.Environment.NewLine
                strWk = strWk & "		    ON KY.献立日>=SKB2.適応開始日 " & System.Environment.NewLine
                strWk = strWk & "	       AND SKB.適応開始日<SKB2.適応開始日 " & System.Environment.NewLine
                strWk = strWk & "		   AND KY.施設番号=SKB2.施設番号 " & System.Environment.NewLine
                ' The base count must match the effective start date, menu key, category and
                ' weekday of the menu date.
                strWk = strWk & "      LEFT JOIN [{3}] SK " & System.Environment.NewLine
                strWk = strWk & "		    ON SKB.適応開始日=SK.適応開始日 AND KY.施設番号=SK.施設番号 AND KY.時間区分=SK.時間区分 AND KY.食種区分=SK.食種区分 AND KY.献立枝番=SK.献立枝番 " & System.Environment.NewLine
                strWk = strWk & "	       AND SN.入所者区分=SK.設定区分 AND DATEPART(DW, KY.献立日)= SK.曜日区分 " & System.Environment.NewLine
                If prm_sisetu_no_serch = False Then
                    strWk = strWk & "      WHERE SI.発注グループ番号={0} AND KY.献立日 BETWEEN '{1}' AND '{2}' " & System.Environment.NewLine
                Else
                    strWk = strWk & "      WHERE SI.施設番号={0} AND KY.献立日 BETWEEN '{1}' AND '{2}' " & System.Environment.NewLine
                End If

                strWk = strWk & "        AND SKB2.適応開始日 IS NULL " & System.Environment.NewLine
                strWk = strWk & "      GROUP BY KY.施設番号, KY.時間区分, KY.食種区分, KY.献立枝番, KY.献立日 " & System.Environment.NewLine

                ' {3} is W_基本食数, which is why subSetBaseSsuWk has to run earlier.
                strWk = String.Format(strWk _
                                      , prm_hachu_grp_no _
                                      , Replace(prm_term_from, "'", "''") _
                                      , Replace(strTargetDayTo, "'", "''") _
                                      , strKihonWk)

                '食数集計データを作成
                objDb.fncDbExec(New String() {strWk}, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

                '----------------------------------------------------------------------------------
                '　　個人化マスタによる人数入力値変更
                '----------------------------------------------------------------------------------
                strWk = String.Format("INSERT INTO [{0}] ", strUSedRyoWk) & System.Environment.NewLine
                ' Inserts the usage rows for general meals: the meal count for each dish less its
                ' individual count, times each ingredient's portion, dated by cooking date and
                ' cooking time slot from W_料理調理日.
                strWk = strWk & "SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番  " & System.Environment.NewLine
                strWk = strWk & "	,調理形態大分類, 調理形態小分類 " & System.Environment.NewLine
                If blnKojinKami Then
                    ' With individual menus counted, a same-day dish with no individual residents
                    ' gets its number × 100, matching the staple × 100 + rank numbers of the
                    ' individual rows; dishes cooked ahead keep their 4000-range number.
                    strWk = strWk & ",CASE WHEN (個人食数1+個人食数2+個人食数3+個人食数4+個人食数5)=0 AND 献立日=調理日 THEN 料理番号*100 ELSE 料理番号 END [料理番号] " & System.Environment.NewLine
                Else
                    strWk = strWk & ",料理番号 " & System.Environment.NewLine
                End If
                strWk = strWk & "	,料理名 " & System.Environment.NewLine
                strWk = strWk & "	,食品群, 食品コード, 食品枝番, 一人分量単位, 一人分量 , 一人分量g, 使用量単位 " & System.Environment.NewLine
                ' 食品マスタ存在フラグ plays the part that the SH2 NULL check plays in the individual
                ' INSERT: no master row, or unit 0 or 1, gives kilograms from grams.
                strWk = strWk & "	,ROUND(CASE WHEN 食品マスタ存在フラグ=0 OR 一人分量単位=0 OR 一人分量単位=1 THEN (使用量g1+使用量g2+使用量g3+使用量g4+使用量g5)/1000 " & System.Environment.NewLine
                strWk = strWk & "		        ELSE 使用量1+使用量2+使用量3+使用量4+使用量5 END,2) [合計使用量] " & System.Environment.NewLine
                strWk = strWk & "	,使用量g1+使用量g2+使用量g3+使用量g4+使用量g5 [合計使用量g]  " & System.Environment.NewLine
                strWk = strWk & "	,使用量g1,使用量g2,使用量g3,使用量g4,使用量g5  " & System.Environment.NewLine
                strWk = strWk & "	,人数1, 人数2, 人数3, 人数4 , 人数5 " & System.Environment.NewLine
                ' General rows always store 0 in 個人主食料理番号; individual rows store the M_料理 number
                ' there.
                strWk = strWk & " ,0 [個人主食料理番号] ,料理内表示番号, 発注登録区分 " & System.Environment.NewLine
                ' Usage dates and time slots come from the cooking-date table, so a dish cooked
                ' ahead is recorded on the day it is cooked.
                strWk = strWk & " ,献立料理番号 ,調理日 [使用日], 調理時間区分 [使用時間区分], 熱損耗フラグ, 切り方コード " & System.Environment.NewLine
                strWk = strWk & "FROM ( " & System.Environment.NewLine
                strWk = strWk & "	SELECT B.* " & System.Environment.NewLine
                ' Each category's amount is 0 when its remaining headcount is 0; otherwise it uses
                ' the same formulas as the individual rows, with the planned 一人分量1.
                strWk = strWk & "		   , CASE WHEN 人数1>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数1,2) ELSE ROUND(一人分量 * 人数1 * 換算,2) END ELSE 0 END [使用量g1] " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数2>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数2,2) ELSE ROUND(一人分量 * 人数2 * 換算,2) END ELSE 0 END [使用量g2] " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数3>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数3,2) ELSE ROUND(一人分量 * 人数3 * 換算,2) END ELSE 0 END [使用量g3] " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数4>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数4,2) ELSE ROUND(一人分量 * 人数4 * 換算,2) END ELSE 0 END [使用量g4] " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数5>0 THEN CASE 一人分量単位 WHEN 0 THEN ROUND(純一人分量g * 人数5,2) ELSE ROUND(一人分量 * 人数5 * 換算,2) END ELSE 0 END [使用量g5] " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数1>0 THEN ROUND(一人分量 * 人数1,2) ELSE 0 END [使用量1]   " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数2>0 THEN ROUND(一人分量 * 人数2,2) ELSE 0 END [使用量2]   " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数3>0 THEN ROUND(一人分量 * 人数3,2) ELSE 0 END [使用量3]   " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数4>0 THEN ROUND(一人分量 * 人数4,2) ELSE 0 END [使用量4]   " & System.Environment.NewLine
                strWk = strWk & "		   , CASE WHEN 人数5>0 THEN ROUND(一人分量 * 人数5,2) ELSE 0 END [使用量5]   " & System.Environment.NewLine
                strWk = strWk & "	FROM ( " & System.Environment.NewLine
                strWk = strWk & "		SELECT A.*  " & System.Environment.NewLine
                ' Remaining headcount = meal count minus individual count, never below 0. Example:
                ' 40 meals with 3 individual gives 37; 3 meals with 5 individual gives 0.
                strWk = strWk & "		, CASE WHEN 食数1-個人食数1>0 THEN 食数1-個人食数1 ELSE 0 END [人数1] " & System.Environment.NewLine
                strWk = strWk & "		, CASE WHEN 食数2-個人食数2>0 THEN 食数2-個人食数2 ELSE 0 END [人数2] " & System.Environment.NewLine
                strWk = strWk & "		, CASE WHEN 食数3-個人食数3>0 THEN 食数3-個人食数3 ELSE 0 END [人数3] " & System.Environment.NewLine
                strWk = strWk & "		, CASE WHEN 食数4-個人食数4>0 THEN 食数4-個人食数4 ELSE 0 END [人数4] " & System.Environment.NewLine
                strWk = strWk & "		, CASE WHEN 食数5-個人食数5>0 THEN 食数5-個人食数5 ELSE 0 END [人数5] " & System.Environment.NewLine
                strWk += "		FROM ( "
                strWk = strWk & "		   SELECT KS.施設番号, KS.時間区分, KS.食種区分, KS.献立枝番, KS.献立日, KS.連番 " & System.Environment.NewLine
                ' 料理番号 is the renumbered 調理日内料理番号 from W_料理調理日, and the planned dish number is
                ' kept as 献立料理番号.
                strWk = strWk & "				, KS.料理番号 [献立料理番号], RT.調理日内料理番号 [料理番号], KS.食品群, KS.食品コード, KS.食品枝番, KS.一人分量1 [一人分量], KS.一人分量g1 [一人分量g] " & System.Environment.NewLine
                ' A NULL unit is treated as 0, the gram-based branch.
                strWk = strWk & "				, CASE WHEN KS.一人分量単位 IS NULL THEN 0 ELSE KS.一人分量単位 END [一人分量単位]  " & System.Environment.NewLine
                strWk = strWk & "				, KS.使用量単位, KS.料理内表示番号, KS.発注登録区分 " & System.Environment.NewLine
                strWk = strWk & "				, CASE WHEN SH.食品群 IS NULL THEN 0 ELSE 1 END [食品マスタ存在フラグ] " & System.Environment.NewLine
                strWk = strWk & "				, CASE WHEN SH.食品群 IS NULL THEN KS.一人分量g1 ELSE CASE KS.一人分量単位 WHEN 0 THEN ROUND(KS.一人分量g1 / ((100-CASE WHEN SH.廃棄率=100 THEN 0 ELSE SH.廃棄率 END)/100),2) " & System.Environment.NewLine
                strWk = strWk & "										  WHEN 1 THEN KS.一人分量1*換算1 WHEN 2 THEN KS.一人分量1*換算2  WHEN 3 THEN KS.一人分量1*換算3  WHEN 4 THEN KS.一人分量1*換算4 END END [純一人分量g]  " & System.Environment.NewLine
                strWk = strWk & "				, CASE WHEN SH.食品群 IS NULL THEN 1 ELSE CASE KS.一人分量単位 WHEN 0 THEN 1 WHEN 1 THEN 換算1 WHEN 2 THEN 換算2 WHEN 3 THEN 換算3 WHEN 4 THEN 換算4 END END [換算]  " & System.Environment.NewLine
                ' Individual counts come from W_料理人数集計 only for the dish whose number equals a
                ' staple number; every other dish, and every run without individual menus,
                ' subtracts 0.
                strWk = strWk & "				, CASE WHEN UC.施設番号 IS NULL THEN 0 ELSE UC.人数1 END [個人食数1] " & System.Environment.NewLine
                strWk = strWk & "				, CASE WHEN UC.施設番号 IS NULL THEN 0 ELSE UC.人数2 END [個人食数2] " & System.Environment.NewLine
                strWk = strWk & "				, CASE WHEN UC.施設番号 IS NULL THEN 0 ELSE UC.人数3 END [個人食数3] " & System.Environment.NewLine
                strWk = strWk & "			    , CASE WHEN UC.施設番号 IS NULL THEN 0 ELSE UC.人数4 END [個人食数4] " & System.Environment.NewLine
                strWk = strWk & "				, CASE WHEN UC.施設番号 IS NULL THEN 0 ELSE UC.人数5 END [個人食数5] " & System.Environment.NewLine
                If prm_ryo_ssu_kami Then
                    ' A meal count is 0 when the menu has no calendar row with 実施フラグ 1 or the
                    ' facility has no residents in that category. Otherwise a dish with 料理毎食数設定フラグ
                    ' set uses its own 食数n, and all others use base plus scheduled counts from
                    ' W_食数集計.
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者1=0 THEN 0 ELSE CASE WHEN KR.料理毎食数設定フラグ=0 THEN SU.基本食数1+SU.予定食数1 ELSE KR.食数1 END END [食数1] " & System.Environment.NewLine
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者2=0 THEN 0 ELSE CASE WHEN KR.料理毎食数設定フラグ=0 THEN SU.基本食数2+SU.予定食数2 ELSE KR.食数2 END END [食数2] " & System.Environment.NewLine
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者3=0 THEN 0 ELSE CASE WHEN KR.料理毎食数設定フラグ=0 THEN SU.基本食数3+SU.予定食数3 ELSE KR.食数3 END END [食数3] " & System.Environment.NewLine
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者4=0 THEN 0 ELSE CASE WHEN KR.料理毎食数設定フラグ=0 THEN SU.基本食数4+SU.予定食数4 ELSE KR.食数4 END END [食数4] " & System.Environment.NewLine
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者5=0 THEN 0 ELSE CASE WHEN KR.料理毎食数設定フラグ=0 THEN SU.基本食数5+SU.予定食数5 ELSE KR.食数5 END END [食数5] " & System.Environment.NewLine
                Else
                    ' When prm_ryo_ssu_kami is False, per-dish counts are ignored and base plus
                    ' scheduled counts are always used.
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者1=0 THEN 0 ELSE SU.基本食数1+SU.予定食数1 END [食数1] " & System.Environment.NewLine
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者2=0 THEN 0 ELSE SU.基本食数2+SU.予定食数2 END [食数2] " & System.Environment.NewLine
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者3=0 THEN 0 ELSE SU.基本食数3+SU.予定食数3 END [食数3] " & System.Environment.NewLine
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者4=0 THEN 0 ELSE SU.基本食数4+SU.予定食数4 END [食数4] " & System.Environment.NewLine
                    strWk = strWk & "				, CASE WHEN KC.施設番号 IS NULL OR SN.入所者5=0 THEN 0 ELSE SU.基本食数5+SU.予定食数5 END [食数5] " & System.Environment.NewLine
                End If
                strWk = strWk & "				, KR.調理形態大分類, KR.調理形態小分類 " & System.Environment.NewLine
                strWk = strWk & "             , RT.料理名 " & System.Environment.NewLine
                strWk = strWk & "             , RT.調理日, RT.調理時間区分, KS.熱損耗フラグ, KS.切り方コード " & System.Environment.NewLine
                strWk = strWk & String.Format("  FROM [{0}] KS ", strSymbol) & System.Environment.NewLine
                strWk = strWk & "		  INNER JOIN M_施設 SI ON KS.施設番号=SI.施設番号 " & System.Environment.NewLine
                ' SN pivots the facility's resident categories into 1/0 flags, one row per
                ' facility.
                strWk = strWk & "		  INNER JOIN (SELECT 施設番号, MAX(CASE WHEN 入所者区分=1 THEN 1 ELSE 0 END) [入所者1] " & System.Environment.NewLine
                strWk = strWk & "		                             , MAX(CASE WHEN 入所者区分=2 THEN 1 ELSE 0 END) [入所者2] " & System.Environment.NewLine
                strWk = strWk & "		                             , MAX(CASE WHEN 入所者区分=3 THEN 1 ELSE 0 END) [入所者3] " & System.Environment.NewLine
                strWk = strWk & "		                             , MAX(CASE WHEN 入所者区分=4 THEN 1 ELSE 0 END) [入所者4] " & System.Environment.NewLine
                strWk = strWk & "		                             , MAX(CASE WHEN 入所者区分=5 THEN 1 ELSE 0 END) [入所者5] " & System.Environment.NewLine
                strWk = strWk & "		              FROM M_施設入所者 " & System.Environment.NewLine
                strWk = strWk & "		              GROUP BY 施設番号 ) SN " & System.Environment.NewLine
                strWk = strWk & "		              ON SI.施設番号=SN.施設番号 " & System.Environment.NewLine
                strWk = strWk & "       INNER JOIN T_献立予定料理 KR " & System.Environment.NewLine
                strWk = strWk & "       ON KR.施設番号 = KS.施設番号 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.時間区分 = KS.時間区分 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.食種区分 = KS.食種区分 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.献立枝番 = KS.献立枝番 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.献立日   = KS.献立日 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.料理番号 = KS.料理番号 " & System.Environment.NewLine
                ' The INNER JOINs to W_料理調理日 and W_食数集計 drop any planned food whose dish or menu
                ' key has no row in those work tables.
                strWk = strWk & String.Format("INNER JOIN [{0}] RT ", strRyoTyoriWk) & System.Environment.NewLine
                strWk = strWk & "       ON KR.施設番号 = RT.施設番号 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.時間区分 = RT.時間区分 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.食種区分 = RT.食種区分 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.献立枝番 = RT.献立枝番 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.献立日   = RT.献立日 " & System.Environment.NewLine
                strWk = strWk & "         AND KR.料理番号 = RT.料理番号 " & System.Environment.NewLine
                strWk = strWk & String.Format("INNER JOIN [{0}] SU ", strSsuWk) & System.Environment.NewLine
                strWk = strWk & "		  ON SU.施設番号 = KS.施設番号 " & System.Environment.NewLine
                strWk = strWk & "			AND SU.時間区分 = KS.時間区分 " & System.Environment.NewLine
                strWk = strWk & "			AND SU.食種区分 = KS.食種区分 " & System.Environment.NewLine
                strWk = strWk & "			AND SU.献立枝番 = KS.献立枝番 " & System.Environment.NewLine
                strWk = strWk & "			AND SU.献立日   = KS.献立日 " & System.Environment.NewLine
                ' The calendar is matched with 時間区分 0, so the flag applies to the menu key as a
                ' whole, for every time slot.
                strWk = strWk & "		  LEFT JOIN T_献立カレンダー KC " & System.Environment.NewLine
                strWk = strWk & "		  ON KC.施設番号 = KS.施設番号 " & System.Environment.NewLine
                strWk = strWk & "			AND KC.時間区分 = 0 " & System.Environment.NewLine
                strWk = strWk & "			AND KC.食種区分 = KS.食種区分 " & System.Environment.NewLine
                strWk = strWk & "			AND KC.献立枝番 = KS.献立枝番 " & System.Environment.NewLine
                strWk = strWk & "			AND KC.献立日   = KS.献立日 " & System.Environment.NewLine
                strWk = strWk & "			AND KC.実施フラグ=1 " & System.Environment.NewLine
                strWk = strWk & String.Format("  LEFT JOIN [{0}] UC ", strRyoSsuWk) & System.Environment.NewLine
                strWk = strWk & "		  ON KS.施設番号 = UC.施設番号 " & System.Environment.NewLine
                strWk = strWk & "			AND KS.時間区分 = UC.時間区分 " & System.Environment.NewLine
                strWk = strWk & "		    AND KS.食種区分 = UC.食種区分 " & System.Environment.NewLine
                strWk = strWk & "			AND KS.献立枝番 = UC.献立枝番 " & System.Environment.NewLine
                strWk = strWk & "			AND KS.献立日   = UC.献立日 " & System.Environment.NewLine
                strWk = strWk & "			AND KS.料理番号 = UC.親料理番号 " & System.Environment.NewLine
                strWk = strWk & "		  LEFT JOIN M_食品 SH ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番=SH.食品枝番 " & System.Environment.NewLine
                If prm_sisetu_no_serch = False Then
                    ' Only planned foods with ロット番号 0 and a date inside the widened period are
                    ' read.
                    strWk = strWk & "       WHERE SI.発注グループ番号={0} AND KS.献立日 BETWEEN '{1}' AND '{2}' AND KS.ロット番号=0 " & System.Environment.NewLine
                Else
                    strWk = strWk & "       WHERE SI.施設番号={0} AND KS.献立日 BETWEEN '{1}' AND '{2}' AND KS.ロット番号=0 " & System.Environment.NewLine
                End If
                ' Only the two statuses seisiti and kyoyou count.
                strWk += String.Format("  AND KS.ステータス IN({0},{1}) " _
                                       , Integer.Parse(clsEnum.e_kojin_mst_status.seisiti) _
                                       , Integer.Parse(clsEnum.e_kojin_mst_status.kyoyou))
                ' When a vendor code is given, foods with no order registration (発注登録区分 0) are
                ' kept alongside that vendor's foods; the code's quotes are doubled.
                strWk = strWk & If(prm_gyo_cd.Length > 0, "  AND (KS.発注登録区分=0 OR KS.発注業者コード='" & Replace(prm_gyo_cd, "'", "''") & "')", "") & System.Environment.NewLine
                ' The order-class filter applies only when prm_hachu_kbn is 0 or more; because it
                ' tests SH in the WHERE clause, foods with no master row are then left out.
                strWk += If(CInt(prm_hachu_kbn) < 0, "", "  AND SH.発注区分=" & CStr(CInt(prm_hachu_kbn)))
                strWk += "      ) A"
                strWk = strWk & "    ) B" & System.Environment.NewLine
                strWk = strWk & ") C" & System.Environment.NewLine

                ' Only {0} to {2} remain at this point; the table names were already formatted in
                ' where each join was added.
                strWk = String.Format(strWk _
                                      , prm_hachu_grp_no _
                                      , Replace(prm_term_from, "'", "''") _
                                      , Replace(strTargetDayTo, "'", "''"))

                'データを挿入する
                objDb.fncDbExec(New String() {strWk}, "", Nothing, 1, 10, clsEnum.e_db_kind.none)

                '----------------------------------------------------------------------------------

            Catch thrwEx As clsShard.ThrowException
                ' A ThrowException from below gets this type and method added to its route and is
                ' rethrown unchanged.
                thrwEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name)
                Throw
            Catch ex As Exception
                ' Any other exception is wrapped in a ThrowException that carries its message, the
                ' original exception, and this type and method.
                Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Finally
                ' The three work tables are dropped on both success and failure; W_使用量計算 is not
                ' dropped, because it holds the result.
                If blnWkAfterCreDelete Then
                    'ワークテーブル削除
                    Call subDropWkTable(strRyoSsuWk, "", clsEnum.e_db_kind.none)
                    Call subDropWkTable(strSsuWk, "", clsEnum.e_db_kind.none)
                    Call subDropWkTable(strKihonWk, "", clsEnum.e_db_kind.none)
                End If
            End Try

        End If
        '----------------------------------------------------------------------------------

    End Sub

End Class
