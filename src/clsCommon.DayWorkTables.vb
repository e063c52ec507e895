' Helper routines on clsCommon for quantity conversion, a default folder path, temp-file cleanup,
' a tax-rate comparison and, mainly, filling per-day work tables in the main database.
' subSetDayWkKojinTbl drives the largest flow: it calls subSetDayWkTbl to fill W_日付 with one row
' per day, rebuilds W_個人履歴 from those days, fills W_個人献立 from it, clears dish numbers that have no
' M_料理 match and finally drops W_個人履歴. Every work table name starts with pub_strWkPlace, so both
' routines must see the same prefix. SQL statements are gathered into string arrays and sent in
' batches through clsDbMain.fncDbExec, and errors reach the caller as ThrowException.
Imports ComCalLib.clsEnum
Imports System.Text
Imports FarPoint.Win.Spread
Imports ComCalLib.clsShard
Imports System.Reflection.MethodBase

Partial Public Class clsCommon

    '関数名：subArrayRemove
    '機能　：配列から指定位置の要素を削除する
    '返値　：なし
    '引数　：ByRef TargetArray() As String
    '      ：ByVal deleteIndex As Integer
    '備考　：
    Public Sub subArrayRemove(ByRef TargetArray() As String, ByVal deleteIndex As Integer)
        ' Shifts every element after deleteIndex one slot left; Array.Copy handles the overlapping
        ' source and target correctly. For {"a","b","c","d"} and index 1, two elements are copied,
        ' giving {"a","c","d","d"}.
        Array.Copy(TargetArray, deleteIndex + 1, TargetArray, deleteIndex, TargetArray.Length - deleteIndex - 1)
        ' Drops the now duplicated last slot, so the example ends as {"a","c","d"}; deleting the
        ' last index copies nothing and only truncates.
        ReDim Preserve TargetArray(TargetArray.Length - 2)
    End Sub

    '関数名：fncGetBtoG
    '機能　：梱数からグラム換算を行う
    '返値　：0以下の場合は空白
    '引数　：prm_bun：大、中、小分量換算入数
    '      　prm_kanzan：大、中、小分量換算値
    '備考　：
    Public Function fncGetBtoG(ByVal prm_bun As Decimal, ByVal prm_kanzan As Decimal) As Decimal
        Dim fncRtn As Decimal = 0D

        ' No range check is made here: zero or negative inputs flow straight through, e.g. 3 ×
        ' 250.5 gives 751.5 before the fncHasuShori call with mode sisyagonyu and 2.
        fncRtn = prm_bun * prm_kanzan
        fncRtn = fncHasuShori(e_hasu_mode.sisyagonyu, fncRtn, 2)
        Return fncRtn

    End Function

    '関数名：fncGetGtoB
    '機能　：グラムから梱数換算を行う
    '返値　：0以下の場合は空白
    '引数　：prm_g：グラム
    '      　prm_kanzan：大、中、小分量換算値
    '備考　：
    Public Function fncGetGtoB(ByVal prm_g As Decimal, ByVal prm_kanzan As Decimal, _
                               Optional ByVal prm_blnGMinus As Boolean = False) As Decimal
        Dim fncRtn As Decimal = 0D

        ' Non-positive grams return 0 unless prm_blnGMinus is set. With the flag set, -500 g over
        ' 250 gives -2.
        If prm_g > 0D OrElse prm_blnGMinus Then
            ' A conversion value of zero or below returns 0 rather than dividing; 1000 over 300
            ' gives 3.333… before fncHasuShori.
            If prm_kanzan > 0 Then
                fncRtn = prm_g / prm_kanzan
                fncRtn = fncHasuShori(e_hasu_mode.sisyagonyu, fncRtn, 2)
            End If
        End If

        Return fncRtn

    End Function

    '関数名：fncGetDefaltDispPath
    '機能　：デフォルト表示、保存パスを返す
    '返値　：表示パス
    '引数　：
    '備考　：
    Public Function fncGetDefaltDispPath(Optional ByVal prm_type As Integer = 0) As String
        Dim fncRtn As String = ""

        ' prm_type 1 skips the documents folder lookup, so the fixed string below is returned.
        If prm_type <> 1 Then
            'マイドキュメントを表示
            fncRtn = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            If fncRtn.Length > 0 Then
                ' Ensures a trailing backslash so callers can append a file name directly.
                If fncRtn.Substring(fncRtn.Length - 1) <> "\" Then
                    fncRtn = fncRtn & "\"
                End If
            End If
        End If
        ' Also reached when GetFolderPath returns an empty string.
        If fncRtn.Length = 0 Then
            '取得できなかった場合マイコンピュータ
            fncRtn = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}"
        End If
        Return fncRtn

    End Function

    Public Sub subFormCloseBefore_Menu(ByVal srtPrmKey As clsShard.srtPrmKey)

        Dim strFiles() As String
        Dim intWk As Integer
        Dim exWk As Exception

        Try

            ' Cleanup only happens in excel preview mode; other preview types leave pic_dir
            ' untouched.
            If pub_PreviewType = e_preview_type.excel Then
                'ワークシートのみのマージを行った場合の一時ファイルを削除
                If Not IsNothing(srtPrmKey.pic_dir) Then
                    ' Only files matching Temp_*.xls directly in pic_dir are removed; subfolders
                    ' are not searched. A missing folder throws here and is wrapped by the outer
                    ' Catch.
                    strFiles = System.IO.Directory.GetFiles(srtPrmKey.pic_dir, "Temp_*.xls")
                    If Not IsNothing(strFiles) Then
                        For intWk = 0 To strFiles.Length - 1
                            ' Each delete has its own Try so that a locked or vanished file does
                            ' not stop the remaining deletions; the exception is kept in exWk and
                            ' not reported.
                            Try
                                IO.File.Delete(strFiles(intWk))
                            Catch ex As Exception
                                exWk = ex
                            End Try
                        Next
                    End If
                End If
            End If

        Catch exTh As ThrowException
            exTh.subAddKeiro _
                (GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException _
                (ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")

        End Try

    End Sub

    '関数名：fncTaxRateMatchChk
    '機能　：消費税率が一致するかチェックする
    '返値　：True:一致、False：不一致
    '引数　：
    '備考　：
    Public Function fncTaxRateMatchChk(ByRef prm_Sysinf As clsShard.srtSystem) As Boolean

        Dim dbWk As New clsDbMain
        Dim fncRtn As Boolean = True

        Try
            ' Returns False only when tax_rate elements 1 and 2 differ; element 0 and any later
            ' elements are not compared. The structure is passed ByRef but not modified.
            If prm_Sysinf.tax_rate(1) <> prm_Sysinf.tax_rate(2) Then
                fncRtn = False
            End If

        Catch exTh As ThrowException
            exTh.subAddKeiro _
                (GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException _
                (ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")

        End Try

        Return fncRtn

    End Function

    '関数名：subSetDayWkTbl
    '機能　：開始日から終了日の日付テーブルを作成する
    '返値　：なし
    '引数　：
    '備考　：
    Public Sub subSetDayWkTbl(ByVal prm_term_from As String, ByVal prm_term_to As String)

        Dim dbWk As New clsDbMain
        Dim dateWk As New clsDate
        Dim datNowDay As Date
        Dim datTermFrom As Date
        Dim datTermTo As Date
        Dim intRtnCnt As Integer
        Dim intInsCnt As Integer
        Dim strWkTblNm As String
        Dim strWkSQL As String
        Dim strSQL() As String

        ' W_日付 is also read by subSetDayWkKojinTbl under the same prefixed name.
        strWkTblNm = pub_strWkPlace & "W_日付"

        intInsCnt = -1
        strWkSQL = ""
        Dim sb As New StringBuilder

        strSQL = Nothing
        intInsCnt += 1
        ReDim Preserve strSQL(intInsCnt)
        ' Slot 0 always empties the table, so each call replaces the previous range rather than
        ' adding to it.
        strSQL(intInsCnt) = "DELETE FROM [" & strWkTblNm & "]"

        ' The text arguments are turned into Date values by clsDate.fncSetYmdSlash so the loop can
        ' step one day at a time; the end date is inclusive.
        datTermFrom = dateWk.fncSetYmdSlash(prm_term_from, True)
        datTermTo = dateWk.fncSetYmdSlash(prm_term_to, True)

        datNowDay = datTermFrom
        intInsCnt += 1
        ReDim Preserve strSQL(intInsCnt)
        sb.Length = 0
        sb.Clear()
        intRtnCnt = 0
        Do While datNowDay <= datTermTo
            ' Each INSERT statement carries at most 300 SELECT rows. A 700-day range yields DELETE
            ' plus three INSERTs holding 300, 300 and 100 rows in slots 1 to 3.
            If intRtnCnt = 300 Then
                '300行でインサートをかける
                strSQL(intInsCnt) = sb.ToString
                intInsCnt += 1
                ReDim Preserve strSQL(intInsCnt)
                sb.Length = 0
                sb.Clear()
                intRtnCnt = 0
            End If

            ' The first row of a batch opens the INSERT; later rows are chained with UNION ALL
            ' into one multi-row statement.
            If sb.Length = 0 Then
                sb.Append("INSERT INTO [" & strWkTblNm & "] ").Append(Environment.NewLine)
            Else
                sb.Append("UNION ALL ").Append(Environment.NewLine)
            End If
            ' Each row is a quoted yyyyMMdd string, so the column holds 8-character dates that
            ' sort and compare as text.
            sb.Append("SELECT ").Append("'" & datNowDay.ToString("yyyyMMdd") & "'").Append(Environment.NewLine)
            datNowDay = DateAdd(DateInterval.Day, 1, datNowDay)
            intRtnCnt += 1
        Loop

        ' Stores the final, possibly partial, batch in the slot reserved before the loop or at the
        ' last 300-row split.
        strSQL(intInsCnt) = sb.ToString
        ' The DELETE and all INSERT batches go to fncDbExec in one call, in array order.
        dbWk.fncDbExec(strSQL, "", Nothing, 1, 10, e_db_kind.main)

        Exit Sub

    End Sub

    '関数名：subSetDayWkKojinTbl
    '機能　：日付テーブルに日付ごとの個人献立情報を登録する
    '返値　：なし
    '引数　：
    '備考　：
    Public Sub subSetDayWkKojinTbl _
        (ByVal prm_hachu_grp_no As Integer, ByVal prm_term_from As String, ByVal prm_term_to As String _
       , Optional ByVal prm_syushoku_only As Boolean = False, Optional ByVal prm_kondate_join As Boolean = True _
       , Optional ByVal prm_shokusuu_join As Boolean = False)

        Dim dbMainWk As New clsDbMain
        Dim dateWk As New clsDate
        Dim intSisetuArr() As Integer
        Dim strWkKojin As String
        Dim strWkDay As String
        Dim intRtnCnt As Integer
        Dim strSQL() As String
        Dim strWkTblNm As String
        Dim strWkSQL As String
        Dim strUpdSQL As String
        Dim strKojinTbl As String
        Dim strDayTbl As String

        strWkTblNm = pub_strWkPlace & "W_個人献立"
        strDayTbl = pub_strWkPlace & "W_日付"

        intRtnCnt = -1
        strWkKojin = ""

        ' W_日付 must be filled first; both INSERTs below read it through the {1} placeholder or
        ' through W_個人履歴 built from it.
        subSetDayWkTbl(prm_term_from, prm_term_to)

        'ワークテーブル作成
        strSQL = Nothing
        intRtnCnt += 1
        ReDim Preserve strSQL(intRtnCnt)
        ' W_個人献立 is emptied before being refilled, so it holds only this call's range and order
        ' group.
        strSQL(intRtnCnt) = "DELETE FROM [" & strWkTblNm & "]"

        intSisetuArr = fncGetHattyuGrpSisetuNo(prm_hachu_grp_no)

        strWkDay = ""

        strWkSQL = ""
        strKojinTbl = pub_strWkPlace & "W_個人履歴"
        ' W_個人履歴 is dropped and created again here and dropped again in the final Finally, so it
        ' exists only for the length of this call.
        Me.subDropWkTable(strKojinTbl, "", e_db_kind.main)

        intRtnCnt += 1
        ReDim Preserve strSQL(intRtnCnt)
        ' 日時 is nvarchar(9) to hold an 8-character date followed by a one-digit time slot.
        strSQL(intRtnCnt) = "CREATE TABLE [{0}]( " & Environment.NewLine
        strSQL(intRtnCnt) &= vbTab & "[日時] [nvarchar](9) NOT NULL, " & Environment.NewLine
        strSQL(intRtnCnt) &= vbTab & "[年月日] [nvarchar](8) NOT NULL, " & Environment.NewLine
        strSQL(intRtnCnt) &= vbTab & "[時間] [smallint] NOT NULL, " & Environment.NewLine
        strSQL(intRtnCnt) &= vbTab & "[施設番号] [smallint] NOT NULL, " & Environment.NewLine
        strSQL(intRtnCnt) &= vbTab & "[個人コード] [smallint] NOT NULL, " & Environment.NewLine
        strSQL(intRtnCnt) &= vbTab & "[変更日] [nvarchar](8) NOT NULL, " & Environment.NewLine
        strSQL(intRtnCnt) &= vbTab & "[個人履歴時間区分] [smallint] NOT NULL " & Environment.NewLine
        strSQL(intRtnCnt) &= ") "
        strSQL(intRtnCnt) = String.Format(strSQL(intRtnCnt), strKojinTbl)

        'インデックスの作成
        intRtnCnt += 1
        ReDim Preserve strSQL(intRtnCnt)
        ' The index covers the four columns the second INSERT joins back on to T_個人履歴.
        strSQL(intRtnCnt) = "CREATE INDEX [IDX_{0}] on [{0}] (施設番号, 個人コード, 変更日, 個人履歴時間区分)"
        strSQL(intRtnCnt) = String.Format(strSQL(intRtnCnt), strKojinTbl)

        ' For each day in W_日付, each M_時間区分 row and each person in a facility of the order group
        ' (comma joins, so a cross product), finds the latest T_個人履歴 entry of 処理種別 2 or 3 that
        ' starts at or before that day and slot.
        strWkSQL = "INSERT INTO [{0}] " & Environment.NewLine
        strWkSQL &= "SELECT KJ.日時, KJ.年月日, KJ.時間, KJ.施設番号, KJ.個人コード" & Environment.NewLine
        ' 変更日 plus the one-digit 時間区分 forms a 9-character key that sorts in time order, so MAX
        ' picks the latest entry; characters 1–8 give its 変更日 and character 9 its slot. Entries
        ' from an earlier slot of the same day qualify, later slots do not.
        strWkSQL &= ", SUBSTRING(MAX(KRK1.変更日+CAST(KRK1.時間区分 AS NVARCHAR(1))),1,8) [変更日]" & Environment.NewLine
        strWkSQL &= ", SUBSTRING(MAX(KRK1.変更日+CAST(KRK1.時間区分 AS NVARCHAR(1))),9,1) [個人履歴時間区分]" & Environment.NewLine
        strWkSQL &= " FROM " & Environment.NewLine
        strWkSQL &= "(SELECT 年月日+CAST(時間区分 AS NVARCHAR(1)) [日時], 年月日, 時間区分 [時間], " & Environment.NewLine
        strWkSQL &= "        M_個人情報.施設番号, M_個人情報.個人コード " & Environment.NewLine
        strWkSQL &= "  FROM [{1}] WH, M_時間区分 TM, M_個人情報 " & Environment.NewLine
        ' {2} is the order group number, inserted as literal SQL text.
        strWkSQL &= "  INNER JOIN M_施設 SI ON M_個人情報.施設番号=SI.施設番号 AND SI.発注グループ番号={2}) KJ " & Environment.NewLine
        strWkSQL &= "  INNER JOIN T_個人履歴 KRK1 " & Environment.NewLine
        strWkSQL &= "    ON  KJ.施設番号=KRK1.施設番号 AND KJ.個人コード=KRK1.個人コード " & Environment.NewLine
        strWkSQL &= "    AND KJ.日時>=KRK1.変更日+CAST(KRK1.時間区分 AS NVARCHAR(1)) " & Environment.NewLine
        strWkSQL &= "    AND KRK1.個人処理区分 IN (SELECT 個人処理区分 FROM M_個人処理区分 WHERE 処理種別 IN (2,3)) " & Environment.NewLine
        strWkSQL &= "  INNER JOIN M_個人処理区分 KS ON KRK1.個人処理区分=KS.個人処理区分 " & Environment.NewLine
        strWkSQL &= "GROUP BY KJ.日時, KJ.年月日, KJ.時間, KJ.施設番号, KJ.個人コード " & Environment.NewLine
        intRtnCnt += 1
        ReDim Preserve strSQL(intRtnCnt)
        strSQL(intRtnCnt) = String.Format(strWkSQL, strKojinTbl, strDayTbl, prm_hachu_grp_no)

        ' Builds one W_個人献立 row per person, day and slot from the history entry chosen above;
        ' placeholders are {0} W_個人献立, {3}/{4} the term bounds and {5} W_個人履歴.
        strWkSQL = "INSERT INTO [{0}] " & Environment.NewLine
        strWkSQL &= "SELECT KM.* FROM (" & Environment.NewLine
        strWkSQL &= " SELECT " & Environment.NewLine
        strWkSQL &= "   KRK.施設番号 " & Environment.NewLine
        strWkSQL &= "  ,KRK.時間 [時間区分] " & Environment.NewLine
        ' Each CASE prefers the same-day override row KRS when one joined and otherwise keeps the
        ' regular history row KRK.
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.食種区分 ELSE KRS.食種区分 END [食種区分] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.献立枝番 ELSE KRS.献立枝番 END [献立枝番] " & Environment.NewLine
        strWkSQL &= "  ,KRK.年月日 [献立日] " & Environment.NewLine
        strWkSQL &= "  ,KRK.個人コード " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.棟番号 ELSE KRS.棟番号 END [棟番号] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.部屋番号 ELSE KRS.部屋番号 END [部屋番号] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.入所者区分 ELSE KRS.入所者区分 END [入所者区分] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.身体活動レベル ELSE KRS.身体活動レベル END [身体活動レベル] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.調理形状番号 ELSE KRS.調理形状番号 END [調理形状番号] " & Environment.NewLine
        ' Slot 1, 3 and 5 pick the 朝, 昼 and 夕 variant of the column; any other slot gets 0, or an
        ' empty string for 主食特記事項.
        strWkSQL &= "  ,CASE KRK.時間 WHEN 1 THEN" & vbTab & "CASE WHEN KRS.施設番号 IS NULL THEN KRK.調理形態大分類朝 ELSE KRS.調理形態大分類朝 END " & Environment.NewLine
        strWkSQL &= vbTab & vbTab & vbTab & "  WHEN 3 THEN CASE WHEN KRS.施設番号 IS NULL THEN KRK.調理形態大分類昼 ELSE KRS.調理形態大分類昼 END " & Environment.NewLine
        strWkSQL &= vbTab & vbTab & vbTab & "  WHEN 5 THEN CASE WHEN KRS.施設番号 IS NULL THEN KRK.調理形態大分類夕 ELSE KRS.調理形態大分類夕 END " & Environment.NewLine
        strWkSQL &= vbTab & "          ELSE 0 END [調理形態大分類] " & Environment.NewLine
        strWkSQL &= "  ,CASE KRK.時間 WHEN 1 THEN" & vbTab & "CASE WHEN KRS.施設番号 IS NULL THEN KRK.調理形態小分類朝 ELSE KRS.調理形態小分類朝 END " & Environment.NewLine
        strWkSQL &= vbTab & vbTab & vbTab & "  WHEN 3 THEN CASE WHEN KRS.施設番号 IS NULL THEN KRK.調理形態小分類昼 ELSE KRS.調理形態小分類昼 END " & Environment.NewLine
        strWkSQL &= vbTab & vbTab & vbTab & "  WHEN 5 THEN CASE WHEN KRS.施設番号 IS NULL THEN KRK.調理形態小分類夕 ELSE KRS.調理形態小分類夕 END " & Environment.NewLine
        strWkSQL &= vbTab & "          ELSE 0 END [調理形態小分類] " & Environment.NewLine
        strWkSQL &= "  ,CASE KRK.時間 WHEN 1 THEN" & vbTab & "CASE WHEN KRS.施設番号 IS NULL THEN KRK.料理番号朝 ELSE KRS.料理番号朝 END " & Environment.NewLine
        strWkSQL &= vbTab & vbTab & vbTab & "  WHEN 3 THEN CASE WHEN KRS.施設番号 IS NULL THEN KRK.料理番号昼 ELSE KRS.料理番号昼 END " & Environment.NewLine
        strWkSQL &= vbTab & vbTab & vbTab & "  WHEN 5 THEN CASE WHEN KRS.施設番号 IS NULL THEN KRK.料理番号夕 ELSE KRS.料理番号夕 END " & Environment.NewLine
        strWkSQL &= vbTab & "          ELSE 0 END [料理番号] " & Environment.NewLine
        strWkSQL &= "  ,CASE KRK.時間 WHEN 1 THEN" & vbTab & "CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項朝 ELSE KRS.特記事項朝 END " & Environment.NewLine
        strWkSQL &= vbTab & vbTab & vbTab & "  WHEN 3 THEN CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項昼 ELSE KRS.特記事項昼 END " & Environment.NewLine
        strWkSQL &= vbTab & vbTab & vbTab & "  WHEN 5 THEN CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項夕 ELSE KRS.特記事項夕 END " & Environment.NewLine
        strWkSQL &= vbTab & "          ELSE '' END [主食特記事項] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項1 ELSE KRS.特記事項1 END [特記事項1] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項2 ELSE KRS.特記事項2 END [特記事項2] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項3 ELSE KRS.特記事項3 END [特記事項3] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項4 ELSE KRS.特記事項4 END [特記事項4] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項5 ELSE KRS.特記事項5 END [特記事項5] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.特記事項6 ELSE KRS.特記事項6 END [特記事項6] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.アレルギー項目コード1 ELSE KRS.アレルギー項目コード1 END [アレルギー項目コード1] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.アレルギー項目コード2 ELSE KRS.アレルギー項目コード2 END [アレルギー項目コード2] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.アレルギー項目コード3 ELSE KRS.アレルギー項目コード3 END [アレルギー項目コード3] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.アレルギー項目コード4 ELSE KRS.アレルギー項目コード4 END [アレルギー項目コード4] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.アレルギー項目コード5 ELSE KRS.アレルギー項目コード5 END [アレルギー項目コード5] " & Environment.NewLine
        strWkSQL &= "  ,CASE WHEN KRS.施設番号 IS NULL THEN KRK.アレルギー項目コード6 ELSE KRS.アレルギー項目コード6 END [アレルギー項目コード6] " & Environment.NewLine
        strWkSQL &= "  FROM (" & Environment.NewLine
        strWkSQL &= "   SELECT KJ.年月日, KJ.時間 " & Environment.NewLine
        ' A meal counts only if the character of 給食曜日 at the weekday position and the character of
        ' 給食時間 at the slot position are both '1'; e.g. weekday 2 and slot 3 check the second and
        ' third characters. DATEPART(DW) depends on the server's DATEFIRST setting.
        strWkSQL &= "     , CASE WHEN SUBSTRING(KRK1.給食曜日,DATEPART(DW, KJ.年月日),1)='1' " & Environment.NewLine
        strWkSQL &= "             AND SUBSTRING(KRK1.給食時間,KJ.時間,1)='1' THEN KS.給食フラグ ELSE 0 END [給食フラグ] " & Environment.NewLine
        strWkSQL &= "     , KRK1.* " & Environment.NewLine
        strWkSQL &= "   FROM [{5}] KJ " & Environment.NewLine
        strWkSQL &= " INNER JOIN T_個人履歴 KRK1 " & Environment.NewLine
        strWkSQL &= "   ON  KJ.施設番号=KRK1.施設番号 AND KJ.個人コード=KRK1.個人コード " & Environment.NewLine
        strWkSQL &= "   AND KJ.変更日=KRK1.変更日 AND KJ.個人履歴時間区分 = KRK1.時間区分 " & Environment.NewLine
        strWkSQL &= "   AND KRK1.個人処理区分 IN (SELECT 個人処理区分 FROM M_個人処理区分 WHERE 処理種別 IN (2,3)) " & Environment.NewLine
        strWkSQL &= " INNER JOIN M_個人処理区分 KS ON KRK1.個人処理区分=KS.個人処理区分 " & Environment.NewLine
        strWkSQL &= ") KRK " & Environment.NewLine
        ' Joins an override entry of 処理種別 4 whose 変更日 and 時間区分 equal exactly this day and slot.
        strWkSQL &= "LEFT JOIN T_個人履歴 KRS " & Environment.NewLine
        strWkSQL &= "ON  KRK.施設番号=KRS.施設番号 " & Environment.NewLine
        strWkSQL &= "AND KRK.個人コード=KRS.個人コード " & Environment.NewLine
        strWkSQL &= "AND KRK.年月日=KRS.変更日 " & Environment.NewLine
        strWkSQL &= "AND KRK.時間=KRS.時間区分 " & Environment.NewLine
        strWkSQL &= "AND KRS.個人処理区分 IN (SELECT 個人処理区分 FROM M_個人処理区分 WHERE 処理種別=4 ) " & Environment.NewLine
        ' A row is kept when an override exists and its 個人処理区分 has 給食フラグ 1, or when there is no
        ' override and the computed meal flag is 1.
        strWkSQL &= "WHERE ((KRS.個人処理区分 IN (SELECT 個人処理区分 FROM M_個人処理区分 WHERE 給食フラグ=1)) " & Environment.NewLine
        strWkSQL &= "   OR  (KRK.給食フラグ = 1 AND KRS.施設番号 IS NULL)) " & Environment.NewLine
        strWkSQL &= ") KM " & Environment.NewLine
        ' These joins must be appended before the WHERE that the 献立 branch below adds, which is
        ' why this block comes first.
        If prm_shokusuu_join = True Then
            strWkSQL &= "  LEFT JOIN T_食数予定 SY " & Environment.NewLine
            strWkSQL &= vbTab & vbTab & "ON KM.施設番号=SY.施設番号 AND KM.時間区分=SY.時間区分 AND KM.食種区分=SY.食種区分 AND KM.献立枝番=SY.献立枝番 AND KM.献立日=SY.献立日 " & Environment.NewLine
            strWkSQL &= vbTab & "   AND SY.学年番号=0 AND SY.クラス番号=0 AND KM.入所者区分=SY.設定区分 " & Environment.NewLine
            strWkSQL &= "  LEFT JOIN (SELECT DISTINCT 施設番号, 適応開始日 FROM T_食数基本) SKB " & Environment.NewLine
            strWkSQL &= vbTab & vbTab & "ON KM.施設番号=SKB.施設番号 AND KM.献立日>=SKB.適応開始日 " & Environment.NewLine
            strWkSQL &= "  LEFT JOIN (SELECT DISTINCT 施設番号, 適応開始日 FROM T_食数基本) SKB2 " & Environment.NewLine
            strWkSQL &= vbTab & vbTab & "ON KM.施設番号=SKB2.施設番号 AND KM.献立日>=SKB2.適応開始日 " & Environment.NewLine
            strWkSQL &= vbTab & "   AND SKB.適応開始日<SKB2.適応開始日 " & Environment.NewLine
            strWkSQL &= "  LEFT JOIN T_食数基本 SK " & Environment.NewLine
            strWkSQL &= vbTab & vbTab & "ON KM.施設番号=SK.施設番号 AND KM.時間区分=SK.時間区分 AND KM.食種区分=SK.食種区分 AND KM.献立枝番=SK.献立枝番 " & Environment.NewLine
            strWkSQL &= vbTab & "   AND SKB.適応開始日=SK.適応開始日 AND SK.学年番号=0 AND SK.クラス番号=0 " & Environment.NewLine
            strWkSQL &= vbTab & "   AND KM.入所者区分=SK.設定区分 AND DATEPART(DW, KM.献立日)= SK.曜日区分 " & Environment.NewLine

        End If
        ' With the 献立 join, a row also needs a matching 献立予定 and a 献立カレンダー entry at slot 0 with
        ' 実施フラグ 1.
        If prm_kondate_join = True Then
            strWkSQL &= "INNER JOIN T_献立予定 KY " & Environment.NewLine
            strWkSQL &= "  ON  KY.施設番号 = KM.施設番号 " & Environment.NewLine
            strWkSQL &= "    AND KY.時間区分 = KM.時間区分 " & Environment.NewLine
            strWkSQL &= "    AND KY.食種区分 = KM.食種区分 " & Environment.NewLine
            strWkSQL &= "    AND KY.献立枝番 = KM.献立枝番 " & Environment.NewLine
            strWkSQL &= "    AND KY.献立日   = KM.献立日 " & Environment.NewLine
            strWkSQL &= "   INNER JOIN T_献立カレンダー KC " & Environment.NewLine
            strWkSQL &= "    ON  KC.施設番号 = KY.施設番号 " & Environment.NewLine
            strWkSQL &= "    AND KC.時間区分 = 0 " & Environment.NewLine
            strWkSQL &= "    AND KC.食種区分 = KY.食種区分 " & Environment.NewLine
            strWkSQL &= "    AND KC.献立枝番 = KY.献立枝番 " & Environment.NewLine
            strWkSQL &= "    AND KC.献立日   = KY.献立日 " & Environment.NewLine
            strWkSQL &= "    AND KC.実施フラグ=1 " & Environment.NewLine
            strWkSQL &= "   WHERE KY.献立日 BETWEEN '{3}' AND '{4}' " & Environment.NewLine
        Else
            ' Both branches compare the yyyyMMdd text from W_日付 with the term bounds as strings,
            ' so the bounds must use the same text form.
            strWkSQL &= "   WHERE KM.献立日 BETWEEN '{3}' AND '{4}' " & Environment.NewLine
        End If
        ' Limits the result to rows that carry a dish number.
        If prm_syushoku_only = True Then
            strWkSQL &= " AND KM.料理番号 > 0 " & Environment.NewLine
        End If
        If prm_shokusuu_join = True Then
            strWkSQL &= " AND SKB2.適応開始日 IS NULL " & Environment.NewLine
            ' Keeps only rows whose base and planned head counts, with null counted as 0, add up
            ' to more than 0.
            strWkSQL &= " AND (CASE WHEN SK.人数 IS NULL THEN 0 ELSE SK.人数 END + CASE WHEN SY.人数 IS NULL THEN 0 ELSE SY.人数 END > 0) " & Environment.NewLine

        End If

        intRtnCnt += 1
        ReDim Preserve strSQL(intRtnCnt)
        ' String.Format substitutes all six placeholders into the assembled statement.
        strSQL(intRtnCnt) = String.Format(strWkSQL, strWkTblNm, strDayTbl, prm_hachu_grp_no, prm_term_from, prm_term_to, strKojinTbl)

        Try
            dbMainWk.fncDbExec(strSQL, "", Nothing, 1, 10, e_db_kind.main)

            'データがありません。の分岐はしない
            intRtnCnt = -1
            ' Resetting the array lets the IsNothing check below skip execution when no rows need
            ' correcting.
            strSQL = Nothing

            '大中小料理番号更新
            strUpdSQL = String.Format("UPDATE [{0}] SET 調理形態大分類=0, 調理形態小分類=0, 料理番号=0 ", strWkTblNm) & Environment.NewLine
            ' The table name is substituted before this line is appended, so the remaining {0}–{5}
            ' are filled per row with the six key columns; formatting after appending would put
            ' the table name into 施設番号.
            strUpdSQL &= "WHERE 施設番号={0} AND 時間区分={1} AND 食種区分={2} AND 献立枝番={3} AND 献立日='{4}' AND 個人コード={5}"

            'ゴミデータがある場合は料理番号を0にする
            strWkSQL = ""
            ' Finds rows whose nonzero dish number has no M_料理 row with the same 大分類, 小分類 and
            ' 料理番号.
            strWkSQL = "select a.施設番号, a.時間区分, a.食種区分, a.献立枝番, a.献立日, a.個人コード " & Environment.NewLine
            strWkSQL &= "from [{0}] a " & Environment.NewLine
            strWkSQL &= "left join M_料理 b " & Environment.NewLine
            strWkSQL &= "on a.調理形態大分類=b.調理形態大分類 and a.調理形態小分類=b.調理形態小分類 and a.料理番号=b.料理番号 " & Environment.NewLine
            strWkSQL &= "where a.料理番号>0 and b.調理形態大分類 is null"
            strWkSQL = String.Format(strWkSQL, strWkTblNm)

            Dim di As DataTable = dbMainWk.fncGetQueryData(strWkSQL, "", e_db_kind.main)
            Dim dr As DataRow
            Dim intRowCnt As Integer
            Try
                For intRowCnt = 0 To di.Rows.Count - 1
                    dr = di.Rows(intRowCnt)
                    intRtnCnt += 1
                    ReDim Preserve strSQL(intRtnCnt)
                    ' One UPDATE per unmatched row, keyed on all six columns; 献立日 is quoted as
                    ' text.
                    strSQL(intRtnCnt) = String.Format(strUpdSQL, dr("施設番号"), dr("時間区分"), dr("食種区分"), dr("献立枝番") _
                                            , dr("献立日"), dr("個人コード"))
                    dr = Nothing
                Next
            Finally
                If Not di Is Nothing Then
                    di.Dispose()
                End If
            End Try
            ' All corrective UPDATEs are sent together in one call.
            If Not IsNothing(strSQL) Then
                dbMainWk.fncDbExec(strSQL, "", Nothing, 1, 10, e_db_kind.main)
            End If

        Catch exTh As ThrowException
            exTh.subAddKeiro _
                (GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException _
                (ex.Message, ex, GetCurrentMethod.DeclaringType.ToString, GetCurrentMethod.Name, "")

        Finally
            Try
                ' Always drops W_個人履歴, even after an error, and ignores a failure here so it
                ' cannot replace the exception already in flight.
                Me.subDropWkTable(strKojinTbl, "", e_db_kind.main)
            Catch ex As Exception

            End Try
        End Try

    End Sub

End Class
