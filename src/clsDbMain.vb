' Central data-access helper: it builds connection strings, opens SQL Server, SQL Server Compact
' or Access (OLE DB) connections, fills DataTables from queries and runs arrays of SQL statements
' with or without a transaction. A read in fncGetTblData maps a data-kind value to a business
' kind, lets the matching builder class produce the SELECT text, then fills a DataTable through a
' provider-specific adapter; fncGetQueryData does the same fill for caller-written SQL. Writes go
' through fncSetDbObjectOpen, which hands back an open connection and command that the calling
' method closes and disposes. When a connection string or database kind is not passed, the shared
' clsShard.pub_CnStr and clsShard.pub_DbKind are used, so those must be set before most calls. The
' remaining helpers generate SQL text for the T_献立 tables and 栄養価 columns, run SQL Server backup,
' restore, drop and rename through a master-database connection, and drop W_20 work tables.
Option Explicit On

Imports System.Text

''' <summary>
''' The class holds no fields; every method works only from its arguments and the shared clsShard
''' values, so a new instance can be made per use, as subDropWkTbl does.
''' </summary>
Public Class clsDbMain

#Region "クラス定数、変数定義"

#End Region

#Region "データベースオブジェクト操作"

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     業務コードから業務区分を取得します。</summary>
    ''' <param name="prm_data_kind">     (INP)データ種</param>
    ''' <returns>
    '''     業務区分</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetGyoumuKind(ByVal prm_data_kind As clsEnum.e_data_kind) As clsEnum.e_gyoumu_kind

        ' The business kind is the leading two decimal digits of the data-kind's integer value, so
        ' a meaningful result needs data-kind values that carry their business kind as the first
        ' two digits. Example: 1203 becomes "1203", then "12", then 12 cast to e_gyoumu_kind. A
        ' value below 10 gives a one-character string, so Substring(0, 2) throws and the error
        ' leaves as a ThrowException; -5 gives "-5" and so -5.
        Try

            Dim work1 As Integer

            work1 = CType(prm_data_kind, Integer)
            Return CType(CType(work1.ToString.Substring(0, 2), Integer), clsEnum.e_gyoumu_kind)

        Catch ex As clsShard.ThrowException
            ' An existing ThrowException has subAddKeiro called with this class and method name
            ' and is rethrown; any other exception is wrapped in a new ThrowException that keeps
            ' the original as inner exception. Most methods below follow this same two-branch
            ' pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     データベース接続文字列を取得します。</summary>
    ''' <param name="prm_db_kind">       (INP)データベースの種類   </param>
    ''' <param name="prm_db_name">       (INP)データベース名       </param>
    ''' <param name="prm_db_con_kind">   (INP)データベース接続方法 </param>
    ''' <param name="prm_connect_test">  (INP)接続チェックを行う場合：True </param>
    ''' <returns>
    '''     接続文字列</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetConStr(ByVal prm_db_kind As clsEnum.e_db_kind _
                                    , ByVal prm_db_name As String _
                                    , ByVal prm_pass As String _
                                    , Optional ByVal prm_db_con_kind As clsEnum.e_con_kind = clsEnum.e_con_kind.local_compact _
                                    , Optional ByVal prm_key As clsShard.srtPrmKey = Nothing _
                                    , Optional ByVal prm_connect_test As Boolean = True _
                                    ) As String

        ' The result stays empty for any case not handled below: an SQL Server kind with a
        ' connection kind other than local_server or remote_server (including the default
        ' local_compact), the Access kind, and any other database kind.
        Dim retConStr As String = ""
        Dim connect_format As String

        Select Case prm_db_kind
            Case clsEnum.e_db_kind.sqlsvr   ' SQLサーバー

                ' prm_key supplies the user ID and password for both SQL Server forms; the remote
                ' form joins IP and port with a comma, the host,port form accepted in Data Source,
                ' so IP x and port y give Data Source=x,y.
                connect_format = "Data Source={0};Initial Catalog={1};User ID={2};Password={3}"

                Select Case prm_db_con_kind
                    Case clsEnum.e_con_kind.local_server
                        ' ローカルSQLサーバー
                        retConStr = String.Format(connect_format, "(local)", prm_db_name, prm_key.sqlserver_uid, prm_key.sqlserver_pwd)
                    Case clsEnum.e_con_kind.remote_server
                        ' リモートSQLサーバー
                        retConStr = String.Format(connect_format, prm_key.sqlserver_ip + "," + prm_key.sqlserver_sql_port, prm_db_name, prm_key.sqlserver_uid, prm_key.sqlserver_pwd)
                End Select

            ' For SQL Server Compact, prm_db_name is used as the Data Source (the database file)
            ' and prm_pass as its password; Max Database Size is given in megabytes.
            Case clsEnum.e_db_kind.sqlcpt   ' SQLサーバー コンパクト
                ' SQLコンパクト

                retConStr = String.Format("Data Source={0};Password ={1};Max Database Size=4000;", prm_db_name, prm_pass)
                ' With the test on, a trial open checks that the password form works; if that open
                ' throws for any reason, the method returns a string with the Data Source only,
                ' without a password. Passing False returns the password form untested.
                If prm_connect_test = True Then
                    ' 接続チェックを行う
                    Try
                        Using connection As New SqlServerCe.SqlCeConnection(retConStr)
                            connection.Open()
                            connection.Close()
                        End Using
                    Catch ex As Exception
                        retConStr = String.Format("Data Source={0};", prm_db_name)
                    End Try
                End If

            ' No string is built for Access, so the empty string is returned.
            Case clsEnum.e_db_kind.access
                ' Access

        End Select

        Return retConStr

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     テーブルデータをデータテーブル形式で取得します。</summary>
    ''' <param name="prm_data_kind">       (INP)データ種類   </param>
    ''' <param name="prm_strSelect">       (INP)Selectステートメント </param>
    ''' <param name="prm_strWhere">        (INP)Whereステートメント  </param>
    ''' <param name="prm_strTblNm">        (INP)テーブル名         </param>
    ''' <param name="prm_strFlg">          (INP)処理モード         </param>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <param name="prm_db_kind">         (INP)データベース種類      </param>
    ''' <returns>
    '''     データテーブル</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Overridable Function fncGetTblData(ByVal prm_data_kind As clsEnum.e_data_kind, _
                                              Optional ByVal prm_strSelect As String = "", _
                                              Optional ByVal prm_strWhere As String = "", _
                                              Optional ByVal prm_strTblNm As String = "", _
                                              Optional ByVal prm_strFlg As String = "", _
                                              Optional ByVal prm_con_str As String = "", _
                                              Optional ByVal prm_db_kind As clsEnum.e_db_kind = Nothing _
                                              ) As DataTable

        Dim retDataTable As New DataTable
        Dim con_str As String
        Dim sqlstr As String
        Dim dbObj As Object
        Dim db_kind As clsEnum.e_db_kind
        Dim gyoumu As String
        Dim SDA_Sqlsvr As SqlClient.SqlDataAdapter
        Dim icnt_Sqlsvr As Integer
        Dim SDA_Sqlcpt As SqlServerCe.SqlCeDataAdapter
        Dim icnt_Sqlcpt As Integer
        Dim SDA_Access As OleDb.OleDbDataAdapter
        Dim icnt_Access As Integer

        sqlstr = ""
        dbObj = Nothing
        gyoumu = ""

        ' データベース接続文字列
        con_str = If(prm_con_str.Length > 0, prm_con_str, clsShard.pub_CnStr)

        ' データベースの種類
        db_kind = prm_db_kind

        ' Comparing an enum with Nothing compares it with 0, so passing the e_db_kind member whose
        ' value is 0 counts as not given. The kind is then sniffed from prm_con_str, not con_str:
        ' text containing ".sdf" or ".cal" means SQL Server Compact, and an empty prm_con_str
        ' (where con_str fell back to clsShard.pub_CnStr) always yields clsShard.pub_DbKind.
        ' prm_con_str must not be Nothing, since its Length is read.
        If prm_db_kind = Nothing Then
            ' 指定がなければ、文字列で判断する
            If InStr(prm_con_str, ".sdf") > 0 OrElse InStr(prm_con_str, ".cal") > 0 Then
                db_kind = clsEnum.e_db_kind.sqlcpt
            Else
                ' その他はアプリケーション共通の値を取る
                db_kind = clsShard.pub_DbKind
            End If
        End If

        ' The business kind picks one builder class; the builder is called late-bound through
        ' fncGetSqlString, so every class created here must expose that method taking the data
        ' kind, select, where, table name and mode strings in that order.
        Try

            ' 処理業務によって処理クラスを判断
            Select Case Me.fncGetGyoumuKind(prm_data_kind)

                ' Four master business kinds share the same builder, clsDbSqlMaster.
                Case clsEnum.e_gyoumu_kind.m_master, clsEnum.e_gyoumu_kind.m_master2, clsEnum.e_gyoumu_kind.m_master3, clsEnum.e_gyoumu_kind.m_master4
                    ' マスター登録
                    gyoumu = "マスター登録"
                    dbObj = New clsDbSqlMaster

                Case clsEnum.e_gyoumu_kind.m_genka
                    ' 原価管理
                    gyoumu = "原案関連"
                    dbObj = New clsDbSqlGen

                Case clsEnum.e_gyoumu_kind.m_konsado
                    ' 献立作成
                    gyoumu = "献立関連"
                    dbObj = New clsDbSqlKon

                Case clsEnum.e_gyoumu_kind.m_tenpo
                    ' 店登録
                    gyoumu = "食数関連"
                    dbObj = New clsDbSqlShs

                Case clsEnum.e_gyoumu_kind.m_kojin
                    ' 個人登録
                    gyoumu = "個人関連"
                    dbObj = New clsDbSqlKojin

                Case clsEnum.e_gyoumu_kind.m_shokuhin
                    ' 食品登録
                    gyoumu = "食品関連"
                    dbObj = New clsDbSqlShn

                Case clsEnum.e_gyoumu_kind.m_hacchu
                    ' 発注入力
                    gyoumu = "発注関連"
                    dbObj = New clsDbSqlhac

                Case clsEnum.e_gyoumu_kind.m_namelist
                    ' 名称リスト
                    gyoumu = "名称リスト"
                    dbObj = New clsDbSqlNm

                Case clsEnum.e_gyoumu_kind.m_jisseki
                    ' 実績
                    gyoumu = "実績関連"
                    dbObj = New clsDbSqlJsk

                Case clsEnum.e_gyoumu_kind.m_print
                    ' 帳票
                    gyoumu = "帳票関連"
                    dbObj = New clsDbSqlPri

                Case clsEnum.e_gyoumu_kind.m_others
                    ' その他
                    gyoumu = "その他"
                    dbObj = New clsDbSqlOth

            End Select

            ' Select文取得
            sqlstr = dbObj.fncGetSqlString(prm_data_kind, prm_strSelect, prm_strWhere, prm_strTblNm, prm_strFlg)


            ' An adapter built from SQL text and a connection string creates its own connection,
            ' and Fill opens and closes it. Rows are added to retDataTable; a database kind
            ' matching no case returns the table empty.
            Select Case db_kind

                Case clsEnum.e_db_kind.sqlsvr, clsEnum.e_db_kind.sqlexp ' SQLサーバー
                    ' Only the SQL Server adapter gets CommandTimeout 0, which ADO.NET treats as
                    ' no time limit; the Compact and Access adapters keep their provider defaults.
                    SDA_Sqlsvr = New SqlClient.SqlDataAdapter(sqlstr, con_str)
                    ' Fillメソッドでデータを取得
                    SDA_Sqlsvr.SelectCommand.CommandTimeout = 0
                    icnt_Sqlsvr = 0
                    Do
                        If Not IsNothing(SDA_Sqlsvr) Then
                            ' データセットに読み込み
                            SDA_Sqlsvr.Fill(retDataTable)
                            Exit Do
                        Else
                            Threading.Thread.Sleep(1000)
                            icnt_Sqlsvr += 1
                            If icnt_Sqlsvr > 2 Then Exit Do
                        End If
                    Loop


                Case clsEnum.e_db_kind.sqlcpt   ' SQLコンパクト
                    SDA_Sqlcpt = New SqlServerCe.SqlCeDataAdapter(sqlstr, con_str)
                    ' Fillメソッドでデータを取得
                    icnt_Sqlcpt = 0
                    Do
                        If Not IsNothing(SDA_Sqlcpt) Then
                            ' データセットに読み込み
                            SDA_Sqlcpt.Fill(retDataTable)
                            Exit Do
                        Else
                            Threading.Thread.Sleep(1000)
                            icnt_Sqlcpt += 1
                            If icnt_Sqlcpt > 2 Then Exit Do
                        End If
                    Loop

                Case clsEnum.e_db_kind.access
                    SDA_Access = New OleDb.OleDbDataAdapter(sqlstr, con_str)
                    ' Fillメソッドでデータを取得
                    icnt_Access = 0
                    Do
                        If Not IsNothing(SDA_Access) Then
                            ' データセットに読み込み
                            SDA_Access.Fill(retDataTable)
                            Exit Do
                        Else
                            Threading.Thread.Sleep(1000)
                            icnt_Access += 1
                            If icnt_Access > 2 Then Exit Do
                        End If
                    Loop

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' The detail text names the builder, the data kind and the first 45 characters of the
            ' SQL; PadLeft(45) guarantees at least 45 characters so Substring cannot overrun.
            ' Example: "SELECT 1" becomes 37 spaces followed by "SELECT 1", while a 200-character
            ' statement is cut to its first 45 characters.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, dbObj.ToString & " [" & prm_data_kind.ToString & "]" & Environment.NewLine & sqlstr.PadLeft(45).Substring(0, 45))
        End Try

        Return retDataTable

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     クエリデータをデータテーブル形式で取得します。</summary>
    ''' <param name="prm_sql">       (INP)SQL   </param>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <param name="prm_db_kind">         (INP)データベース種類      </param>
    ''' <returns>
    '''     データテーブル</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetQueryData(ByVal prm_sql As String _
                                    , Optional ByVal prm_con_str As String = "" _
                                    , Optional ByVal prm_db_kind As clsEnum.e_db_kind = Nothing _
                                    ) As DataTable

        Dim retDataTable As New DataTable
        Dim con_str As String
        Dim sqlstr As String
        Dim dbObj As Object
        Dim db_kind As clsEnum.e_db_kind
        Dim SDA_Sqlsvr As SqlClient.SqlDataAdapter
        Dim icnt_Sqlsvr As Integer
        Dim SDA_Sqlcpt As SqlServerCe.SqlCeDataAdapter
        Dim icnt_Sqlcpt As Integer
        Dim SDA_Access As OleDb.OleDbDataAdapter
        Dim icnt_Access As Integer

        ' The SQL is used unchanged and no builder class is involved, so the caller owns the whole
        ' statement; the connection string and database kind are resolved the same way as in
        ' fncGetTblData.
        sqlstr = prm_sql
        dbObj = Nothing

        ' データベース接続文字列
        con_str = If(prm_con_str.Length > 0, prm_con_str, clsShard.pub_CnStr)

        ' データベースの種類
        db_kind = prm_db_kind

        If prm_db_kind = Nothing Then
            ' 指定がなければ、文字列で判断する
            If InStr(prm_con_str, ".sdf") > 0 OrElse InStr(prm_con_str, ".cal") > 0 Then
                db_kind = clsEnum.e_db_kind.sqlcpt
            Else
                ' その他はアプリケーション共通の値を取る
                db_kind = clsShard.pub_DbKind
            End If
        End If

        Try

            Select Case db_kind

                Case clsEnum.e_db_kind.sqlsvr, clsEnum.e_db_kind.sqlexp ' SQLサーバー
                    SDA_Sqlsvr = New SqlClient.SqlDataAdapter(sqlstr, con_str)
                    ' Fillメソッドでデータを取得
                    SDA_Sqlsvr.SelectCommand.CommandTimeout = 0
                    icnt_Sqlsvr = 0
                    Do
                        If Not IsNothing(SDA_Sqlsvr) Then
                            ' データセットに読み込み
                            SDA_Sqlsvr.Fill(retDataTable)
                            Exit Do
                        Else
                            Threading.Thread.Sleep(1000)
                            icnt_Sqlsvr += 1
                            If icnt_Sqlsvr > 2 Then Exit Do
                        End If
                    Loop

                Case clsEnum.e_db_kind.sqlcpt   ' SQLコンパクト
                    SDA_Sqlcpt = New SqlServerCe.SqlCeDataAdapter(sqlstr, con_str)
                    ' Fillメソッドでデータを取得
                    icnt_Sqlcpt = 0
                    Do
                        If Not IsNothing(SDA_Sqlcpt) Then
                            ' データセットに読み込み
                            SDA_Sqlcpt.Fill(retDataTable)
                            Exit Do
                        Else
                            Threading.Thread.Sleep(1000)
                            icnt_Sqlcpt += 1
                            If icnt_Sqlcpt > 2 Then Exit Do
                        End If
                    Loop

                Case clsEnum.e_db_kind.access
                    SDA_Access = New OleDb.OleDbDataAdapter(sqlstr, con_str)
                    ' Fillメソッドでデータを取得
                    icnt_Access = 0
                    Do
                        If Not IsNothing(SDA_Access) Then
                            ' データセットに読み込み
                            SDA_Access.Fill(retDataTable)
                            Exit Do
                        Else
                            Threading.Thread.Sleep(1000)
                            icnt_Access += 1
                            If icnt_Access > 2 Then Exit Do
                        End If
                    Loop

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' The error detail keeps only the first 45 characters of prm_sql, padded on the left
            ' when shorter.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, prm_sql.PadLeft(45).Substring(0, 45))
        End Try

        Return retDataTable

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     クエリデータをデータビュー形式で取得します。</summary>
    ''' <param name="prm_sql">       (INP)SQL   </param>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <param name="prm_db_kind">         (INP)データベース種類      </param>
    ''' <returns>
    '''     データビュー</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetQueryDataView(ByVal prm_sql As String _
                                    , Optional ByVal prm_con_str As String = "" _
                                    , Optional ByVal prm_db_kind As clsEnum.e_db_kind = Nothing _
                                    , Optional ByVal prm_row_filter As String = "" _
                                    , Optional ByVal prm_sort As String = "" _
                                    ) As DataView

        Dim retDataView As New DataView

        ' The DataView sits over a fresh DataTable from fncGetQueryData, so filter and sort run in
        ' memory after the query, using DataView expression syntax rather than SQL; empty strings
        ' leave the view unfiltered and in table order.
        retDataView = New DataView(fncGetQueryData(prm_sql, prm_con_str, prm_db_kind))

        If prm_row_filter.Length > 0 Then
            '抽出条件が設定されいる場合
            retDataView.RowFilter = prm_row_filter
        End If

        If prm_sort.Length > 0 Then
            'ソート条件が設定されいる場合
            retDataView.Sort = prm_sort
        End If

        Return retDataView

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     DB主キー更新を行います。</summary>
    ''' <param name="strPrmSql">         (INP)データ更新SQL文  </param>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <param name="prm_ctlProgresBar">   (INP)プログレスバーコント </param>
    ''' <param name="prm_exec_cnt">        (INP)実行単位件数      </param>
    ''' <param name="prm_doevents_cnt">    (INP)処理中を行う件数 </param>
    ''' <param name="prm_db_kind">         (INP)データベース種類      </param>
    ''' <returns>
    '''     更新件数</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Overridable Function fncDbExec(ByVal strPrmSql() As String _
                                            , Optional ByVal prm_con_str As String = "" _
                                            , Optional ByVal prm_ctlProgresBar As uscComProgress = Nothing _
                                            , Optional ByVal prm_exec_cnt As Integer = 1 _
                                            , Optional ByVal prm_doevents_cnt As Integer = 10 _
                                            , Optional ByVal prm_db_kind As clsEnum.e_db_kind = Nothing _
                                            ) As Long

        Dim dbTran As Object
        Dim dbCon As Object
        Dim dbCmd As Object
        Dim db_kind As clsEnum.e_db_kind
        ' retCnt stays -1 when the connection cannot be opened; on success it becomes the number
        ' of statements in strPrmSql, not the number of rows they changed.
        Dim retCnt As Long = -1
        Dim sqlstr_all As New StringBuilder
        Dim sqlstr As String = ""
        Dim sql_stop_org As String = "; " & Environment.NewLine
        Dim i, exec_cnt As Integer

        dbCon = Nothing
        dbCmd = Nothing

        ' データベースの種類
        db_kind = prm_db_kind

        ' No connection-string sniffing happens here: an unspecified kind always means
        ' clsShard.pub_DbKind, even when prm_con_str names a Compact file.
        If prm_db_kind = Nothing Then
            ' その他はアプリケーション共通の値を取る
            db_kind = clsShard.pub_DbKind
        End If

        ' fncSetDbObjectOpen fills dbCon and dbCmd by reference with provider-specific objects
        ' that are used late-bound from here on; when it returns False it has already shown a
        ' message, and this method returns -1 without starting a transaction.
        If Me.fncSetDbObjectOpen(db_kind, dbCon, dbCmd, If(prm_con_str.Length > 0, prm_con_str, clsShard.pub_CnStr)) = False Then
            Return retCnt
        End If

        ' The transaction is also assigned to the command, because ADO.NET providers refuse to
        ' execute a command on a connection with a pending local transaction unless the command is
        ' enlisted in it.
        dbTran = dbCon.BeginTransaction

        dbCmd.Transaction = dbTran

        Try

            ' The lock timeout, in milliseconds, is set for the session through the same command
            ' before any statement runs, so later statements wait on locks for a very long time
            ' instead of failing quickly; the Access kind is left out of this T-SQL setting.
            If Not db_kind = clsEnum.e_db_kind.access Then
                ' Access 以外
                dbCmd.CommandText = "SET LOCK_TIMEOUT 999999999"
                dbCmd.ExecuteNonQuery()
            End If

            dbCmd.CommandTimeout = 0

            ' Only e_db_kind.sqlsvr takes the batched path; every other kind, sqlexp included,
            ' runs the statements one at a time, each with "; " and a newline appended.
            If (Not db_kind = clsEnum.e_db_kind.sqlsvr) Then
                ' SQL Server 以外

                For i = 0 To strPrmSql.Length - 1

                    dbCmd.CommandText = strPrmSql(i) + sql_stop_org
                    dbCmd.ExecuteNonQuery()

                    If Not IsNothing(prm_ctlProgresBar) Then
                        prm_ctlProgresBar.subCountUp()
                        ' With a progress control, DoEvents runs when i Mod prm_doevents_cnt is 0,
                        ' that is at i = 0, 10, 20 with the default 10; a prm_doevents_cnt of 0
                        ' makes Mod throw DivideByZeroException, which is then wrapped.
                        If i Mod prm_doevents_cnt = 0 Then Application.DoEvents()
                    End If

                Next i

                If Not IsNothing(prm_ctlProgresBar) Then prm_ctlProgresBar.subEnd()

            Else ' SQLサーバー

                exec_cnt = 0

                ' Batch size: with the default prm_exec_cnt of 1 it grows with the array, 1000 for
                ' more than 10000 statements, 100 for more than 1000, otherwise 10; any other
                ' prm_exec_cnt sends each statement alone. Example: 2500 statements give batches
                ' of 100, so 25 round trips.
                If prm_exec_cnt = 1 Then
                    If strPrmSql.Length > 10000 Then
                        exec_cnt = 1000
                    ElseIf strPrmSql.Length > 1000 Then
                        exec_cnt = 100
                    Else
                        exec_cnt = 10
                    End If
                Else
                    exec_cnt = 1
                End If

                ' SQLサーバーの場合一括処理
                For i = 1 To strPrmSql.Length

                    ' Sqlサーバーで実行するために
                    ' SQL文の後に「;」と改行を追加して実行する。
                    With sqlstr_all
                        .Append(strPrmSql(i - 1)).Append(sql_stop_org)

                        ' A batch is sent when i reaches a multiple of the batch size or the last
                        ' statement, so a short final batch is always sent. Example: 25 statements
                        ' with size 10 are sent at i = 10, 20 and 25, and the progress control is
                        ' set to those counts.
                        If (i Mod exec_cnt = 0) OrElse (i = strPrmSql.Length) Then
                            sqlstr = sqlstr_all.ToString()
                            dbCmd.CommandText = sqlstr
                            dbCmd.ExecuteNonQuery()
                            ' クリア
                            .Length = 0
                            .Clear()

                            If Not IsNothing(prm_ctlProgresBar) Then
                                prm_ctlProgresBar.subCountValue(i)
                                Application.DoEvents()
                            End If

                        End If

                    End With

                Next i

                If Not IsNothing(prm_ctlProgresBar) Then prm_ctlProgresBar.subEnd()

            End If

            ' An empty array runs no statements, returns 0 and commits an empty transaction.
            retCnt = strPrmSql.Length

            ' Commit comes only after every statement or batch succeeded, so a failure anywhere
            ' rolls back everything this call sent.
            dbTran.Commit()

        Catch ex As clsShard.ThrowException
            ' An incoming ThrowException is rolled back and rethrown without subAddKeiro; any
            ' other exception is wrapped with the first 45 characters of the failing CommandText,
            ' which in the batched path is the start of the whole batch.
            dbTran.Rollback()
            Throw
        Catch ex As Exception
            dbTran.Rollback()

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, dbCmd.CommandText.PadLeft(45).Substring(0, 45))
        Finally
            ' Close and the three Dispose calls run on every path once the open succeeded, after
            ' Commit or after Rollback.
            dbCon.Close()
            dbTran.Dispose()
            dbCmd.Dispose()
            dbCon.Dispose()
        End Try

        Return retCnt
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     DB主キー更新を行います。</summary>
    ''' <param name="strPrmSql">           (INP)データ更新SQL文  </param>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <param name="prm_ctlProgresBar">   (INP)プログレスバーコント </param>
    ''' <param name="prm_exec_cnt">        (INP)実行単位件数      </param>
    ''' <param name="prm_doevents_cnt">    (INP)処理中を行う件数 </param>
    ''' <param name="prm_db_kind">         (INP)データベース種類      </param>
    ''' <returns>
    '''     更新件数</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Overridable Function fncDbExecNoTran(ByVal strPrmSql() As String _
                                            , Optional ByVal prm_con_str As String = "" _
                                            , Optional ByVal prm_ctlProgresBar As uscComProgress = Nothing _
                                            , Optional ByVal prm_exec_cnt As Integer = 1 _
                                            , Optional ByVal prm_doevents_cnt As Integer = 10 _
                                            , Optional ByVal prm_db_kind As clsEnum.e_db_kind = Nothing _
                                            ) As Long

        Dim dbCon As Object
        Dim dbCmd As Object
        Dim db_kind As clsEnum.e_db_kind
        Dim retCnt As Long = -1
        Dim sqlstr_all As New StringBuilder
        Dim sqlstr As String = ""
        Dim sql_stop_org As String = "; " & Environment.NewLine
        Dim i, exec_cnt As Integer

        dbCon = Nothing
        dbCmd = Nothing

        ' データベースの種類
        db_kind = prm_db_kind

        If prm_db_kind = Nothing Then
            ' その他はアプリケーション共通の値を取る
            db_kind = clsShard.pub_DbKind
        End If

        ' Same flow as fncDbExec but without a transaction, so each statement or batch that
        ' completes stays applied even if a later one fails. The restore, drop and rename helpers
        ' send KILL, RESTORE, DROP DATABASE and ALTER DATABASE through this method, since SQL
        ' Server does not allow those statements inside a user transaction.
        If Me.fncSetDbObjectOpen(db_kind, dbCon, dbCmd, If(prm_con_str.Length > 0, prm_con_str, clsShard.pub_CnStr)) = False Then
            Return retCnt
        End If

        Try

            If Not db_kind = clsEnum.e_db_kind.access Then
                ' Access 以外
                dbCmd.CommandText = "SET LOCK_TIMEOUT 999999999"
                dbCmd.ExecuteNonQuery()
            End If

            dbCmd.CommandTimeout = 0

            If (Not db_kind = clsEnum.e_db_kind.sqlsvr) Then
                ' SQL Server 以外

                For i = 0 To strPrmSql.Length - 1

                    dbCmd.CommandText = strPrmSql(i) + sql_stop_org
                    dbCmd.ExecuteNonQuery()

                    If Not IsNothing(prm_ctlProgresBar) Then
                        prm_ctlProgresBar.subCountUp()
                        If i Mod prm_doevents_cnt = 0 Then Application.DoEvents()
                    End If

                Next i

                If Not IsNothing(prm_ctlProgresBar) Then prm_ctlProgresBar.subEnd()

            Else ' SQLサーバー

                exec_cnt = 0

                If prm_exec_cnt = 1 Then
                    If strPrmSql.Length > 10000 Then
                        exec_cnt = 1000
                    ElseIf strPrmSql.Length > 1000 Then
                        exec_cnt = 100
                    Else
                        exec_cnt = 10
                    End If
                Else
                    exec_cnt = 1
                End If

                ' SQLサーバーの場合一括処理
                For i = 1 To strPrmSql.Length

                    ' Sqlサーバーで実行するために
                    ' SQL文の後に「;」と改行を追加して実行する。
                    With sqlstr_all
                        .Append(strPrmSql(i - 1)).Append(sql_stop_org)

                        If (i Mod exec_cnt = 0) OrElse (i = strPrmSql.Length) Then
                            sqlstr = sqlstr_all.ToString()
                            dbCmd.CommandText = sqlstr
                            dbCmd.ExecuteNonQuery()
                            ' クリア
                            .Length = 0
                            .Clear()

                            If Not IsNothing(prm_ctlProgresBar) Then
                                prm_ctlProgresBar.subCountValue(i)
                                Application.DoEvents()
                            End If

                        End If

                    End With

                Next i

                If Not IsNothing(prm_ctlProgresBar) Then prm_ctlProgresBar.subEnd()

            End If

            ' As in fncDbExec, the count is the number of statements submitted, or 0 for an empty
            ' array.
            retCnt = strPrmSql.Length

        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, dbCmd.CommandText.PadLeft(45).Substring(0, 45))
        Finally
            dbCon.Close()
            dbCmd.Dispose()
            dbCon.Dispose()
        End Try

        Return retCnt
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     DB主キー更新を行います。</summary>
    ''' <param name="strPrmSql">           (INP)データ更新SQL文  </param>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <param name="prm_ctlProgresBar">   (INP)プログレスバーコント </param>
    ''' <param name="prm_doevents_cnt">    (INP)処理中を行う件数 </param>
    ''' <returns>
    '''     更新件数</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncDbExecAccess(ByVal strPrmSql() As String _
                                    , ByVal prm_con_str As String _
                                    , Optional ByVal prm_ctlProgresBar As uscComProgress = Nothing _
                                    , Optional ByVal prm_doevents_cnt As Integer = 10 _
                                    ) As Long
        Dim dbTran As Object
        Dim dbCon As Object = Nothing
        Dim dbCmd As Object = Nothing
        ' retCnt starts at -1 and is raised before each execute, so after n statements it holds n
        ' - 1 (five statements give 4), and an empty array returns -1, the same value as a failed
        ' open.
        Dim retCnt As Long = -1
        Dim sqlstr As String = ""
        Dim sql_stop_org As String = "; " & Environment.NewLine
        Dim i As Integer = 0

        ' The Access provider is always used whatever clsShard.pub_DbKind says, prm_con_str has no
        ' fallback, and statements are sent exactly as given without the "; " suffix added
        ' elsewhere.
        If Me.fncSetDbObjectOpen(clsEnum.e_db_kind.access, dbCon, dbCmd, prm_con_str) = False Then
            Return retCnt
        End If

        dbTran = dbCon.BeginTransaction

        dbCmd.Transaction = dbTran

        Try

            dbCmd.CommandTimeout = 0

            For i = 0 To strPrmSql.Length - 1
                retCnt += 1
                dbCmd.CommandText = strPrmSql(i)
                dbCmd.ExecuteNonQuery()
                If Not IsNothing(prm_ctlProgresBar) Then
                    prm_ctlProgresBar.subCountUp()
                    If i Mod prm_doevents_cnt = 0 Then
                        Application.DoEvents()
                        ' After each DoEvents the shared stop flag is checked; a stop returns from
                        ' inside the Try, so Finally closes and disposes with no Commit, and
                        ' closing a connection rolls back its pending transaction, so none of this
                        ' call's statements are kept.
                        If clsShard.pub_stop_flg = True Then Return retCnt
                    End If
                End If
            Next i

            If Not IsNothing(prm_ctlProgresBar) Then prm_ctlProgresBar.subEnd()

            dbTran.Commit()

        Catch ex As clsShard.ThrowException
            dbTran.RollBack()
            Throw
        Catch ex As Exception
            dbTran.RollBack()
            ' The detail adds RecNo, the zero-based index of the statement that failed.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, dbCmd.CommandText.PadLeft(45).Substring(0, 45) & Environment.NewLine & "RecNo=" & i.ToString)
        Finally
            dbCon.Close()
            dbTran.Dispose()
            dbCmd.Dispose()
            dbCon.Dispose()
        End Try

        Return retCnt
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     DB主キー更新を行います。</summary>
    ''' <param name="strPrmSql">           (INP)データ更新SQL文  </param>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <param name="prm_ctlProgresBar">   (INP)プログレスバーコント </param>
    ''' <param name="prm_doevents_cnt">    (INP)処理中を行う件数 </param>
    ''' <returns>
    '''     更新件数</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncDbExecAccessNoTran(ByVal strPrmSql() As String _
                                    , ByVal prm_con_str As String _
                                    , Optional ByVal prm_ctlProgresBar As uscComProgress = Nothing _
                                    , Optional ByVal prm_doevents_cnt As Integer = 10 _
                                    ) As Long
        Dim dbCon As Object = Nothing
        Dim dbCmd As Object = Nothing
        Dim retCnt As Long = -1
        Dim sqlstr As String = ""
        Dim sql_stop_org As String = "; " & Environment.NewLine
        Dim i As Integer = 0

        If Me.fncSetDbObjectOpen(clsEnum.e_db_kind.access, dbCon, dbCmd, prm_con_str) = False Then
            Return retCnt
        End If

        Try

            dbCmd.CommandTimeout = 0

            For i = 0 To strPrmSql.Length - 1
                retCnt += 1
                dbCmd.CommandText = strPrmSql(i)
                dbCmd.ExecuteNonQuery()
                If Not IsNothing(prm_ctlProgresBar) Then
                    prm_ctlProgresBar.subCountUp()
                    If i Mod prm_doevents_cnt = 0 Then
                        Application.DoEvents()
                        ' Without a transaction, statements already run stay applied when the stop
                        ' flag ends the loop early; the returned value is then the number that ran
                        ' minus one.
                        If clsShard.pub_stop_flg = True Then Return retCnt
                    End If
                End If
            Next i

            If Not IsNothing(prm_ctlProgresBar) Then prm_ctlProgresBar.subEnd()

        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, dbCmd.CommandText.PadLeft(45).Substring(0, 45) & Environment.NewLine & "RecNo=" & i.ToString)
        Finally
            dbCon.Close()
            dbCmd.Dispose()
            dbCon.Dispose()
        End Try

        Return retCnt
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     ワークテーブル作成を行います。</summary>
    ''' <param name="prm_strTblName">     (INP)テーブル名         </param>
    ''' <param name="prm_strWkTblName">   (INP)ワークテーブル名  </param>
    ''' <param name="prm_strWhere">       (INP)Whereステートメント  </param>
    ''' <returns>
    '''     更新件数</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncMakeWkTbl(ByVal prm_strTblName As String _
                                  , ByVal prm_strWkTblName As String _
                                  , ByVal prm_strWhere As String _
                                  , Optional ByVal prm_del_where As String = "" _
                                  ) As Long

        Dim dbCon As Object = Nothing
        Dim dbCmd As Object = Nothing
        Dim i As Integer
        Dim retCnt As Long = -1
        Dim strTblNm As String = ""
        Dim strWkTblNm As String = ""
        Dim strTmpWhere As String = ""
        Dim strDelTable As String = ""
        Dim aTblNm() As String
        Dim aWkTblNm() As String
        Dim strDelWhere As String = ""

        ' prm_strTblName and prm_strWkTblName are tab-separated lists matched by position: the
        ' i-th source table is copied into the i-th work table. Blank source entries are skipped,
        ' and a work list shorter than the source list makes the index fail into the catch.
        Try
            ' ワークテーブル名取得
            If prm_strWhere <> "" Then
                strTmpWhere = " WHERE " & prm_strWhere
            End If

            ' 削除用
            If prm_del_where <> "" Then
                strDelWhere = " WHERE " & prm_del_where
            End If

            ' 接続を実行する
            Me.fncSetDbObjectOpen(clsShard.pub_DbKind, dbCon, dbCmd, clsShard.pub_CnStr)

            '  配列に入れる
            aTblNm = Split(prm_strTblName, vbTab)
            aWkTblNm = Split(prm_strWkTblName, vbTab)

            If IsArray(aTblNm) = True Then

                For i = 0 To UBound(aTblNm)
                    If Trim(aTblNm(i)) <> "" Then
                        strTblNm = aTblNm(i).Trim
                        strWkTblNm = aWkTblNm(i).Trim

                        '-------------------------------------------------------------
                        ' ワークテーブルのデータを削除
                        '-------------------------------------------------------------
                        dbCmd.CommandText = "DELETE FROM " & strWkTblNm & strDelWhere
                        dbCmd.ExecuteNonQuery()

                        ' Each work table is first emptied, limited by prm_del_where when given,
                        ' then refilled with INSERT ... SELECT *, which matches columns by
                        ' position, so each work table needs the same column count and order as
                        ' its source. Delete and insert are separate statements without a
                        ' transaction.
                        strDelTable = "INSERT INTO {0} SELECT * FROM {1} {2} "

                        strDelTable = String.Format(strDelTable, strWkTblNm, strTblNm, strTmpWhere)

                        dbCmd.CommandText = strDelTable

                        ' retCnt is overwritten on each pair, so the result is the row count
                        ' inserted for the last non-blank table only; with no non-blank names it
                        ' stays -1.
                        retCnt = dbCmd.ExecuteNonQuery()
                    End If
                Next

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' Disposing the connection also closes it.
            dbCon.Dispose()
        End Try

        Return retCnt

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     テーブル一覧を取得します。</summary>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <returns>
    '''     テーブル一覧</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetTblList( _
                            Optional ByVal prm_con_str As String = "" _
                            , Optional ByVal prm_row_filter As String = "" _
                            ) As DataTable
        Dim retDt As DataTable = Nothing
        Dim dbCon As Object = Nothing
        Dim dbCmd As Object = Nothing
        Dim dataview As DataView

        Try

            ' The connection is opened with clsShard.pub_DbKind whatever prm_con_str points at; if
            ' the open returns False, retDt stays Nothing.
            If Me.fncSetDbObjectOpen( _
                        clsShard.pub_DbKind _
                        , dbCon _
                        , dbCmd _
                        , If(prm_con_str.Length = 0, clsShard.pub_CnStr, prm_con_str)) = True Then

                ' SQL Server and every kind other than Compact read the provider's
                ' GetSchema("Tables") collection, whose rows carry the TABLE_NAME column read by
                ' subDropWkTbl. The Compact branch ignores the opened connection and prm_con_str
                ' and reads through fncGetTblData with the o_tbllst data kind, which uses the
                ' default connection.
                Select Case clsShard.pub_DbKind

                    Case clsEnum.e_db_kind.sqlsvr
                        retDt = dbCon.GetSchema("Tables")

                    Case clsEnum.e_db_kind.sqlcpt

                        retDt = fncGetTblData(clsEnum.e_data_kind.o_tbllst)

                    Case Else
                        retDt = dbCon.GetSchema("Tables")

                End Select
            End If

            ' The filter is a DataView RowFilter expression, and ToTable copies only the matching
            ' rows into a new table.
            If prm_row_filter.Length > 0 Then
                '抽出条件が設定されいる場合
                dataview = New DataView(retDt)
                dataview.RowFilter = prm_row_filter
                retDt = dataview.ToTable
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            dbCon.Dispose()

        End Try

        Return retDt

    End Function
