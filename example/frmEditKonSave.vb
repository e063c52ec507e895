''' <summary>
''' ホストの予定献立保存画面
''' 処理概要 : 献立調整（予定）が作業場所（作業テーブル）に書いたキーの献立を予定献立（T_献立予定・料理・食品）へ移し、
'''            行事等（prm_ary_key(0)）を T_献立メモに保存して、selected = True を返す。
''' </summary>
Public Class frmEditKonSave
    Inherits Form

    ''' <summary>
    ''' A copy of the caller's key. The key is a value type (modStart boxes it before setting
    ''' fields), so edits here reach the caller only through the write-back after the dialog closes.
    ''' </summary>
    Private pri_key As clsShard.srtPrmKey
    Private WithEvents btnSave As New Button With {.Text = "保存", .Location = New Point(20, 70)}
    Private WithEvents btnBack As New Button With {.Text = "戻る", .Location = New Point(120, 70)}

    ''' <summary>
    ''' 画面表示（ライブラリの画面と同じ呼び方：保存したかどうかは prm_key.selected で返す）
    ''' </summary>
    Public Sub subShowForm(ByVal Owner As IWin32Window, ByRef prm_key As clsShard.srtPrmKey, Optional ByVal prm_dialog As Boolean = True, Optional ByVal prm_owner_hide As Boolean = True)
        pri_key = prm_key
        ' Cleared first, so closing with 戻る or the window's close box reports that nothing was
        ' saved.
        pri_key.selected = False
        Text = "予定献立保存"
        ClientSize = New Size(240, 110)
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange({New Label With {.Text = pri_key.kon_day & "  " & CStr(pri_key.prm_ary_key(0)), .Location = New Point(20, 20), .AutoSize = True}, btnSave, btnBack})
        ShowDialog(Owner)
        ' This is the only point where the result, selected included, flows back to the caller's
        ' ByRef key.
        prm_key = pri_key
    End Sub

    ''' <summary>
    ''' 保存：キーの予定献立を作業テーブルの献立で置き換え、行事等を保存する
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            ' Every statement below uses this same five-part key, so only the one menu named by
            ' the key is replaced and other days or branches are untouched.
            Const strWhere As String = " WHERE 施設番号=@施設番号 AND 時間区分=@時間区分 AND 食種区分=@食種区分 AND 献立枝番=@献立枝番 AND 献立日=@献立日"
            Dim strSql As New List(Of String)
            ' For each of the three tables, the key's rows are deleted and then copied from the
            ' WK_ table of the same name. SELECT * works because modStart builds the WK_ tables
            ' from the same CreateTables.sql, so column order matches.
            For Each strTbl As String In {"T_献立予定", "T_献立予定料理", "T_献立予定食品"}
                strSql.Add("DELETE FROM " & strTbl & strWhere)
                strSql.Add("INSERT INTO " & strTbl & " SELECT * FROM " & clsShard.pub_strWkPlace & strTbl & strWhere)
            Next
            strSql.Add("DELETE FROM T_献立メモ" & strWhere)
            strSql.Add("INSERT INTO T_献立メモ (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 行事メモ, 更新ユーザー名, 更新日付) VALUES (@施設番号, @時間区分, @食種区分, @献立枝番, @献立日, @行事メモ, @更新ユーザー名, @更新日付)")
            ' One shared parameter set. Each statement receives only the entries whose names occur
            ' in its text, so the DELETEs get the five key values and the memo INSERT gets all
            ' eight.
            Dim prms As New Dictionary(Of String, Object) From {{"@施設番号", CInt(pri_key.sisetu)}, {"@時間区分", pri_key.time_div}, {"@食種区分", pri_key.shokusyu_kbn},
                {"@献立枝番", CInt(pri_key.eda)}, {"@献立日", pri_key.kon_day}, {"@行事メモ", CStr(pri_key.prm_ary_key(0))}, {"@更新ユーザー名", pri_key.user_nm}, {"@更新日付", New clsDbMain().fncGetUpdTime()}}
            Using con As New Data.SqlServerCe.SqlCeConnection(clsShard.pub_CnStr)
                con.Open()
                ' All eight statements run in one transaction. If any of them throws, Commit is
                ' skipped and the transaction is disposed uncommitted, so the saved menu and memo
                ' stay as they were.
                Using tran As Data.Common.DbTransaction = con.BeginTransaction()
                    For Each strOne As String In strSql
                        Using cmd As New Data.SqlServerCe.SqlCeCommand(strOne, con)
                            cmd.Transaction = tran
                            For Each kv In prms.Where(Function(p) strOne.Contains(p.Key))
                                Dim prm As Data.Common.DbParameter = cmd.CreateParameter()
                                prm.ParameterName = kv.Key
                                prm.Value = kv.Value
                                cmd.Parameters.Add(prm)
                            Next
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tran.Commit()
                End Using
            End Using
            ' Set only after Commit succeeds. On an error, selected stays False and the form stays
            ' open.
            pri_key.selected = True
            Close()
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>戻る（保存しない）</summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        Close()
    End Sub

End Class
