''' <summary>
''' ユーザー設定クラス
''' 処理概要 : 業務（画面帳票）ごとの設定値を、利用者のアプリケーションデータフォルダの XML に保存・取得する
''' </summary>
Public Class clsUserConfig

    ''' <summary>保存先ファイル</summary>
    Private ReadOnly pri_strFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ComCalLib", "UserConfig.xml")

    ''' <summary>
    ''' 業務設定値取得
    ''' 処理概要 : 画面帳票番号・項目名・番号の設定値を返す（未設定なら Nothing）
    ''' </summary>
    Public Function fncGetUserConfigGyoumu(ByVal prm_gmn_prt_no As clsEnum.e_gmn_prt_no, ByVal prm_item As String, ByVal prm_no As Integer) As String
        ' Each call rereads the whole table from the file, and only the first row matching all
        ' three keys is used. With no match the result is Nothing.
        Try
            Dim rows() As DataRow = fncGetTable().Select(fncGetWhere(prm_gmn_prt_no, prm_item, prm_no))
            Return If(rows.Length = 0, Nothing, rows(0)("設定値").ToString)
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, pri_strFile)
        End Try
    End Function

    ''' <summary>
    ''' 業務設定値保存
    ''' 処理概要 : 画面帳票番号・項目名・番号の設定値を追加または更新する
    ''' </summary>
    Public Function fncSetUserConfigGyoumu(ByVal prm_gmn_prt_no As clsEnum.e_gmn_prt_no, ByVal prm_item As String, ByVal prm_no As Integer, ByVal prm_value As String, ByVal prm_user_nm As String) As Boolean
        Try
            Dim dt As DataTable = fncGetTable()
            Dim rows() As DataRow = dt.Select(fncGetWhere(prm_gmn_prt_no, prm_item, prm_no))
            ' A new row gets its values in column order, so the first three columns must stay
            ' 画面帳票番号, 項目名 and 番号 as fncGetTable defines them.
            Dim dr As DataRow = If(rows.Length = 0, dt.Rows.Add(CInt(prm_gmn_prt_no), prm_item, prm_no), rows(0))
            dr("設定値") = prm_value
            dr("更新ユーザー名") = prm_user_nm
            ' The date is stored as fixed-format text, matching the String column type.
            dr("更新日付") = Now.ToString("yyyy/MM/dd HH:mm:ss")
            ' This creates the folder before the first save and does nothing if it already exists.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(pri_strFile))
            ' The whole table is rewritten on every save. WriteSchema keeps the column types, so
            ' ReadXml restores them. Failures throw rather than returning False.
            dt.WriteXml(pri_strFile, XmlWriteMode.WriteSchema)
            Return True
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, pri_strFile)
        End Try
    End Function

    ''' <summary>保存済みの設定表（ファイルが無ければ空の表）</summary>
    Private Function fncGetTable() As DataTable
        Dim dt As New DataTable("ユーザー設定")
        ' Without a file, the six-column empty table still lets Select and Rows.Add work.
        If IO.File.Exists(pri_strFile) Then
            dt.ReadXml(pri_strFile)
        Else
            dt.Columns.Add("画面帳票番号", GetType(Integer))
            dt.Columns.Add("項目名", GetType(String))
            dt.Columns.Add("番号", GetType(Integer))
            dt.Columns.Add("設定値", GetType(String))
            dt.Columns.Add("更新ユーザー名", GetType(String))
            dt.Columns.Add("更新日付", GetType(String))
        End If
        Return dt
    End Function

    ''' <summary>行の絞込条件</summary>
    Private Function fncGetWhere(ByVal prm_gmn_prt_no As clsEnum.e_gmn_prt_no, ByVal prm_item As String, ByVal prm_no As Integer) As String
        ' Single quotes are doubled so the item stays one string literal. For example, value 3,
        ' item ab'c and number 1 give "画面帳票番号=3 AND 項目名='ab''c' AND 番号=1".
        Return String.Format("画面帳票番号={0} AND 項目名='{1}' AND 番号={2}", CInt(prm_gmn_prt_no), Replace(prm_item, "'", "''"), prm_no)
    End Function
End Class
