' Fills a work table with per-facility usage totals for one order group, and creates or drops
' indexes on a work copy of the planned-menu-food table. Both work tables are named by prefixing
' clsShard.pub_strWkPlace to a fixed table name. subInsWokrHachuGrp builds a DELETE and an
' INSERT…SELECT against T_献立予定食品 and runs them in that order in one fncDbExec call.
' subMakeWkIdxWkShn runs up to five separate CREATE INDEX or DROP INDEX statements, chosen by an
' index number.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread


Partial Public Class clsCommon

#Region "発注グループ情報WorkTableに挿入"
    ''' <summary>
    ''' 発注グループ情報をWorkTableに挿入する
    ''' </summary>
    ''' <param name="prm_hachu_grp_no">発注グループ番号</param>
    ''' <param name="prm_term_from">使用開始日</param>
    ''' <param name="prm_term_to">使用終了日</param>
    ''' <param name="prm_ikkatugassan_par_only">一括合算親のみ処理する場合：True</param>
    ''' <param name="prm_syokusyu">献立食種</param>
    ''' <param name="prm_eda_no">献立枝番：該当なしなら空文字</param>
    ''' <param name="prm_hachu_kbn">発注区分の食品を対象とする：全ての食品なら-1</param>
    Public Sub subInsWokrHachuGrp(ByVal prm_hachu_grp_no As Integer _
                                , ByVal prm_term_from As String _
                                , ByVal prm_term_to As String _
                                , Optional ByVal prm_ikkatugassan_par_only As Boolean = False _
                                , Optional ByVal prm_syokusyu As String = "" _
                                , Optional ByVal prm_eda_no As String = "" _
                                , Optional ByVal prm_hachu_kbn As Integer = -1 _
                                , Optional ByVal prm_gyo As Integer = -1 _
                                , Optional ByVal prm_recalc As Boolean = False)
        ' i_cnt starts at -1 and is incremented before each ReDim Preserve, so the first statement
        ' lands at index 0.
        Dim i_cnt As Integer = -1
        Dim aryDelSQL() As String
        Dim strWk発注グループ As String = ""
        Dim db As New clsDbMain
        Dim com As New clsCommon

        '施設グループ内の施設
        Dim dtSe As DataTable

        ' Only the row count of this table is used later; it sets how many usage columns get real
        ' sums.
        dtSe = com.fncGetHattyuGrpSisetuInfo(prm_hachu_grp_no)

        Dim int_sc As Integer = 0
        ' The count is read before the table is disposed in Finally, because int_sc outlives dtSe.
        Try
            int_sc = dtSe.Rows.Count

        Finally
            If dtSe IsNot Nothing Then dtSe.Dispose()
        End Try

        strWk発注グループ = clsShard.pub_strWkPlace & "W_発注グループ"

        i_cnt = -1
        aryDelSQL = Nothing

        i_cnt = i_cnt + 1
        ReDim Preserve aryDelSQL(i_cnt)
        ' Deleting first leaves the work table holding only this call's rows; the INSERT at index
        ' 1 runs after it.
        aryDelSQL(i_cnt) = String.Format("DELETE FROM [{0}]", strWk発注グループ)

        i_cnt = i_cnt + 1
        ReDim Preserve aryDelSQL(i_cnt)
        aryDelSQL(i_cnt) = String.Format("INSERT INTO [{0}] ", strWk発注グループ)

        aryDelSQL(i_cnt) += "SELECT KS.発注グループ年, KS.発注グループ番号 " & System.Environment.NewLine

        ' All 99 usage columns are always emitted, so the SELECT column count does not depend on
        ' the facility count. Column N sums the five usage values of rows whose facility number
        ' equals N, but only while N is within int_sc. With 3 facilities, 使用量1 to 使用量3 are sums
        ' and 使用量4 to 使用量99 are constant 0.
        For i_loop As Integer = 1 To 99
            If i_loop <= int_sc Then
                aryDelSQL(i_cnt) += String.Format(", SUM(CASE WHEN KS.施設番号={0} THEN 使用量1+使用量2+使用量3+使用量4+使用量5 ELSE 0 END) " _
                                                & "[使用量{0}]" & System.Environment.NewLine _
                                                , i_loop)
            Else
                aryDelSQL(i_cnt) += String.Format(", 0 [使用量{0}]" & System.Environment.NewLine _
                                                , i_loop)
            End If
        Next

        aryDelSQL(i_cnt) += "FROM T_献立予定食品 KS " & System.Environment.NewLine

        If prm_hachu_kbn >= 0 Then
            aryDelSQL(i_cnt) += "INNER JOIN M_食品 SH ON KS.食品群=SH.食品群 AND KS.食品コード=SH.食品コード AND KS.食品枝番=SH.食品枝番 " & System.Environment.NewLine
        End If
        ' The supplier-assignment LEFT JOIN is added only when recalculating for a given supplier,
        ' and it is restricted to this order group. This keeps KS rows that have no assignment,
        ' with SGW columns NULL.
        If prm_recalc AndAlso prm_gyo >= 0 Then
            aryDelSQL(i_cnt) += "LEFT JOIN M_食品業者割当 SGW " & System.Environment.NewLine
            aryDelSQL(i_cnt) += " ON KS.食品群 = SGW.食品群 AND KS.食品コード = SGW.食品コード AND KS.食品枝番 = SGW.食品枝番 " & System.Environment.NewLine
            aryDelSQL(i_cnt) += String.Format("AND SGW.発注グループ番号={0} ", prm_hachu_grp_no) & System.Environment.NewLine
        End If

        ' Single quotes in the date strings are doubled so each value stays inside its SQL
        ' literal. Facilities are restricted to those that M_施設 assigns to this order group.
        aryDelSQL(i_cnt) += String.Format("WHERE KS.使用日 BETWEEN '{0}' AND '{1}' " _
                                & "AND  KS.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={2})" _
                            , Replace(prm_term_from, "'", "''"), Replace(prm_term_to, "'", "''"), prm_hachu_grp_no) & System.Environment.NewLine
        ' An empty string skips the meal-type filter. A non-empty value must parse as an integer,
        ' or Integer.Parse throws before any SQL runs.
        If prm_syokusyu.Length > 0 Then
            aryDelSQL(i_cnt) += String.Format("AND KS.食種区分={0} ", Integer.Parse(prm_syokusyu)) & System.Environment.NewLine
        End If
        ' Same rule as the meal type: empty means no menu-branch filter, otherwise the value must
        ' be an integer.
        If prm_eda_no.Length > 0 Then
            aryDelSQL(i_cnt) += String.Format("AND KS.献立枝番={0} ", Integer.Parse(prm_eda_no)) & System.Environment.NewLine
        End If
        If prm_hachu_kbn >= 0 Then
            aryDelSQL(i_cnt) += String.Format("AND SH.発注区分={0} ", prm_hachu_kbn) & System.Environment.NewLine
        End If
        ' prm_gyo below 0 means no supplier filter. With recalculation, the supplier comes from
        ' the assignment table. Otherwise it comes from the supplier code stored on the food row
        ' itself.
        If prm_gyo >= 0 Then
            If prm_recalc Then
                ' Supplier 0 also matches rows with no assignment at all, through the IS NULL test
                ' on the LEFT JOIN.
                If prm_gyo = 0 Then
                    aryDelSQL(i_cnt) += "AND (SGW.業者コード=0 OR SGW.業者コード IS NULL)" & System.Environment.NewLine
                Else
                    aryDelSQL(i_cnt) += String.Format("And SGW.業者コード={0} ", prm_gyo) & System.Environment.NewLine
                End If
            Else
                aryDelSQL(i_cnt) += String.Format("And KS.発注業者コード={0} ", prm_gyo) & System.Environment.NewLine
            End If
        End If
        ' Only rows with order-registration class 2 and a non-empty order-group year are counted.
        aryDelSQL(i_cnt) += String.Format("And KS.発注登録区分={0} And KS.発注グループ年<>'' " _
                                        , Integer.Parse("2")) & System.Environment.NewLine

        If prm_ikkatugassan_par_only Then
            ' The parent-only option limits rows to those with 一括合算 equal to 1.
            aryDelSQL(i_cnt) += "AND KS.一括合算=" + Integer.Parse("1").ToString() & " " & System.Environment.NewLine
        End If
        ' Grouping by order-group year and number gives one work-table row per pair.
        aryDelSQL(i_cnt) += "GROUP BY KS.発注グループ年, KS.発注グループ番号 "
        db.fncDbExec(aryDelSQL, "", Nothing, 1, 10, clsEnum.e_db_kind.none)
    End Sub
