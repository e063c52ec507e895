' SQL Server Compact (System.Data.SqlServerCe) の代替実装：SQLite（Mono.Data.Sqlite）上で動作する。
Imports System.Data
Imports System.Data.Common
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    ''' <summary>
    '''     コマンドの代替。実行のたびに CommandText を SQLite 用に書き換えて実行します。</summary>
    Public Class SqlCeCommand
        Inherits DbCommand

        Private ReadOnly pri_cmd As New SqliteCommand()
        Private pri_ceCon As SqlCeConnection
        Private pri_ceTran As SqlCeTransaction

        Public Sub New(Optional ByVal prm_sql As String = "", Optional ByVal prm_con As SqlCeConnection = Nothing)
            CommandText = prm_sql
            pri_ceCon = prm_con
        End Sub

        Public Overrides Property CommandText As String
        Public Overrides Property CommandTimeout As Integer
        ''' <summary>
        ''' CommandType is stored but never read. A TableDirect command, which SQL Server Compact
        ''' opens as a whole table by name, is therefore run here as SQL text like any other
        ''' command.
        ''' </summary>
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return pri_ceCon
            End Get
            Set(value As DbConnection)
                pri_ceCon = CType(value, SqlCeConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return pri_ceTran
            End Get
            Set(value As DbTransaction)
                pri_ceTran = CType(value, SqlCeTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return pri_cmd.Parameters
            End Get
        End Property

        ''' <summary>
        '''     SQLite コマンドに接続・トランザクション・書き換えた SQL を渡します。
        '''     書き換え後が空（SET 文など）なら False。</summary>
        Private Function fncPrepare() As Boolean
            pri_cmd.Connection = pri_ceCon.pri_con
            pri_cmd.Transaction = If(pri_ceTran Is Nothing, Nothing, pri_ceTran.pri_tran)
            pri_cmd.CommandText = clsTsqlConv.fncConv(CommandText)
            Return pri_cmd.CommandText.Length > 0
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            If Not fncPrepare() Then Return 0
            Dim intRet As Integer
            Try
                intRet = pri_cmd.ExecuteNonQuery()
            Catch ex As SqliteException When fncFitInsert(ex.Message)
                intRet = pri_cmd.ExecuteNonQuery()
            End Try
            subBitTrigger()
            Return intRet
        End Function

        ''' <summary>
        '''     SQL Server Compact の bit 列は 0 以外の値を 1 として持ちます（True を -1 と書いても 1）。
        '''     SQLite は書いた値のまま持つため、bit 列のある表を作ったら、追加・更新の後に
        '''     0・1 以外の値を 1 に直すトリガーを作ります。</summary>
        Private Sub subBitTrigger()
            Dim mTbl As Match = Regex.Match(pri_cmd.CommandText, "^\s*CREATE\s+TABLE\s+(\[[^\]]+\]|\S+)", RegexOptions.IgnoreCase)
            If Not mTbl.Success Then Return
            Dim strTbl As String = mTbl.Groups(1).Value.Trim("["c, "]"c)
            Dim lstSet As New List(Of String)
            Dim lstWhen As New List(Of String)
            Using cmd As New SqliteCommand("PRAGMA table_info([" & strTbl & "])", pri_cmd.Connection, pri_cmd.Transaction)
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        If String.Equals(rd.GetString(2), "bit", StringComparison.OrdinalIgnoreCase) Then
                            lstSet.Add(String.Format("[{0}] = ([{0}] <> 0)", rd.GetString(1)))
                            lstWhen.Add(String.Format("NEW.[{0}] NOT IN (0, 1)", rd.GetString(1)))
                        End If
                    End While
                End Using
            End Using
            If lstSet.Count = 0 Then Return
            For Each strEvent As String In {"INSERT", "UPDATE"}
                Using cmd As New SqliteCommand(String.Format("CREATE TRIGGER [{0}_bit_{1}] AFTER {1} ON [{0}] WHEN {2} BEGIN UPDATE [{0}] SET {3} WHERE rowid = NEW.rowid; END",
                                                             strTbl, strEvent, String.Join(" OR ", lstWhen), String.Join(", ", lstSet)), pri_cmd.Connection, pri_cmd.Transaction)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ''' <summary>
        '''     列リストの無い INSERT INTO 表 SELECT … の値が表の列より少ないとき、先頭から値の数だけの
        '''     列リストを付けます（残りの列は既定値）。付けたら True。</summary>
        Private Function fncFitInsert(ByVal prm_msg As String) As Boolean
            Dim mErr As Match = Regex.Match(prm_msg, "table (.+) has \d+ columns but (\d+) values were supplied")
            Dim mIns As Match = Regex.Match(pri_cmd.CommandText, "^\s*INSERT\s+INTO\s+(\[[^\]]+\]|\S+)\s+SELECT", RegexOptions.IgnoreCase)
            If Not mErr.Success OrElse Not mIns.Success Then Return False
            Dim lstCol As New List(Of String)
            Using cmd As New SqliteCommand("PRAGMA table_info([" & mErr.Groups(1).Value & "])", pri_cmd.Connection)
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    While lstCol.Count < CInt(mErr.Groups(2).Value) AndAlso rd.Read()
                        lstCol.Add("[" & rd.GetString(1) & "]")
                    End While
                End Using
            End Using
            pri_cmd.CommandText = pri_cmd.CommandText.Insert(mIns.Groups(1).Index + mIns.Groups(1).Length, " (" & String.Join(", ", lstCol) & ")")
            Return True
        End Function

        Public Overrides Function ExecuteScalar() As Object
            If Not fncPrepare() Then Return Nothing
            Return pri_cmd.ExecuteScalar()
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            fncPrepare()
            Return pri_cmd.ExecuteReader(behavior)
        End Function

        Public Overrides Sub Prepare()
            fncPrepare()
        End Sub

        Public Overrides Sub Cancel()
            pri_cmd.Cancel()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return pri_cmd.CreateParameter()
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then pri_cmd.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    '''     データアダプタの代替（Fill に使う SelectCommand を作るだけ）。</summary>
    Public Class SqlCeDataAdapter
        Inherits DbDataAdapter

        Public Sub New(ByVal prm_sql As String, ByVal prm_conStr As String)
            SelectCommand = New SqlCeCommand(prm_sql, New SqlCeConnection(prm_conStr))
        End Sub

        Public Sub New(ByVal prm_cmd As SqlCeCommand)
            SelectCommand = prm_cmd
        End Sub

        ''' <summary>
        '''     式の列（宣言型の無い列）は SQLite が先頭行の値で型を決めるため、後の行の小数が切れます。
        '''     空の表には列を読み取り順に先に作り、数値の式の列は Decimal（SQL Server の money/numeric）にします。</summary>
        Protected Overrides Function Fill(ByVal dataTables() As DataTable, ByVal dataReader As IDataReader, ByVal startRecord As Integer, ByVal maxRecords As Integer) As Integer
            If dataTables.Length = 1 AndAlso dataTables(0).Columns.Count = 0 Then
                For i As Integer = 0 To dataReader.FieldCount - 1
                    Dim typ As Type = dataReader.GetFieldType(i)
                    If dataReader.GetDataTypeName(i) = "" AndAlso (typ Is GetType(Long) OrElse typ Is GetType(Double)) Then typ = GetType(Decimal)
                    '同じ名前の列は Fill と同じく 名前1, 名前2 … とする
                    Dim strName As String = dataReader.GetName(i)
                    Dim intNo As Integer = 0
                    While dataTables(0).Columns.Contains(If(intNo = 0, strName, strName & intNo))
                        intNo += 1
                    End While
                    dataTables(0).Columns.Add(If(intNo = 0, strName, strName & intNo), typ)
                Next
            End If
            Return MyBase.Fill(dataTables, dataReader, startRecord, maxRecords)
        End Function

    End Class

    ''' <summary>
    '''     エンジンの代替。Shrink/Compact は SQLite の VACUUM で行います。</summary>
    Public Class SqlCeEngine

        Private ReadOnly pri_conStr As String

        Public Sub New(ByVal prm_conStr As String)
            pri_conStr = prm_conStr
        End Sub

        ''' <summary>
        '''     空き領域を詰めます。</summary>
        Public Sub Shrink()
            subVacuum("VACUUM")
        End Sub

        ''' <summary>
        '''     最適化します。接続文字列を渡すとその Data Source へ最適化した複写を作ります。</summary>
        Public Sub Compact(ByVal prm_destConStr As String)
            If String.IsNullOrEmpty(prm_destConStr) Then
                subVacuum("VACUUM")
            Else
                subVacuum("VACUUM INTO '" & SqlCeConnection.fncGetPath(prm_destConStr).Replace("'", "''") & "'")
            End If
        End Sub

        Private Sub subVacuum(ByVal prm_sql As String)
            Using con As SqliteConnection = SqlCeConnection.fncOpenSqlite(pri_conStr)
                Using cmd As New SqliteCommand(prm_sql, con)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