#End Region

#Region "データベース接続"

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     データベース接続オブジェクトを生成しオープンします。</summary>
    ''' <param name="prm_db_kind">        (INP)データベース区分             </param>
    ''' <param name="dbCon">     (I/O)データベース接続      </param>
    ''' <param name="dbCommand">  (I/O)データベースコマンドオブジェクト   </param>
    ''' <param name="strConStr">   (INP)データベース接続文字列  </param>
    ''' <returns>
    '''     接続状況：True=成功</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Private Function fncSetDbObjectOpen(ByVal prm_db_kind As clsEnum.e_db_kind _
                                        , ByRef dbCon As Object _
                                        , ByRef dbCommand As Object _
                                        , ByVal strConStr As String _
                                        ) As Boolean
        ' dbCon and dbCommand are ByRef outputs: the caller gets the provider's connection and
        ' command, with the command already bound to the connection, and is responsible for
        ' closing and disposing both.
        Dim retResult As Boolean = False
        Dim retryCount As Integer

        Try
            ' データベース接続オブジェクト
            Select Case prm_db_kind
                Case clsEnum.e_db_kind.sqlsvr, clsEnum.e_db_kind.sqlexp
                    ' SQLデータベース接続
                    dbCon = New SqlClient.SqlConnection(strConStr)
                    ' データベースコマンドオブジェクト
                    dbCommand = New SqlClient.SqlCommand()
                Case clsEnum.e_db_kind.sqlcpt
                    ' SQLコンパクトデータベース接続
                    dbCon = New SqlServerCe.SqlCeConnection(strConStr)
                    ' データベースコマンドオブジェクト
                    dbCommand = New SqlServerCe.SqlCeCommand()
                Case clsEnum.e_db_kind.access
                    ' ACCESSデータベース接続オブジェクト
                    dbCon = New OleDb.OleDbConnection(strConStr)
                    ' データベースコマンドオブジェクト
                    dbCommand = New OleDb.OleDbCommand()
            End Select

            ' データベースコマンドオブジェクト
            With dbCommand
                ' データベース接続
                .Connection = dbCon
            End With

            retryCount = 0

            ' The loop ends on the first Open that leaves the connection in the Open state, or
            ' after three tries; an exception thrown by Open is not retried here but wrapped by
            ' the catch.
            Do
                ' データベース接続 
                dbCon.Open()

                ' データベース接続状態チェック 
                If dbCon.State = ConnectionState.Open Then
                    retResult = True
                    Exit Do
                End If
                retryCount += 1
                If retryCount > 2 Then
                    Exit Do
                End If
            Loop

            ' データベース接続取得チェック
            If retResult = False Then
                ' Failure is reported both to the user through clsShard.fncShowMessage and by the
                ' False result, which fncDbExec and its variants turn into -1 and fncExecSqlBackup
                ' into False.
                clsShard.fncShowMessage(clsEnum.e_msg_no.any, "接続エラー", "データベースの接続に失敗しました。", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1, "", False)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return retResult
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     SQLコンパクトデータベースをシュリンクします。</summary>
    ''' <param name="strConStr">          (INP)対象データベース接続文字列 </param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Sub subDbShrink(ByVal strConStr As String)
        Dim SCE As SqlServerCe.SqlCeEngine

        ' SqlCeEngine.Shrink reclaims empty pages inside the existing database file; DoEvents
        ' before and after lets the window repaint around the blocking call.
        Try

            Call Application.DoEvents()

            SCE = New SqlServerCe.SqlCeEngine(strConStr)

            SCE.Shrink()

            Call Application.DoEvents()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     SQLコンパクトデータベースをコンパクトします。</summary>
    ''' <param name="strConStr">          (INP)対象データベース接続文字列 </param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Sub subDbCompact(ByVal strConStr As String, Optional ByVal prm_CopyConStr As String = Nothing)
        Dim SCE As SqlServerCe.SqlCeEngine

        Try

            ' Compact with a Nothing destination compacts the database in place; given a
            ' destination connection string, the compacted copy is written there and the source
            ' file is left as it is.
            Application.DoEvents()

            SCE = New SqlServerCe.SqlCeEngine(strConStr)

            SCE.Compact(prm_CopyConStr)

            Application.DoEvents()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

