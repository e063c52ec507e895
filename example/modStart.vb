''' <summary>
''' ホストプログラム（メインメニュー）の役割だけを行う起動例
''' 処理概要 : キー情報と共通設定をこのマシン用に設定し、画面を名前で開く。
'''            データベースと空のテンプレートが無ければ、ライブラリのスキーマとデータのスクリプトから作る。
''' 使い方   : ComCalHost.exe frmXxx [キー項目=値 ...]
'''            ComCalHost.exe print clsPrintXxx [キー項目=値 ...] [抽出条件 ...]
''' </summary>
Public Module modStart

    ''' <summary>
    ''' These file names are joined to key.data_dir by fncInitKey and subMakeDb.
    ''' </summary>
    Public Const pub_conDbName As String = "CAL7SCHOOL.sdf"
    Public Const pub_conTempDbName As String = "CAL7SCHOOL_TEMP.sdf"
    Public Const pub_conPicDbName As String = "CAL7PIC.sdf"
    '施設版のデータベース：施設版のシステム情報（シリアルNO）はこのファイルから読まれる
    Public Const pub_conHomeDbName As String = "CAL8HOME.sdf"
    '作業場所：作業テーブル名の頭に付ける文字（ライブラリは作業テーブルを clsShard.pub_strWkPlace & テーブル名 で使う）
    Public Const pub_conWkPlace As String = "WK_"
    ''' <summary>
    ''' Filled by Main before any form opens, and read by frmPrintHost when the print data is built.
    ''' </summary>
    Public pub_strPrintClass As String = ""
    Public pub_strConditions As New List(Of String)

    Public Sub Main(ByVal prm_args() As String)
        Try
            Application.EnableVisualStyles()
            'ライブラリの画面が呼び出し元へ投げた例外は、ホストがライブラリと同じ形で表示する
            AddHandler Application.ThreadException, AddressOf subThreadException
            If prm_args.Length = 0 Then
                Console.WriteLine("usage: ComCalHost frmXxx [field=value ...] | print clsPrintXxx [field=value ...] [condition ...]")
                Exit Sub
            End If

            Dim key As clsShard.srtPrmKey = fncInitKey()
            Dim strScreen As String = prm_args(0)
            Dim intStart As Integer = 1
            ' In the print form, the second argument is the print class and key fields start at
            ' the third argument.
            If strScreen = "print" Then
                pub_strPrintClass = prm_args(1)
                strScreen = "frmPrintHost"
                intStart = 2
            End If
            '画面に渡すキー項目（項目名=値）と印刷の抽出条件
            '（パッケージ情報の項目 pkg_shohin_kind なども同じ形で指定できる）
            Dim boxKey As ValueType = key
            Dim boxPkg As ValueType = clsShard.pub_PkgInfo
            For i As Integer = intStart To prm_args.Length - 1
                ' An argument counts as a field setting only when = is past the first character
                ' and the name matches a field of srtPrmKey (checked first) or of srtPkgInfo. For
                ' example, sisetu=3 sets key.sisetu, while a bare 3 or =3 is added to the
                ' conditions.
                Dim intEq As Integer = prm_args(i).IndexOf("="c)
                Dim strName As String = If(intEq > 0, prm_args(i).Substring(0, intEq), "")
                Dim fld = If(GetType(clsShard.srtPrmKey).GetField(strName), GetType(clsShard.srtPkgInfo).GetField(strName))
                If intEq <= 0 OrElse fld Is Nothing Then
                    pub_strConditions.Add(prm_args(i))
                Else
                    ' The text after = is converted to the field's own type, so enums and arrays
                    ' work as fncConvert allows.
                    fld.SetValue(If(fld.DeclaringType Is GetType(clsShard.srtPrmKey), boxKey, boxPkg), fncConvert(prm_args(i).Substring(intEq + 1), fld.FieldType))
                End If
            Next
            key = CType(boxKey, clsShard.srtPrmKey)
            clsShard.pub_PkgInfo = CType(boxPkg, clsShard.srtPkgInfo)

            Using frmMenu As New Form
                frmMenu.Text = "ComCalHost"
                Dim clsCom As New clsCommon
                'ライブラリに同名のクラスがある画面（frmH* など）は名前を変えずに開く
                clsCom.subShowNextForm(frmMenu, strScreen, key, False, True, True, GetType(clsCommon).Assembly.GetType("ComCalLib." & strScreen) Is Nothing)
            End Using
        Catch ex As clsShard.ThrowException
            ' Only ThrowException reaches this handler. Its class, method, route and base
            ' exception go to standard error, and the exit code becomes 1.
            Console.Error.WriteLine(ex.strClassName & "." & ex.strMethodName & ": " & ex.Message & Environment.NewLine & ex.strKeiro & Environment.NewLine & ex.GetBaseException.ToString)
            Environment.ExitCode = 1
        End Try
    End Sub

    ''' <summary>
    ''' 文字列を項目の型に変換する（列挙型は名前でも数値でもよい）
    ''' </summary>
    Public Function fncConvert(ByVal prm_value As String, ByVal prm_type As Type) As Object
        ' Parameter types taken from reflection can be ByRef. The element type is what the value
        ' must become.
        If prm_type.IsByRef Then prm_type = prm_type.GetElementType
        If prm_type.IsArray Then
            'カンマ区切りの値は要素の型の配列にする（空の値は空の配列）
            Dim strValues() As String = If(prm_value = "", New String() {}, prm_value.Split(","c))
            Dim ary As Array = Array.CreateInstance(prm_type.GetElementType, strValues.Length)
            For i As Integer = 0 To strValues.Length - 1
                ary.SetValue(fncConvert(strValues(i), prm_type.GetElementType), i)
            Next
            Return ary
        End If
        If prm_type.IsEnum Then
            ' Enum.Parse accepts either a member name or its numeric value as text.
            Return [Enum].Parse(prm_type, prm_value)
        End If
        ' The invariant culture keeps decimal parsing independent of the ja-JP culture set in
        ' fncInitKey.
        Return Convert.ChangeType(prm_value, prm_type, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' ライブラリの画面から投げられた例外の表示（ライブラリが自分の例外を表示するのと同じ形）
    ''' </summary>
    Public Sub subThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Dim ex As clsShard.ThrowException = TryCast(e.Exception, clsShard.ThrowException)
        ' Any other exception is wrapped, so every error is shown through the same display method.
        If ex Is Nothing Then ex = New clsShard.ThrowException(e.Exception.Message, e.Exception, GetType(modStart).ToString, "subThreadException", "")
        ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, If(Form.ActiveForm Is Nothing, "ComCalHost", Form.ActiveForm.Text), ex.Message, MessageBoxIcon.Error, ex.strBiko)
    End Sub

    ''' <summary>
    ''' キー情報と共通設定の初期化（フォルダはこのプログラムのフォルダの下）
    ''' </summary>
    Public Function fncInitKey() As clsShard.srtPrmKey
        Dim key As New clsShard.srtPrmKey
        '日本の和暦・日付書式で動かす（ホストは日本語環境で動く）
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        Dim sep As String = IO.Path.DirectorySeparatorChar
        key.exec_dir = AppDomain.CurrentDomain.BaseDirectory
        ' A trailing separator is ensured so that the folder names below can be appended directly.
        If Not key.exec_dir.EndsWith(sep) Then key.exec_dir &= sep
        key.asm_name = "ComCalHost"
        key.data_dir = key.exec_dir & "data" & sep
        key.pic_dir = key.data_dir & "pic" & sep
        key.excel_dir = key.exec_dir & "Templates" & sep
        key.db_name = pub_conDbName
        key.db_name_pic = pub_conPicDbName
        key.user_nm = Environment.UserName
        ' This also creates data and every missing parent folder, and does nothing if the folder
        ' already exists.
        IO.Directory.CreateDirectory(key.pic_dir)

        Dim clsDb As New clsDbMain
        '商品種別：指定が無ければ学校版（起動時の pkg_shohin_kind= の指定はこの後に入る）
        If clsShard.pub_PkgInfo.pkg_shohin_kind = 0 Then clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.school
        clsShard.pub_DbKind = clsEnum.e_db_kind.sqlcpt
        ' The same prefix that subMakeDb uses to create the WK_ tables, so the library and the
        ' screens find them.
        clsShard.pub_strWkPlace = pub_conWkPlace
        ' The temp and picture databases get only the schema. The main and home databases also get
        ' the initial rows and the WK_ tables.
        subMakeDb(clsDb, key.data_dir & pub_conTempDbName, False)
        subMakeDb(clsDb, key.data_dir & pub_conDbName, True)
        subMakeDb(clsDb, key.data_dir & pub_conPicDbName, False)
        subMakeDb(clsDb, key.data_dir & pub_conHomeDbName, True)
        ' The main connection string is set before the system information is read, and the version
        ' lookup receives it directly.
        clsShard.pub_CnStr = clsDb.fncGetConStr(clsEnum.e_db_kind.sqlcpt, key.data_dir & pub_conDbName, clsShard.pub_PkgInfo.pkg_db_password, clsEnum.e_con_kind.local_compact, key, True)
        '処理概要 : システム情報（用紙・税率など）を読み込む
        Call New clsCommon().subSetSystemInf(key)
        key.db_version = New clsCommon().fncGetNowVersion(clsEnum.e_now_ver_kind.db, clsShard.pub_CnStr)
        clsShard.pub_CnStrPic = clsDb.fncGetConStr(clsEnum.e_db_kind.sqlcpt, key.data_dir & pub_conPicDbName, clsShard.pub_PkgInfo.pkg_db_password, clsEnum.e_con_kind.local_compact, key, True)
        Return key
    End Function

    ''' <summary>
    ''' データベースが無ければスキーマ（と必要な行）のスクリプトから作る
    ''' </summary>
    Private Sub subMakeDb(ByVal clsDb As clsDbMain, ByVal prm_path As String, ByVal prm_blnData As Boolean)
        If IO.File.Exists(prm_path) Then Exit Sub
        ' An empty file is created first. Because an existing file makes this method return at
        ' once, the scripts run only on the first start.
        IO.File.Create(prm_path).Dispose()
        Dim strSqlDir As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sql")
        Dim strFiles As New List(Of String) From {"CreateTables.sql"}
        ' WorkPlace is a marker, not a file. It rereads CreateTables.sql with the prefix inserted,
        ' so CREATE TABLE [T_献立予定] becomes CREATE TABLE [WK_T_献立予定].
        If prm_blnData Then strFiles.AddRange({"InitData.sql", "InitReport.sql", "WorkPlace"})
        Dim strCnStr As String = clsDb.fncGetConStr(clsEnum.e_db_kind.sqlcpt, prm_path, clsShard.pub_PkgInfo.pkg_db_password, clsEnum.e_con_kind.local_compact, Nothing, True)
        For Each strFile As String In strFiles
            '作業場所のテーブルは、スキーマのテーブルを作業場所の名前で作ったもの
            Dim strText As String = If(strFile = "WorkPlace", IO.File.ReadAllText(IO.Path.Combine(strSqlDir, "CreateTables.sql")).Replace("CREATE TABLE [", "CREATE TABLE [" & pub_conWkPlace),
                                       IO.File.ReadAllText(IO.Path.Combine(strSqlDir, strFile)))
            ' The script is split at lines holding only GO, with Multiline anchoring ^ and $ per
            ' line, and blank batches are dropped.
            Dim strSql() As String = Text.RegularExpressions.Regex.Split(strText, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline).
                Where(Function(s) s.Trim <> "").ToArray
            clsDb.fncDbExec(strSql, strCnStr, Nothing, 1, 10, clsEnum.e_db_kind.sqlcpt)
        Next
    End Sub

End Module