#End Region

#Region "献立予定食品wkインデックス"
    ''' <summary>
    ''' prm_add True creates indexes and False drops them. prm_index_no 0 processes all five, 1 to 5
    ''' processes only that one, and any other value does nothing. Each index runs in its own Try
    ''' with an empty Catch, so a failure on one block is ignored and the later blocks still run.
    ''' </summary>
    Public Sub subMakeWkIdxWkShn(ByVal prm_add As Boolean, Optional ByVal prm_index_no As Integer = 0)
        Dim db As New clsDbMain
        Dim i_cnt As Integer
        Dim aryDelSQL() As String = Nothing
        Dim strWkShn As String = ""
        i_cnt = -1

        strWkShn = clsShard.pub_strWkPlace & "T_献立予定食品"

        '-----------------------------------------------------
        '1つ目
        '-----------------------------------------------------
        Select Case prm_index_no
            ' The matching Case has an empty body, which lets execution fall through to the Try
            ' below. Every other value jumps past this block.
            Case 0, 1
            Case Else
                GoTo SkipIdx1
        End Select
        Try
            i_cnt = i_cnt + 1
            ReDim Preserve aryDelSQL(i_cnt)
            If prm_add Then
                aryDelSQL(i_cnt) = "CREATE  INDEX [IDX_{0}_1] ON [{0}]  "
                aryDelSQL(i_cnt) += "(施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, ロット番号)"
            Else
                aryDelSQL(i_cnt) = "DROP INDEX [{0}].[IDX_{0}_1]"

            End If
            ' Formatting happens after the branch so that CREATE and DROP share the same table and
            ' index name.
            aryDelSQL(i_cnt) = String.Format(aryDelSQL(i_cnt), strWkShn)

            db.fncDbExec(aryDelSQL, "", Nothing, 1, 10, clsEnum.e_db_kind.none)
        Catch ex As Exception

        End Try
SkipIdx1:
        '-----------------------------------------------------
        '2つ目
        '-----------------------------------------------------
        Select Case prm_index_no
            Case 0, 2
            Case Else
                GoTo SkipIdx2
        End Select
        Try
            ' The array and counter are reset so this fncDbExec call runs only this block's
            ' statement.
            aryDelSQL = Nothing
            i_cnt = -1

            i_cnt = i_cnt + 1
            ReDim Preserve aryDelSQL(i_cnt)
            If prm_add Then
                aryDelSQL(i_cnt) = "CREATE  INDEX [IDX_{0}_2] ON [{0}]  "
                ' Second index: facility, time, meal type, branch, menu date and dish number.
                aryDelSQL(i_cnt) += "(施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号)"
            Else
                aryDelSQL(i_cnt) = "DROP INDEX [{0}].[IDX_{0}_2]"

            End If
            aryDelSQL(i_cnt) = String.Format(aryDelSQL(i_cnt), strWkShn)

            db.fncDbExec(aryDelSQL, "", Nothing, 1, 10, clsEnum.e_db_kind.none)
        Catch ex As Exception

        End Try

SkipIdx2:
        '-----------------------------------------------------
        '3つ目
        '-----------------------------------------------------
        Select Case prm_index_no
            Case 0, 3
            Case Else
                GoTo SkipIdx3
        End Select
        Try
            aryDelSQL = Nothing
            i_cnt = -1


            i_cnt = i_cnt + 1
            ReDim Preserve aryDelSQL(i_cnt)
            If prm_add Then
                aryDelSQL(i_cnt) = "CREATE  INDEX [IDX_{0}_3] ON [{0}]  "
                ' Third index: order-group year and status.
                aryDelSQL(i_cnt) += "(発注グループ年, ステータス)"
            Else
                aryDelSQL(i_cnt) = "DROP INDEX [{0}].[IDX_{0}_3]"

            End If
            aryDelSQL(i_cnt) = String.Format(aryDelSQL(i_cnt), strWkShn)
            db.fncDbExec(aryDelSQL, "", Nothing, 1, 10, clsEnum.e_db_kind.none)
        Catch ex As Exception

        End Try

SkipIdx3:
        '-----------------------------------------------------
        '4つ目
        '-----------------------------------------------------
        Select Case prm_index_no
            Case 0, 4
            Case Else
                GoTo SkipIdx4
        End Select
        Try
            aryDelSQL = Nothing
            i_cnt = -1


            i_cnt = i_cnt + 1
            ReDim Preserve aryDelSQL(i_cnt)
            If prm_add Then
                aryDelSQL(i_cnt) = "CREATE  INDEX [IDX_{0}_4] ON [{0}]  "
                ' Fourth index: food group, food code and food branch, matching the join keys used
                ' against M_食品.
                aryDelSQL(i_cnt) += "(食品群, 食品コード, 食品枝番)"
            Else
                aryDelSQL(i_cnt) = "DROP INDEX [{0}].[IDX_{0}_4]"

            End If
            aryDelSQL(i_cnt) = String.Format(aryDelSQL(i_cnt), strWkShn)
            db.fncDbExec(aryDelSQL, "", Nothing, 1, 10, clsEnum.e_db_kind.none)
        Catch ex As Exception

        End Try

SkipIdx4:
        '-----------------------------------------------------
        '5つ目
        '-----------------------------------------------------
        Select Case prm_index_no
            Case 0, 5
            Case Else
                GoTo SkipIdx5
        End Select
        Try
            aryDelSQL = Nothing
            i_cnt = -1


            i_cnt = i_cnt + 1
            ReDim Preserve aryDelSQL(i_cnt)
            If prm_add Then
                aryDelSQL(i_cnt) = "CREATE  INDEX [IDX_{0}_5] ON [{0}]  "
                ' Fifth index: order-group year and number, the same columns subInsWokrHachuGrp
                ' groups by.
                aryDelSQL(i_cnt) += "(発注グループ年, 発注グループ番号)"
            Else
                aryDelSQL(i_cnt) = "DROP INDEX [{0}].[IDX_{0}_5]"

            End If
            aryDelSQL(i_cnt) = String.Format(aryDelSQL(i_cnt), strWkShn)
            db.fncDbExec(aryDelSQL, "", Nothing, 1, 10, clsEnum.e_db_kind.none)
        Catch ex As Exception

        End Try
' Every skip label falls through to the next block, and this last one ends the method.
SkipIdx5:

    End Sub
#End Region

End Class
