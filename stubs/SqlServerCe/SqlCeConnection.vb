' SQL Server Compact (System.Data.SqlServerCe) の代替実装：SQLite（Mono.Data.Sqlite）上で動作する。
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    ''' <summary>
    '''     SQL Server Compact 接続の代替。Data Source のファイルを SQLite データベースとして開きます。
    '''     パスワードは受け付けますが暗号化には使いません。</summary>
    Public Class SqlCeConnection
        Inherits DbConnection

        Friend pri_con As SqliteConnection
        Private pri_conStr As String = ""

        Shared Sub New()
            ' T-SQL 関数の代わりを SQLite に登録する（以後に開く接続すべてで有効）
            clsCeFunc.subRegister()
        End Sub

        Public Sub New(ByVal prm_conStr As String)
            pri_conStr = prm_conStr
        End Sub

        ''' <summary>
        '''     接続文字列から Data Source のパスを取り出します（\ は / に置き換え）。</summary>
        Friend Shared Function fncGetPath(ByVal prm_conStr As String) As String
            For Each strPart As String In prm_conStr.Split(";"c)
                Dim intEq As Integer = strPart.IndexOf("="c)
                If intEq > 0 AndAlso strPart.Substring(0, intEq).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return strPart.Substring(intEq + 1).Trim().Replace("\"c, "/"c)
                End If
            Next
            Throw New ArgumentException("Data Source がありません。", "connectionString")
        End Function

        ''' <summary>
        '''     SQLite 接続を作ります。SQL Server Compact と同じく、ファイルが無ければ失敗します。</summary>
        Friend Shared Function fncOpenSqlite(ByVal prm_conStr As String) As SqliteConnection
            Dim strPath As String = fncGetPath(prm_conStr)
            If Not File.Exists(strPath) Then
                Throw New FileNotFoundException("データベースファイルが見つかりません。", strPath)
            End If
            ' Only the path is taken from the connection string. Other keywords that SQL Server
            ' Compact honors, such as Mode, are dropped, and the busy timeout is fixed at 60
            ' seconds whatever the string says.
            Dim con As New SqliteConnection("Data Source=" & strPath & ";Default Timeout=60")
            con.Open()
            Return con
        End Function

        Public Overrides Property ConnectionString As String
            Get
                Return pri_conStr
            End Get
            Set(value As String)
                pri_conStr = value
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return fncGetPath(pri_conStr)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "SQLite " & pri_con.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(pri_con Is Nothing, ConnectionState.Closed, pri_con.State)
            End Get
        End Property

        Public Overrides Sub Open()
            If pri_con Is Nothing Then pri_con = fncOpenSqlite(pri_conStr)
        End Sub

        Public Overrides Sub Close()
            If pri_con Is Nothing Then Return
            pri_con.Dispose()
            pri_con = Nothing
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Function GetSchema(ByVal collectionName As String) As DataTable
            Return pri_con.GetSchema(collectionName)
        End Function

        ''' <summary>
        ''' The isolationLevel argument is ignored and SQLite's own default transaction is begun,
        ''' whereas SQL Server Compact applies the requested level.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return New SqlCeTransaction(Me, pri_con.BeginTransaction())
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCeCommand("", Me)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    '''     トランザクションの代替（SQLite のトランザクションに委ねる）。</summary>
    Public Class SqlCeTransaction
        Inherits DbTransaction

        Private ReadOnly pri_ceCon As SqlCeConnection
        Friend ReadOnly pri_tran As SqliteTransaction

        Friend Sub New(ByVal prm_con As SqlCeConnection, ByVal prm_tran As SqliteTransaction)
            pri_ceCon = prm_con
            pri_tran = prm_tran
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return pri_ceCon
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return pri_tran.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            pri_tran.Commit()
        End Sub

        Public Overrides Sub Rollback()
            pri_tran.Rollback()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then pri_tran.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