#Region "ユーティリティ"

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     データベースを更新する日時（時分秒）を取得します。</summary>
    ''' <returns>
    '''     （yyyymmddhhmmss）</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetUpdTime() As String

        ' The result is a fixed 14-digit local timestamp with a 24-hour hour, so values compare as
        ' text in time order; fncExecSqlRestore uses it to keep restored file names distinct.
        Return Date.Now.ToString("yyyyMMddHHmmss")

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     オブジェクト名を「[]」で囲んだ識別子に変換します。</summary>
    ''' <param name="prm_name">     (INP)オブジェクト名 </param>
    ''' <returns>
    '''     識別子</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Private Function fncQuoteName(ByVal prm_name As String) As String
        ' Brackets make the name a SQL Server delimited identifier; a closing bracket inside is
        ' doubled so it cannot end the identifier early. Example: "a]b" becomes "[a]]b]", and
        ' Nothing becomes "[]".
        Return "[" & If(prm_name, "").Replace("]", "]]") & "]"
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     文字列中に「'」の条件が含まれている場合に「''」に変換します。</summary>
    ''' <param name="value">     (I/O)文字列 </param>
    ''' <returns>
    '''     対象無し：パラメータをそのまま返す
    '''     対象あり：「'」を「''」に変換して返す</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncStzSql(ByVal value As String) As String
        Dim retstr As String = ""

        ' Doubling single quotes keeps the text inside a '...' literal, and Nothing gives an empty
        ' string; the caller still supplies the surrounding quotes. Example: "it's" becomes
        ' "it''s".
        If IsNothing(value) = False Then
            retstr = value.Replace("'", "''")
        End If

        Return retstr

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     献立削除用SQL作成します。</summary>
    ''' <param name="strSql">          (I/o)作成したSQL </param>
    ''' <param name="intSqlIdx">       (I/O)作成した件数 </param>
    ''' <param name="strWhere">        (INP)Whereステートメント</param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Sub subMakeDelKonSql(ByVal syori_kind As clsEnum.e_kon_kind, ByRef strSql() As String, ByRef intSqlIdx As Integer, ByVal strWhere As String)
        Dim zissai_yotei As String

        Try
            ' intSqlIdx is the index of the last filled slot: pass -1 with a Nothing array to
            ' start, and on return it points at the third new statement. {0} becomes 実績 for the
            ' jisseki kind and 予定 for every other kind, so the targets are T_献立実績, T_献立実績料理 and
            ' T_献立実績食品 or their 予定 counterparts, in that order.
            zissai_yotei = If(syori_kind = clsEnum.e_kon_kind.jisseki, "実績", "予定")

            ' 献立データ削除コマンドSQL作成
            intSqlIdx += 1
            ReDim Preserve strSql(intSqlIdx)

            strSql(intSqlIdx) = "DELETE FROM T_献立{0} " & Environment.NewLine
            strSql(intSqlIdx) += strWhere

            ' strWhere is joined before String.Format runs, so any brace in it is read as a format
            ' item, and a literal { or } in the condition makes Format throw.
            strSql(intSqlIdx) = String.Format(strSql(intSqlIdx), zissai_yotei)

            ' 献立料理データ削除コマンドSQL作成
            intSqlIdx += 1
            ReDim Preserve strSql(intSqlIdx)

            strSql(intSqlIdx) = "DELETE FROM T_献立{0}料理 " & Environment.NewLine
            strSql(intSqlIdx) += strWhere

            strSql(intSqlIdx) = String.Format(strSql(intSqlIdx), zissai_yotei)

            ' 献立食品データ削除コマンドSQL作成
            intSqlIdx += 1
            ReDim Preserve strSql(intSqlIdx)

            strSql(intSqlIdx) = "DELETE FROM T_献立{0}食品 " & Environment.NewLine
            strSql(intSqlIdx) += strWhere

            strSql(intSqlIdx) = String.Format(strSql(intSqlIdx), zissai_yotei)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     数量を再計算するSQL文を取得します。</summary>
    '''     ※コールする前に使用量単位を更新すること
    ''' <param name="strSql">           (I/O)作成したSQL </param>
    ''' <param name="intSqlIdx">        (I/O)作成した件数 </param>
    ''' <param name="prm_where_join"> (INP)結合ステートメント  </param>
    ''' <param name="prm_upd_user">         (INP)更新者  </param>
    ''' <param name="prm_upd_time">        (INP)更新時刻 </param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Sub fncGetSqlMakeJsk(ByRef strSql() As String, ByRef intSqlIdx As Integer, ByVal prm_where_join As String _
                                , ByVal prm_upd_user As String, ByVal prm_upd_time As String, Optional ByVal prm_del As Boolean = True)
        Try

            ' With prm_del, four DELETE statements remove the rows selected by prm_where_join,
            ' which must be text that can follow FROM <table> A in each statement. String.Format
            ' with no arguments still parses braces, so braces in prm_where_join raise a
            ' FormatException.
            If prm_del Then
                intSqlIdx += 1
                ReDim Preserve strSql(intSqlIdx)
                strSql(intSqlIdx) = "DELETE T_献立 FROM T_献立 A " & Environment.NewLine
                strSql(intSqlIdx) += prm_where_join
                strSql(intSqlIdx) = String.Format(strSql(intSqlIdx))

                intSqlIdx += 1
                ReDim Preserve strSql(intSqlIdx)
                strSql(intSqlIdx) = "DELETE T_献立付加 FROM T_献立付加 A " & Environment.NewLine
                strSql(intSqlIdx) += prm_where_join
                strSql(intSqlIdx) = String.Format(strSql(intSqlIdx))

                intSqlIdx += 1
                ReDim Preserve strSql(intSqlIdx)
                strSql(intSqlIdx) = "DELETE T_献立料理 FROM T_献立料理 A " & Environment.NewLine
                strSql(intSqlIdx) += prm_where_join
                strSql(intSqlIdx) = String.Format(strSql(intSqlIdx))

                intSqlIdx += 1
                ReDim Preserve strSql(intSqlIdx)
                strSql(intSqlIdx) = "DELETE T_献立食品 FROM T_献立食品 A " & Environment.NewLine
                strSql(intSqlIdx) += prm_where_join
                strSql(intSqlIdx) = String.Format(strSql(intSqlIdx))

            End If

            ' key_item lists the five key columns copied unchanged into each INSERT; all four
            ' INSERTs select their rows through the same prm_where_join and are appended after any
            ' deletes in the order T_献立料理, T_献立食品, T_献立, T_献立付加.
            Dim key_item As String
            key_item = "A.施設番号, A.時間区分, A.食種区分, A.献立枝番, A.献立日 "

            intSqlIdx += 1
            ReDim Preserve strSql(intSqlIdx)
            strSql(intSqlIdx) = "INSERT INTO T_献立料理 " & Environment.NewLine
            strSql(intSqlIdx) += "SELECT {0}" & Environment.NewLine
            strSql(intSqlIdx) += ", A.料理番号 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.調理形態大分類 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.調理形態小分類 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.料理名" & Environment.NewLine
            strSql(intSqlIdx) += ", A.料理名かな" & Environment.NewLine
            strSql(intSqlIdx) += ", A.調理指示" & Environment.NewLine
            strSql(intSqlIdx) += ", A.明細数" & Environment.NewLine
            ' Every INSERT here is positional, so each SELECT list, including literal zeros and
            ' empty strings like these, must keep the target table's column count and order; the
            ' last two items always stamp prm_upd_user and prm_upd_time as quoted text.
            strSql(intSqlIdx) += ", 0,0,0 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.最大明細番号 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.料理表示番号 " & Environment.NewLine
            strSql(intSqlIdx) += ",'{1}' " & Environment.NewLine
            strSql(intSqlIdx) += ",'{2}' " & Environment.NewLine
            strSql(intSqlIdx) += "FROM T_献立料理 A " & Environment.NewLine
            strSql(intSqlIdx) += prm_where_join
            strSql(intSqlIdx) = String.Format(strSql(intSqlIdx), key_item, prm_upd_user, prm_upd_time)

            Dim upd_item As String
            ' upd_item is expanded once for each suffix 1 to 5; for "1" it yields A.一人分量1,
            ' A.一人分量g1, A.使用量単位1, A.使用量1, then A.使用量単位1 and A.使用量1 again, then the constants 1 and
            ' 0, so eight values per suffix and forty in all.
            upd_item = "A.一人分量{0}, A.一人分量g{0}, A.使用量単位{0}, A.使用量{0} "
            upd_item += ",A.使用量単位{0}, A.使用量{0} "
            upd_item += ",1, 0 " & Environment.NewLine

            intSqlIdx += 1
            ReDim Preserve strSql(intSqlIdx)
            strSql(intSqlIdx) = "INSERT INTO T_献立食品 " & Environment.NewLine
            strSql(intSqlIdx) += "SELECT {0}" & Environment.NewLine
            strSql(intSqlIdx) += ", A.料理番号 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.明細番号 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.個付番号 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.個付フラグ " & Environment.NewLine
            strSql(intSqlIdx) += ", A.個付内容量 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.食品群 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.食品コード " & Environment.NewLine
            strSql(intSqlIdx) += ", A.食品枝番" & Environment.NewLine
            strSql(intSqlIdx) += ", A.一人分量単位 " & Environment.NewLine
            strSql(intSqlIdx) += ", " & String.Format(upd_item, "1")
            strSql(intSqlIdx) += ", " & String.Format(upd_item, "2")
            strSql(intSqlIdx) += ", " & String.Format(upd_item, "3")
            strSql(intSqlIdx) += ", " & String.Format(upd_item, "4")
            strSql(intSqlIdx) += ", " & String.Format(upd_item, "5")
            strSql(intSqlIdx) += ", A.単価 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.業者コード " & Environment.NewLine
            strSql(intSqlIdx) += ", A.熱損耗フラグ " & Environment.NewLine
            strSql(intSqlIdx) += ", 0 " & Environment.NewLine
            strSql(intSqlIdx) += ", '' " & Environment.NewLine
            strSql(intSqlIdx) += ", 0 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.表示番号 " & Environment.NewLine
            strSql(intSqlIdx) += ",'{1}' " & Environment.NewLine
            strSql(intSqlIdx) += ",'{2}' " & Environment.NewLine
            strSql(intSqlIdx) += "FROM T_献立食品 A " & Environment.NewLine
            strSql(intSqlIdx) += prm_where_join
            strSql(intSqlIdx) = String.Format(strSql(intSqlIdx), key_item, prm_upd_user, prm_upd_time)

            intSqlIdx += 1
            ReDim Preserve strSql(intSqlIdx)
            strSql(intSqlIdx) = "INSERT INTO T_献立 " & Environment.NewLine
            strSql(intSqlIdx) += "SELECT {0}" & Environment.NewLine
            strSql(intSqlIdx) += ", A.料理数 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.イメージファイル " & Environment.NewLine
            strSql(intSqlIdx) += ", 0 " & Environment.NewLine
            strSql(intSqlIdx) += ", 0 " & Environment.NewLine
            strSql(intSqlIdx) += ", A.最大料理番号 " & Environment.NewLine
            strSql(intSqlIdx) += ",'{1}' " & Environment.NewLine
            strSql(intSqlIdx) += ",'{2}' " & Environment.NewLine
            strSql(intSqlIdx) += "FROM T_献立 A " & Environment.NewLine
            strSql(intSqlIdx) += prm_where_join
            strSql(intSqlIdx) = String.Format(strSql(intSqlIdx), key_item, prm_upd_user, prm_upd_time)

            intSqlIdx += 1
            ReDim Preserve strSql(intSqlIdx)
            ' The T_献立付加 row is built from T_献立 A: only the five key columns come from data,
            ' followed by 24 empty strings and the user and time stamps.
            strSql(intSqlIdx) = "INSERT INTO T_献立付加 " & Environment.NewLine
            strSql(intSqlIdx) += "SELECT {0}" & Environment.NewLine
            strSql(intSqlIdx) += ",'' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'','' " & Environment.NewLine
            strSql(intSqlIdx) += ",'{1}' " & Environment.NewLine
            strSql(intSqlIdx) += ",'{2}' " & Environment.NewLine
            strSql(intSqlIdx) += "FROM T_献立 A " & Environment.NewLine
            strSql(intSqlIdx) += prm_where_join
            strSql(intSqlIdx) = String.Format(strSql(intSqlIdx), key_item, prm_upd_user, prm_upd_time)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     栄養価 SQL 文作成 </summary>
    ''' <param name="prm_eiyoka_inf">	  (I/o)栄養価情報 </param>
    ''' --------------------------------------------------------------------------
    Public Function fncGetEiyokaSelectSql(ByVal prm_eiyoka_inf() As clsShard.srtEiyoka _
                                        , ByVal prm_hitori_g As String _
                                        , ByVal prm_netu_flg As String _
                                        , ByVal prm_sys_netu_umu As Boolean _
                                        , Optional ByVal prm_sum_flg As Boolean = False _
                                        ) As String

        Dim ret As String = ""

        ' The result is a run of select-list items, each starting with a comma, so it can only
        ' follow at least one other select item; NULL values count as 0, and prm_hitori_g and
        ' prm_netu_flg are inserted as SQL expressions exactly as given.
        Dim eiyoka_ritu_fmt As String = "ROUND(CASE WHEN 栄養価1 IS NULL THEN 0 ELSE 栄養価1 END * {0} * 0.01 * {1},0) "
        ' For item n the value is 栄養価n × prm_hitori_g × 0.01, times 1 when prm_netu_flg evaluates
        ' to 0 and otherwise times the rate × 0.01, rounded to deci_keta decimal places. Example:
        ' 栄養価3 = 200, amount 50, a non-zero flag and rate 90 give 200 × 50 × 0.01 × 0.9 = 90,
        ' aliased [栄養価3].
        Dim suryou_hasan_fmt As String = "ROUND(CASE WHEN 栄養価{0} IS NULL THEN 0 ELSE 栄養価{0} END * {1} * 0.01 * CASE WHEN 0 = {2} THEN 1 ELSE {3} * 0.01 END ,{4}) "

        ' 栄養価サブクエリーのSELECT文-START

        Dim sum_hituyouryou_hasan_fmt As String = "SUM(" & suryou_hasan_fmt & ") "
        Dim sum_eiyoka_ritu_fmt As String = "SUM(" & eiyoka_ritu_fmt & ") "
        Dim hituyouryou_hasan_fmt As String = "," & If(prm_sum_flg = True, sum_hituyouryou_hasan_fmt, suryou_hasan_fmt) & "AS [栄養価{0}]" & Environment.NewLine
        ' Item 0 differs: it reads the 栄養価1 column, multiplies by prm_hitori_g × 0.01 and
        ' clsShard.pub_strKj, rounds to whole numbers and ignores the rate; it is aliased [栄養価0].
        ' With prm_sum_flg both forms are wrapped in SUM(), so other plain columns in the caller's
        ' query need a GROUP BY.
        Dim eiyoka_ritu_fmt_0 As String = "," & If(prm_sum_flg = True, sum_eiyoka_ritu_fmt, eiyoka_ritu_fmt) & "AS [栄養価0]" & Environment.NewLine

        Dim work_deci As String = ""
        Dim work_netu_ritu As String = ""
        Dim work_hitujuryou_hasan As String


        ' 栄養価サブクエリーのSELECT文-END

        work_hitujuryou_hasan = ""

        For i As Integer = 0 To prm_eiyoka_inf.Length - 1
            ' 小数点桁数
            work_deci = prm_eiyoka_inf(i).deci_keta.ToString

            If prm_eiyoka_inf(i).no = 0 Then
                ' 栄養価
                work_hitujuryou_hasan = String.Format(eiyoka_ritu_fmt_0, prm_hitori_g, clsShard.pub_strKj)
            Else
                ' 栄養価
                work_netu_ritu = prm_eiyoka_inf(i).netu_ritu.ToString

                ' When prm_sys_netu_umu is False the rate is the literal 100, making the factor 1
                ' even when the flag is set. Items follow the array order, and an empty array
                ' returns an empty string.
                work_hitujuryou_hasan = String.Format(hituyouryou_hasan_fmt, prm_eiyoka_inf(i).no.ToString, prm_hitori_g, prm_netu_flg, If(prm_sys_netu_umu, work_netu_ritu, "100"), work_deci)
            End If

            ret += work_hitujuryou_hasan
        Next

        Return ret

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     フィールドを指定桁数の文字列に変換する式を取得します。</summary>
    ''' <returns>
    '''     変換式</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetSqlStr(ByVal prm_field_name As String _
                                 , ByVal prm_length As Integer) As String
        Dim retstr As String = ""
        Dim work As String

        ' Access uses FORMAT with a second argument made of prm_length - 1 spaces followed by 0,
        ' inserted without quotes; other kinds use STR, which right-aligns the number in
        ' prm_length characters. Example: field A.x with length 5 gives STR(A.x,5) or FORMAT(A.x,
        ' 0).
        Select Case clsShard.pub_DbKind
            Case clsEnum.e_db_kind.access
                work = "0".PadLeft(prm_length)
                retstr = String.Format("FORMAT({0},{1})", prm_field_name, work)
            Case Else
                retstr = String.Format("STR({0},{1})", prm_field_name, prm_length)
        End Select

        Return retstr

    End Function


    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     画像ファイルのバイトデータを取得します。</summary>
    ''' <param name="prm_id">            (INP)画像ID名称       </param>
    ''' <returns>
    '''     バイトデータ</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetImageByte(ByVal prm_id As String) As Byte()
        Dim dbSDA As Object = Nothing              ' データベースデータアダプタオブジェクト
        Dim dtbList As New DataTable   ' データセットテーブル
        Dim retbyte() As Byte = Nothing                   ' イメージ格納用
        ' The ID is escaped with fncStzSql and quoted; images are read through
        ' clsShard.pub_CnStrPic, a separate connection string, with the adapter chosen by
        ' clsShard.pub_DbKind.
        Dim sqlstr As String = String.Format("SELECT イメージ FROM M_画像管理 WHERE ID = '{0}'", fncStzSql(prm_id))
        Dim icnt As Integer
        Dim dbObj As Object
        Dim con_str As String = ""

        dbObj = Nothing

        ' データベース接続文字列
        con_str = clsShard.pub_CnStrPic

        Try

            Select Case clsShard.pub_DbKind

                Case clsEnum.e_db_kind.sqlsvr, clsEnum.e_db_kind.sqlexp ' SQLサーバー
                    dbSDA = New SqlClient.SqlDataAdapter(sqlstr, con_str)

                Case clsEnum.e_db_kind.sqlcpt   ' SQLコンパクト
                    dbSDA = New SqlServerCe.SqlCeDataAdapter(sqlstr, con_str)

                Case clsEnum.e_db_kind.access
                    dbSDA = New OleDb.OleDbDataAdapter(sqlstr, con_str)

            End Select

            icnt = 0
            Do
                ' A byte array is returned only when exactly one row matches; no match or several
                ' matches leave Nothing. A NULL イメージ value cannot be converted to Byte() and ends
                ' up as a ThrowException.
                If Not IsNothing(dbSDA) Then

                    ' Fillメソッドでデータを取得
                    dbSDA.Fill(dtbList)

                    'データセットテーブル件数チェック 
                    If dtbList.Rows.Count = 1 Then

                        ' データセットに読み込み
                        retbyte = dtbList.Rows(0).Item("イメージ")
                    End If
                    Exit Do
                Else
                    Threading.Thread.Sleep(1000)
                    icnt += 1
                    If icnt > 2 Then Exit Do
                End If
            Loop


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return retbyte
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     ワークテーブル名をワークテーブル接頭辞を付けて変更する </summary>
    ''' <param name="prm_strTblNm">          (INP)テーブル名</param>
    ''' <returns>
    '''     X:作業テーブル名</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncChgWkTblNm(ByVal prm_strTblNm As String) As String
        Dim fncWkTblNm As String = ""

        ' clsShard.pub_strWkPlace is put before the name and the result bracketed, so a prefix "P"
        ' and name "T1" give "[PT1]"; subDropWkTbl treats any W_20 table whose name starts with
        ' this prefix as removable.
        Try
            ' ワークテーブル名を接頭辞を付けて変更する
            fncWkTblNm = "[" & clsShard.pub_strWkPlace & prm_strTblNm & "]"

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

        Return fncWkTblNm

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     データテーブルをソートしたテーブルデータをデータテーブル形式で取得します。</summary>
    ''' <param name="prm_data_table">       (IN/OUT)ソート前データテーブル   </param>
    ''' <param name="prm_order">       (INP)Orderステートメント  </param>
    ''' <returns>
    '''     ソート後データテーブル</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncGetSortData(ByRef prm_data_table As DataTable _
                                   , ByVal prm_order As String _
                                   ) As DataTable

        Dim retDataTable As New DataTable
        Dim dataRows() As DataRow
        Dim insDataTableRow As DataRow

        Try

            ' Select(Nothing, order) returns all rows sorted by a DataTable sort expression such
            ' as "col1 ASC, col2 DESC"; Clone on the table copies only the schema, and ImportRow
            ' copies each row's values and state into it, so the result is independent of the
            ' source table, which is left unchanged despite ByRef.
            dataRows = prm_data_table.Select(Nothing, prm_order).Clone
            retDataTable = prm_data_table.Clone()

            For Each insDataTableRow In dataRows
                retDataTable.ImportRow(insDataTableRow)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return retDataTable

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     SQLサーバーデータベースをバックアップする。</summary>
    ''' <param name="prm_backup_dir">       (INP)バックアップ出力先   </param>
    ''' <param name="prm_db_name">       (INP)データベース   </param>
    ''' <param name="prm_file_name">         (INP)バックアップファイル名           </param>
    ''' <returns>
    '''     取得結果</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncExecSqlBackup(ByVal prm_backup_dir As String, ByVal prm_db_name As String, ByVal prm_file_name As String _
                                     , ByRef prm_file_id As String _
                                      ) As Boolean
        Dim retResult As Boolean = False        ' 戻り値
        Dim strSQL As String                    ' バックアップコマンドSQL
        Dim cmd As SqlClient.SqlCommand = Nothing                    ' コマンド
        Dim dba As SqlClient.SqlDataAdapter = Nothing             ' データアダプター
        Dim dtb As DataTable                      ' データテーブル
        Dim dbCon As SqlClient.SqlConnection = Nothing               ' データベース接続
        Dim file_name As String                 ' バックアップファイルパス
        Dim sql_server_ver As String
        Dim file_id_tmp1 As String

        Try
            strSQL = ""
            sql_server_ver = ""
            file_name = ""
            ' The version is read through fncGetQueryData with the default connection, so that
            ' connection must reach SQL Server. prm_file_id becomes yyMMddHHmm, the database name
            ' and the version joined by underscores, and is written to the caller's variable
            ' before the backup runs.
            file_id_tmp1 = Date.Now.ToString("yyMMddHHmm")

            dtb = fncGetQueryData("SELECT SERVERPROPERTY('productversion')")
            Using dtb
                ' The version string is the first column of the first row; Using disposes this
                ' table right after.
                sql_server_ver = dtb.Rows(0).Item(0)
            End Using
            prm_file_id = String.Format("{0}_{1}_{2}", file_id_tmp1, prm_db_name, sql_server_ver)
            ' The backup path is the directory, a backslash and the file name, so a directory
            ' already ending in a backslash yields a doubled separator.
            file_name = String.Format("{0}\{1}", prm_backup_dir, prm_file_name)

            ' WITH FORMAT writes a new media header, so any backup sets already in that file are
            ' overwritten; NAME stores prm_file_id as the backup set name. Path and name are
            ' escaped for their quoted literals and the database name is bracketed.
            strSQL = String.Format("BACKUP DATABASE {0} TO DISK = '{1}' WITH FORMAT, NAME= '{2}';", fncQuoteName(prm_db_name), fncStzSql(file_name), fncStzSql(prm_file_id))

            ' The backup runs on a fresh connection from clsShard.pub_CnStr, forced to the SQL
            ' Server provider; Fill on the adapter executes the BACKUP statement, and
            ' CommandTimeout 0 lets it run without limit.
            If fncSetDbObjectOpen(clsEnum.e_db_kind.sqlsvr, dbCon, cmd, clsShard.pub_CnStr) = False Then
                Return retResult
            End If

            ' コマンドの作成 
            cmd.CommandText = strSQL
            cmd.CommandTimeout = 0

            ' アダプタの作成 
            dba = New SqlClient.SqlDataAdapter(cmd)
            dtb = New DataTable()
            dba.Fill(dtb)

            retResult = True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' Each object is released only if it was created, so an early failure before the open
            ' does not cause a second error here.
            If Not IsNothing(dba) Then dba.Dispose()
            If Not IsNothing(cmd) Then cmd.Dispose()
            If Not IsNothing(dbCon) Then dbCon.Close()
        End Try

        Return retResult
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     SQLサーバーデータベースをリストアする。</summary>
    ''' <param name="prm_bakfile_path">       (INP)リストア元   </param>
    ''' <param name="prm_db_name">       (INP)データベース名   </param>
    ''' <param name="prm_sqlserver_data_dir">         (INP)リストア先           </param>
    ''' <returns>
    '''     取得結果</returns>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncExecSqlRestore(ByVal prm_bakfile_path As String, ByVal prm_db_name As String, ByVal prm_sqlserver_data_dir As String _
                                        , ByVal prm_con_str As String, ByVal prm_con_str_masterdb As String) As Boolean
        Dim retResult As Boolean = False        ' 戻り値
        Dim strSQL As String = ""               ' リストアコマンドSQL
        Dim work_db_name1 As String
        Dim work_db_name2 As String
        Dim work_file_name As String
        Dim move_file_name1 As String
        Dim dtb As DataTable                      ' データテーブル
        Dim drw As DataRow                        ' データロウ
        Dim i As Integer
        Dim updtime As String

        Try
            work_db_name1 = ""
            work_db_name2 = ""
            ' RESTORE FILELISTONLY runs on the master connection and lists the backup's logical
            ' files. Rows 0 and 1 are read: a FileId of 1 takes row 0's LogicalName as the data
            ' file, any other takes row 1's as the log, so the data file is expected in row 0;
            ' fewer than two rows make Rows(1) fail, and further files are ignored.
            dtb = fncGetQueryData(String.Format("RESTORE FILELISTONLY FROM DISK = '{0}'", fncStzSql(prm_bakfile_path)), prm_con_str_masterdb)
            Using dtb
                For i = 0 To 1
                    drw = dtb.Rows(i)
                    If drw("FileId") = 1 Then
                        work_db_name1 = dtb.Rows(0).Item("LogicalName")
                    Else
                        work_db_name2 = dtb.Rows(1).Item("LogicalName")
                    End If
                    drw = Nothing
                Next
            End Using

            updtime = fncGetUpdTime()
            ' New physical files go into prm_sqlserver_data_dir, named after the database plus the
            ' fncGetUpdTime stamp, as db_<14 digits>.mdf and db_<14 digits>_LOG.ldf, so each
            ' restore creates new files rather than reusing old ones.
            work_file_name = String.Format("{0}\{1}_{2}.mdf", prm_sqlserver_data_dir, prm_db_name, updtime)
            move_file_name1 = String.Format("{0}\{1}_{2}_LOG.ldf", prm_sqlserver_data_dir, prm_db_name, updtime)

            strSQL = String.Format("RESTORE DATABASE {0} FROM DISK = '{1}' WITH MOVE '{2}' TO '{3}', MOVE '{4}' TO '{5}';", fncQuoteName(prm_db_name), fncStzSql(prm_bakfile_path), fncStzSql(work_db_name1), fncStzSql(work_file_name), fncStzSql(work_db_name2), fncStzSql(move_file_name1))

            ' Order: drop any existing database of that name, killing its sessions, restore it
            ' under the same name through master, clear T_ステータス管理 through prm_con_str, which must
            ' point at the restored database, then drop every W_20* work table there. The result
            ' is True once all four steps return.
            If fncDropDb(prm_db_name, prm_con_str_masterdb) = True Then
                fncDbExecNoTran(New String() {strSQL}, prm_con_str_masterdb)
                fncDbExecNoTran(New String() {"DELETE FROM T_ステータス管理"}, prm_con_str)
                subDropWkTbl(prm_db_name, prm_con_str, True, 0)
                retResult = True
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally

        End Try

        Return retResult
    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     ワークテーブルを削除する</summary>
    ''' <param name="prm_db_name">       (INP)データベース名   </param>
    ''' <param name="prm_con_str">         (INP)接続文字列           </param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Sub subDropWkTbl(ByVal prm_db_name As String, ByVal prm_con_str As String, Optional ByVal prm_all_delete As Boolean = False, Optional ByVal prm_del_day_diff As Integer = 0)
        Try
            Dim already_locked As Boolean
            ' Tables come from fncGetTblList on a new instance with prm_con_str, and only names
            ' matching the Like pattern "W_20*" are considered. A table is dropped when
            ' prm_all_delete is True, when its name also starts with clsShard.pub_strWkPlace, or
            ' when it passes the date and computer-name check below.
            Dim dbMain As clsDbMain = New clsDbMain
            Dim dtTblList As DataTable = dbMain.fncGetTblList(prm_con_str)
            Dim strSqlList() As String = Nothing
            Dim cntSqlList As Integer = -1
            Dim strWkTblWildcard As String = "W_20*"
            Dim ui_mei As String = ""
            Dim strLockTime As String = ""
            ' The computer name is compared with the tail of each table name, so the age check
            ' only drops tables made from this machine.
            Dim lock_id_now As String = System.Windows.Forms.SystemInformation.ComputerName
            Dim del_day_diff As Integer = 0
            Dim day_2_than As DateTime

            ' ロックがすでにあるかどうか
            already_locked = False

            For i As Integer = 0 To dtTblList.Rows.Count - 1

                already_locked = False

                If dtTblList.Rows(i)("TABLE_NAME") Like strWkTblWildcard Then
                    ' ワーク作成テーブルと一致する

                    If prm_all_delete = True Then
                        already_locked = True
                    ElseIf dtTblList.Rows(i)("TABLE_NAME") Like clsShard.pub_strWkPlace & "*" Then
                        already_locked = True
                    Else
                        ' ロックのキーが自分で、指定日数を超えたかをチェックする。

                        ui_mei = dtTblList.Rows(i)("TABLE_NAME").ToString

                        ' The name is read by position: characters 2–5 as year, 6–7 as month, 8–9
                        ' as day, and from character 17 to the end as the computer name. A name
                        ' shorter than 17 characters or with digits that are not a date fails in
                        ' Substring or CDate, and the whole call ends in a ThrowException with
                        ' nothing dropped.
                        day_2_than = CDate(ui_mei.Substring(2, 4) & "/" & ui_mei.Substring(6, 2) & "/" & ui_mei.Substring(8, 2))

                        del_day_diff = DateDiff(DateInterval.Day, day_2_than, DateTime.Today)

                        strLockTime = ui_mei.Substring(17, ui_mei.Length - 17)

                        If lock_id_now = strLockTime Then
                            ' del_day_diff counts calendar days from that date to today, and the
                            ' table is dropped only when the count exceeds prm_del_day_diff.
                            ' Example: with the default 0, a table from three days ago (3 > 0) is
                            ' dropped but one from today (0) is kept.
                            If del_day_diff > prm_del_day_diff Then
                                ' 削除条件と一致
                                already_locked = True
                            End If
                        End If
                    End If
                End If

                If already_locked = True Then
                    cntSqlList += 1

                    ReDim Preserve strSqlList(cntSqlList)

                    ' Each drop is written as [database]..[table], using the default schema of the
                    ' named database; all drops run together through fncDbExecNoTran, so tables
                    ' dropped before a failure stay dropped.
                    strSqlList(cntSqlList) = String.Format("drop table {0}..{1}", fncQuoteName(prm_db_name), fncQuoteName(dtTblList.Rows(i)("TABLE_NAME").ToString))
                End If

            Next i

            If IsNothing(strSqlList) = False Then
                dbMain.fncDbExecNoTran(strSqlList, prm_con_str)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     データベースを削除する。</summary>
    ''' <param name="prm_db_name">       (INP)データベース名   </param>
    ''' <param name="prm_con_str_masterdb">         (INP)接続文字列           </param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncDropDb(ByVal prm_db_name As String, ByVal prm_con_str_masterdb As String) As Boolean
        Dim retResult As Boolean = False
        Try
            Dim strSql As String
            Dim spid_ary_sql() As String = Nothing
            Dim spid_locked As Integer = -1
            Dim dtSpid As DataTable
            Dim i As Integer

            ' Works against the master views sysdatabases and sysprocesses through
            ' prm_con_str_masterdb. When the database exists, every session connected to it is
            ' ended with KILL before DROP DATABASE, since SQL Server will not drop a database that
            ' is in use. True is also returned when no database of that name existed; failures
            ' arrive only as exceptions.
            strSql = String.Format("select dbid, name from master..sysdatabases sysd where name='{0}';", fncStzSql(prm_db_name))

            spid_locked = -1

            dtSpid = fncGetQueryData(strSql, prm_con_str_masterdb)

            Using dtSpid

                If dtSpid.Rows.Count > 0 Then
                    strSql = String.Format("SELECT spid FROM master..sysprocesses sysp, master..sysdatabases sysd WHERE sysp.dbid = sysd.dbid AND sysd.name='{0}';", fncStzSql(prm_db_name))

                    ' The inner Using disposes this second table, while the outer Using still
                    ' disposes the first, because it captured that reference when it began.
                    dtSpid = fncGetQueryData(strSql, prm_con_str_masterdb)

                    Using dtSpid

                        For i = 0 To dtSpid.Rows.Count - 1
                            spid_locked += 1
                            ReDim Preserve spid_ary_sql(spid_locked)
                            ' Each session ID becomes one KILL statement; they are all sent in one
                            ' fncDbExecNoTran call, which batches them when clsShard.pub_DbKind is
                            ' sqlsvr.
                            spid_ary_sql(spid_locked) = "KILL " & dtSpid.Rows(i).Item(0)
                        Next

                    End Using

                    ' ロックidを解除する
                    If IsNothing(spid_ary_sql) = False Then
                        fncDbExecNoTran(spid_ary_sql, prm_con_str_masterdb)
                    End If

                    ' データベース削除
                    fncDbExecNoTran(New String() {String.Format("drop database {0};", fncQuoteName(prm_db_name))}, prm_con_str_masterdb)

                End If
            End Using

            retResult = True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally

        End Try

        Return retResult

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     データベースがあるかどうかチェックを行う</summary>
    ''' <param name="prm_db_name">       (INP)データベース名   </param>
    ''' <param name="prm_con_str_masterdb">         (INP)接続文字列           </param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncChkDbExists(ByVal prm_db_name As String, ByVal prm_con_str_masterdb As String) As Boolean
        Dim retResult As Boolean = False
        Dim dtSpid As DataTable
        Try
            Dim strSql As String

            strSql = String.Format("select dbid, name from master..sysdatabases sysd where name='{0}';", fncStzSql(prm_db_name))

            ' The lookup is by exact, escaped name in master..sysdatabases, and True means at
            ' least one row came back.
            dtSpid = fncGetQueryData(strSql, prm_con_str_masterdb)

            Using dtSpid
                If dtSpid.Rows.Count > 0 Then
                    ' データベースがある
                    retResult = True
                End If
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally

        End Try

        Return retResult

    End Function

    ''' --------------------------------------------------------------------------
    ''' <summary>
    '''     データベース名を変更する</summary>
    ''' <param name="prm_db_name_moto">       (INP)変更前データベース名   </param>
    ''' <param name="prm_db_name_saki">         (INP)変更後データベース名           </param>
    ''' <param name="prm_con_str_masterdb">         (INP)接続文字列           </param>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------------
    Public Function fncRenameDb(ByVal prm_db_name_moto As String, ByVal prm_db_name_saki As String, ByVal prm_con_str_masterdb As String) As Boolean
        Dim retResult As Boolean = False
        Dim dtSpid As DataTable
        Try
            Dim strSql As String
            Dim spid_ary_sql() As String = Nothing
            Dim spid_locked As Integer = -1
            Dim i As Integer

            ' False is returned without any change when the source database does not exist;
            ' otherwise its sessions are killed first so they cannot block the rename, then ALTER
            ' DATABASE ... MODIFY NAME runs with both names bracketed. A database already using
            ' the target name is not checked here, so that case fails in SQL Server and arrives as
            ' a ThrowException.
            If fncChkDbExists(prm_db_name_moto, prm_con_str_masterdb) = True Then

                ' もとのデータベースあるとき

                strSql = String.Format("SELECT spid FROM master..sysprocesses sysp, master..sysdatabases sysd WHERE sysp.dbid = sysd.dbid AND sysd.name='{0}';", fncStzSql(prm_db_name_moto))
                dtSpid = fncGetQueryData(strSql, prm_con_str_masterdb)

                Using dtSpid
                    'データセットテーブル件数チェック 

                    For i = 0 To dtSpid.Rows.Count - 1
                        spid_locked += 1
                        ReDim Preserve spid_ary_sql(spid_locked)
                        spid_ary_sql(spid_locked) = "KILL " & dtSpid.Rows(i).Item(0)
                    Next
                End Using

                ' ロックidを解除する
                If IsNothing(spid_ary_sql) = False Then
                    fncDbExecNoTran(spid_ary_sql, prm_con_str_masterdb)
                End If

                ' データベース名を変更する
                fncDbExecNoTran(New String() {String.Format("ALTER DATABASE {0} Modify Name={1};", fncQuoteName(prm_db_name_moto), fncQuoteName(prm_db_name_saki))}, prm_con_str_masterdb)

                retResult = True
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally

        End Try

        Return retResult
    End Function

#End Region

    ''' <summary>
    '''     既定のデータベース接続文字列を取得します（clsShard.pub_CnStr）。</summary>
    Public Function fncGetConStr() As String
        ' This parameterless overload only returns the shared string, unlike the overload above
        ' that builds one from its arguments.
        Return clsShard.pub_CnStr
    End Function

    ''' <summary>
    '''     マスタテーブル名に付ける接尾辞を取得します（clsShard.pub_strTableNmSuf、未設定なら空文字）。</summary>
    Public Function fncGetTableNmSufStr() As String
        ' A Nothing suffix is turned into an empty string, so callers can always concatenate the
        ' result.
        Return If(clsShard.pub_strTableNmSuf, "")
    End Function

End Class
