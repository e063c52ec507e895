' Base form for screens that copy rows between databases and manage files. On initialization it
' builds the main and picture database paths, a connection string and a table number-to-name list
' read from the version master; the Exec button then runs an overridable main routine inside one
' error handler that shows any failure. The SQL helpers each append statements to a caller-owned
' string array, and the index of its last used slot is passed by reference, so several helpers can
' fill one script in turn. Table names and primary keys are looked up through the loaded list and
' the database schema, so subOvrInitBefore must run before any SQL helper. File helpers, a
' progress bar and a save-and-restore of control enablement support long runs.
Imports System.ComponentModel

Imports CalMake

Partial Public Class frmBaseDkOrg
    Inherits frmBaseOrg

#Region "構造体定義"
    ''' <summary>
    ''' One table number and its name, as read from the version master in subOvrInitBefore;
    ''' fncGetTblAryIdx searches these by number and the SQL helpers then read the name.
    ''' </summary>
    Protected Structure pri_srtTblNoInfo
        Dim TblNo As Integer
        Dim TblName As String
    End Structure
#End Region

    Protected pro_clsDb As New clsDbMain                        'DB処理クラス
    Protected pro_clsCom As New clsCommon                       '共通処理クラス
    Protected pro_clsDate As New clsDate                        '日付処理
    ''' <summary>
    ''' Value given to the progress bar visibility at the end of initialization, so the bar starts
    ''' hidden until subPrgrsBarStart shows it.
    ''' </summary>
    Private Const priVisiblePrgrsBar As Boolean = False         '更新SQL処理中にプログレスバーを表示する。

    Protected pro_DbFileNm As String = ""                       'データベースファイル(フルパス)
    Protected pro_PicDbFileNm As String = ""                       'データベースファイル(フルパス)
    ''' <summary>
    ''' Connection string for the main database file, built in subOvrInitBefore and used by
    ''' fncGetDtMVersionNewVer; the other SQL helpers take their connection strings as parameters.
    ''' </summary>
    Protected pro_strDbConn As String = ""                      '接続文字列

    Protected pro_JikkouKind As clsEnum.e_save_kind             '実行ファイル種別

    Protected Enum e_savejoken_gen As Integer
        eda = 0
        eda_nm = 1
        ym = 2
    End Enum

    Protected Enum e_savejoken_kon As Integer
        sisetu = 0
        sisetu_nm = 1
        eda = 2
        eda_nm = 3
        ymdfrom = 4
        ymdto = 5
    End Enum

    ''' <summary>
    ''' Parallel to proExtention: fncGetFileNm and fncGetFileExtention pick the same index for a
    ''' save kind, so the two arrays must keep the same order and length.
    ''' </summary>
    Protected proFileId() As String = {"CAL7HOSYU", "CAL7PIC", "CAL7GENAN", "CAL7KONDATE", "CAL7SHOKUHIN", "CAL7RYORI", "CAL7MASTER"}
    Protected proExtention() As String = {".calhs", ".calpic", ".calgen", ".calkon", ".calshn", ".calryo", ".calmst"}

    ''' <summary>
    ''' Maps each top-level control to the Enabled value it had when subCtrlAllDisabled ran, so
    ''' subCtrlAllEnabled can restore it.
    ''' </summary>
    Private pri_CtrlStatusList As New Hashtable

    ''' <summary>
    ''' Filled in subOvrInitBefore; remains Nothing until then, so any lookup through
    ''' fncGetTblAryIdx made earlier throws.
    ''' </summary>
    Protected pro_srtTblAry() As pri_srtTblNoInfo

    ''' <summary>
    ''' Backing field for Prp_VisiblePrgrsBar, whose setter also shows or hides uscProgress.
    ''' </summary>
    Private _Prp_VisiblePrgrsBar As Boolean

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs the derived form's main routine and is the top of the error chain: the helpers below
    ''' wrap or extend every failure as a ThrowException, and it is shown to the user here.
    ''' </summary>
    Private Sub btnExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExec.Click
        Try
            subOverExecMain()
        Catch exTh As clsShard.ThrowException
            ' When the error text contains the access-denied phrase at a position past its first
            ' character, a dedicated message names the directory part of strBiko; any other
            ' ThrowException is shown through its own display routine.
            If exTh.Message.IndexOf("アクセスが拒否されました") > 0 Then
                Dim strDir As String = System.IO.Path.GetDirectoryName(exTh.strBiko)

                Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_access_kyohi, pro_strGmnNm, _
                                             "", MessageBoxButtons.YesNo, _
                                             MessageBoxIcon.Error, _
                                             MessageBoxDefaultButton.Button1, _
                                             strDir, False)
            Else
                Call exTh.subErrMsgDisp(exTh.strClassName, exTh.strMethodName, Me.Text, exTh.Message, MessageBoxIcon.Error, exTh.strBiko)
            End If
        Catch ex As Exception
            ' An exception that escaped unwrapped is wrapped here only so its display routine can
            ' be used, with this method given as the place of failure.
            Dim exTh As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Call exTh.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Runs on success and on failure, so whatever cursor an override set during a long run
            ' always goes back to the default.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the form is shown: the base initialization runs first because pro_srtPrmkey,
    ''' read below for the data directory and file names, is used right after it.
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Dim prmkey As clsShard.srtPrmKey = New clsShard.srtPrmKey
        'UIを無効にする
        Try
            ' Disabled while loading so the user cannot act on a half-initialized form; the
            ' Finally block enables it again even when loading fails.
            MyBase.subOvrInitBefore()

            Me.Enabled = False

            ' Each path is the data directory with one separator guaranteed, then the file name;
            ' for example data_dir "C:\data" and db_name "a.sdf" give "C:\data\a.sdf".
            pro_DbFileNm = fncAddDirSeparator(pro_srtPrmkey.data_dir) & pro_srtPrmkey.db_name
            pro_PicDbFileNm = fncAddDirSeparator(pro_srtPrmkey.data_dir) & pro_srtPrmkey.db_name_pic
            ' Only the main database gets a connection string here; the picture database path is
            ' built but not connected. A fresh, empty srtPrmKey is passed as the key argument.
            pro_strDbConn = pro_clsDb.fncGetConStr(clsShard.pub_DbKind, pro_DbFileNm, clsShard.pub_PkgInfo.pkg_db_password, clsEnum.e_con_kind.local_compact, prmkey)
            Using dtTmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_version_dist)
                ' Sized to the row count, so an empty version table gives a zero-length array and
                ' every later lookup returns -1.
                ReDim pro_srtTblAry(dtTmp.Rows.Count - 1)
                For i As Integer = 0 To dtTmp.Rows.Count - 1
                    pro_srtTblAry(i).TblNo = dtTmp.Rows(i)("テーブル番号")
                    pro_srtTblAry(i).TblName = dtTmp.Rows(i)("テーブル名")
                Next
            End Using
            ' Setting the property hides uscProgress and repaints the form immediately.
            Prp_VisiblePrgrsBar = priVisiblePrgrsBar

        Catch exTh As clsShard.ThrowException
            ' A ThrowException raised deeper already carries its details, so this method is only
            ' passed to subAddKeiro and the same exception is rethrown; any other exception is
            ' wrapped once in the Catch below. Every method in this form uses the same pair, so
            ' one ThrowException, never a nested chain of them, reaches btnExec_Click.
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' Re-enabled on every path, including a failed database read.
            Me.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Overridable body of the Exec button. The base version contains only the error wrapping, so
    ''' the button does real work only through a derived override, which runs inside btnExec_Click's
    ''' handler and cursor reset.
    ''' </summary>
    Protected Overridable Sub subOverExecMain()
        Try

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub
    ''' <summary>
    ''' ディレクトリセパレータ追加
    ''' </summary>
    ''' <param name="prm_strDirNm">  :ディレクトリ名</param>
    ''' <returns>ディレクトリセパレータを付加したディレクトリ名</returns>
    ''' <remarks></remarks>
    Protected Function fncAddDirSeparator(ByVal prm_strDirNm As String) As String
        Try
            ' Appends "\" only when the last character is not one already: "C:\data" becomes
            ' "C:\data\" and "C:\data\" stays as it is. An empty name makes Substring throw, and
            ' that error leaves this method wrapped as a ThrowException.
            Return prm_strDirNm & If(prm_strDirNm.Substring(prm_strDirNm.Length - 1) = "\", "", "\")
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' データベースファイルチェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncDbFileExistsCheck(ByVal prm_strDbFileNm As String, Optional ByVal prm_blnMsg As Boolean = False, Optional ByVal prm_strMsg As String = "") As Boolean
        ' The result starts as True, so the function returns True whenever the file exists and no
        ' exception occurs.
        fncDbFileExistsCheck = True
        Try

            If System.IO.File.Exists(prm_strDbFileNm) = False Then
                ' The warning is optional; prm_strMsg is placed in front of the fixed text and the
                ' full path is shown in brackets on the next line.
                If prm_blnMsg = True Then
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.i_temp, pro_strGmnNm, prm_strMsg & "のデータベースが存在しません。" & Environment.NewLine & _
                                                "[" & prm_strDbFileNm & "]", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                Return False    'データベースファイルなし
            End If
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' 作成デイレクトリを作成します。
    ''' </summary>
    ''' <param name="prm_strDirNm">作成するデイレクトリ名</param>
    ''' <remarks></remarks>
    Protected Sub subCreateDirectory(ByVal prm_strDirNm As String)
        Try
            ' CreateDirectory also creates missing parent folders and does nothing when the folder
            ' already exists; on failure the folder name is given to the ThrowException so the
            ' error carries the path.
            System.IO.Directory.CreateDirectory(prm_strDirNm)
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, prm_strDirNm)
        End Try
    End Sub

    Protected Sub subFileCopy(ByVal prm_strFileNmFrom As String, ByVal strFileNmTo As String, Optional ByVal prm_read_only_kaijo As Boolean = False)
        Try
            ' File.Copy without the overwrite flag throws when the target exists, so an existing
            ' target is deleted first; if the copy then fails, the old target is already gone.
            If System.IO.File.Exists(strFileNmTo) = True Then
                System.IO.File.Delete(strFileNmTo)
            End If
            System.IO.File.Copy(prm_strFileNmFrom, strFileNmTo)

            ' When the flag is set, the new copy is handed to pro_clsCom.subSetFileAttribute after
            ' the copy is made.
            If prm_read_only_kaijo = True Then
                Call pro_clsCom.subSetFileAttribute(strFileNmTo)
            End If
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' The target path goes into the ThrowException, so an access-denied failure lets
            ' btnExec_Click name that file's directory.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, strFileNmTo)
        End Try
    End Sub

    Protected Sub subFileDel(ByVal prm_strFileNm As String)
        Try
            ' A missing file is not an error; deletion is skipped silently.
            If System.IO.File.Exists(prm_strFileNm) = True Then
                System.IO.File.Delete(prm_strFileNm)
            End If
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, prm_strFileNm)
        End Try
    End Sub

    Protected Sub subFileReName(ByVal prm_strFileNm As String, ByVal prm_strNewFileNm As String)
        Try

            ' File.Move throws when the new name already exists; unlike subFileCopy, no existing
            ' file is removed first, and the error does not carry a path.
            System.IO.File.Move(prm_strFileNm, prm_strNewFileNm)

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' バージョン情報取得（最新バージョン）
    ''' </summary>
    ''' <param name="prm_intTblId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetDtMVersionNewVer(ByVal prm_intTblId As Integer) As DataRow
        ' Stays Nothing when the table number has no version rows.
        fncGetDtMVersionNewVer = Nothing
        Try
            Dim strSql As String = ""
            '--- 2019.12以降のテーブル対応
            strSql = ""
            strSql = "SELECT VM.* FROM " & Environment.NewLine
            strSql = strSql & "    (SELECT * FROM M_バージョン WHERE テーブル番号 = {0}) VM " & Environment.NewLine
            strSql = strSql & "WHERE " & Environment.NewLine
            ' Each part is padded to two digits and the three are joined into a sort key: '00' +
            ' '1' is '001', and taking 2 characters from position LEN + 1 = 2 gives '01', so 1.2.3
            ' becomes '010203'. Fixed width makes string order match numeric order, for example
            ' 1.10.0 as '011000' ranks above 1.9.5 as '010905'.
            strSql = strSql & "        (SUBSTRING('00' + CAST(VM.Version AS nvarchar(2)), LEN(VM.Version) + 1, 2) " & Environment.NewLine
            strSql = strSql & "       + SUBSTRING('00' + CAST(VM.Minor AS nvarchar(2)), LEN(VM.Minor) + 1, 2) " & Environment.NewLine
            strSql = strSql & "       + SUBSTRING('00' + CAST(VM.Revision AS nvarchar(2)), LEN(VM.Revision) + 1, 2))" & Environment.NewLine
            strSql = strSql & "  IN " & Environment.NewLine
            ' The subquery finds the highest key for the same table number, and the outer query
            ' keeps every row that matches it; if several rows share that version, only the first
            ' one read is returned.
            strSql = strSql & "    (SELECT MAX((SUBSTRING('00' + CAST(Version AS nvarchar(2)), LEN(Version) + 1, 2) " & Environment.NewLine
            strSql = strSql & "               + SUBSTRING('00' + CAST(Minor AS nvarchar(2)), LEN(Minor) + 1, 2)  " & Environment.NewLine
            strSql = strSql & "               + SUBSTRING('00' + CAST(Revision AS nvarchar(2)), LEN(Revision) + 1, 2))) " & Environment.NewLine
            strSql = strSql & "     FROM M_バージョン WHERE テーブル番号 = {0})" & Environment.NewLine
            ' The table number fills both {0} places, so the outer and inner queries always look
            ' at the same table.
            strSql = String.Format(strSql, prm_intTblId)

            Using dtTmp As DataTable = pro_clsDb.fncGetQueryData(strSql, pro_strDbConn)
                If dtTmp.Rows.Count > 0 Then
                    fncGetDtMVersionNewVer = dtTmp.Rows(0)
                End If
            End Using
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 物件データ1件分の削除/挿入SQLを取得
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subGetDelAndInsSqlAllAnyTbl(ByVal prm_strDbConnFrom As String, _
                                              ByVal prm_TblId As clsEnum.e_tblId, _
                                              ByRef prm_strSql() As String, _
                                              ByRef prm_intSqlIdx As Integer, _
                                              Optional ByVal prm_MotoWhere As String = "")
        Try
            ' The table name comes from the list loaded at initialization; an id with no entry
            ' gives index -1, and reading the array then throws.
            Dim strTblNm As String = pro_srtTblAry(fncGetTblAryIdx(prm_TblId)).TblName

            ' prm_intSqlIdx holds the index of the last filled slot, so each statement first
            ' increments it and then grows the array to that size; a caller starting at -1 fills
            ' from slot 0.
            prm_intSqlIdx += 1
            ReDim Preserve prm_strSql(prm_intSqlIdx)
            ' prm_MotoWhere is inserted as written, so it must contain its own WHERE keyword; the
            ' same text limits both the DELETE on the destination and the SELECT on the source, so
            ' deleted and re-inserted rows are the same set.
            prm_strSql(prm_intSqlIdx) = String.Format("DELETE FROM {0} {1} ", strTblNm, prm_MotoWhere)
            Dim sbIns As New Text.StringBuilder
            Dim sbValues As New Text.StringBuilder
            Dim strItem As String = ""

            ' Source rows are read through prm_strDbConnFrom, but the statements are only
            ' collected here and run elsewhere.
            Using dtVal As DataTable = pro_clsDb.fncGetQueryData(String.Format("SELECT * FROM {0} {1} ", strTblNm, prm_MotoWhere), prm_strDbConnFrom)
                With dtVal
                    For i As Integer = 0 To .Rows.Count - 1
                        sbValues.Length = 0 : sbValues.Clear()
                        ' The INSERT has no column list and values follow the source column order,
                        ' so the destination table must have the same columns in the same order.
                        sbValues.Append(" SELECT ")
                        For j As Integer = 0 To .Columns.Count - 1
                            sbValues.Append(If(j > 0, ",", ""))
                            If .Columns(j).DataType Is GetType(Boolean) Then
                                ' Booleans are written as -1 and 0 rather than quoted text.
                                strItem = If(CBool(.Rows(i)(j)) = True, "-1", "0")
                                sbValues.Append(strItem)
                            ElseIf .Columns(j).DataType Is GetType(String) Then
                                strItem = pro_clsDb.fncStzSql(.Rows(i)(j))
                                sbValues.Append("'").Append(strItem).Append("'")
                            ElseIf .Columns(j).DataType Is GetType(Decimal) Then
                                ' Decimals are formatted with two decimal places, so any further
                                ' digits are rounded in the generated SQL.
                                strItem = Format(.Rows(i)(j), "0.00")
                                sbValues.Append(strItem)
                            Else
                                strItem = pro_clsDb.fncStzSql(.Rows(i)(j))
                                sbValues.Append(strItem)
                            End If
                        Next
                        ' Rows are grouped 1000 to a statement: row 0 starts "INSERT INTO table
                        ' SELECT ...", rows 1 to 999 append " UNION ALL SELECT ...", and row 1000
                        ' first stores the finished statement and then starts a new one.
                        If i Mod 1000 = 0 Then
                            If i > 0 Then
                                prm_intSqlIdx += 1
                                ReDim Preserve prm_strSql(prm_intSqlIdx)
                                prm_strSql(prm_intSqlIdx) = sbIns.ToString
                            End If
                            sbIns.Length = 0 : sbIns.Clear()
                            sbIns.Append("INSERT INTO ").Append(strTblNm).Append(sbValues.ToString)
                        Else
                            sbIns.Append(" UNION ALL ").Append(sbValues.ToString)
                        End If
                    Next
                    ' Stores the last, partly filled group. For 2500 rows the array gains four
                    ' entries: the DELETE, then rows 0-999, 1000-1999 and 2000-2499; with no rows
                    ' only the DELETE is added.
                    If .Rows.Count > 0 Then
                        prm_intSqlIdx += 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        prm_strSql(prm_intSqlIdx) = sbIns.ToString
                    End If
                End With
            End Using
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 指定テーブルの特定の物件データ挿入SQL取得
    ''' </summary>
    ''' <param name="prm_strDbConnFrom">挿入元DB接続文字列</param>
    ''' <param name="prm_strDbConnTo">挿入先DB接続文字列</param>
    ''' <param name="prm_TblId">テーブルID</param>
    ''' <param name="prm_strSql">挿入用SQL(コール先で最終インデックスに挿入SQLの連番を追加する)</param>
    ''' <param name="prm_intSqlIdx">挿入用SQL配列の最終添字</param>
    ''' <param name="prm_strMotoWhere">コピー元テーブルを検索する条件(WHERE指定の場合は先頭に's'でもOK)[省略可]</param>
    ''' <param name="prm_blnNotExistsOnly">挿入先に同じキーの物件が存在しない場合のみの挿入を意味するフラグ[省略可]</param>
    ''' <remarks></remarks>
    Protected Function fncGetInsSqlAnyTbl(ByVal prm_strDbConnFrom As String, _
                                          ByVal prm_strDbConnTo As String, _
                                          ByVal prm_TblId As clsEnum.e_tblId, _
                                          ByRef prm_strSql() As String, _
                                          ByRef prm_intSqlIdx As Integer, _
                                          Optional ByVal prm_strMotoWhere As String = "", _
                                          Optional ByVal prm_blnNotExistsOnly As Boolean = False, _
                                          Optional ByVal prm_strInsTblNm As String = "") As Integer

        ' Returns how many INSERT statements were appended, one for each source row, or 0 when the
        ' source has none.
        fncGetInsSqlAnyTbl = 0
        Try
            Dim strSql As String = ""
            Dim strPkeyAry() As String = fncGetTblPKeyAry(prm_TblId)      'プライマリキー情報
            Dim strTblNm As String = pro_srtTblAry(fncGetTblAryIdx(prm_TblId)).TblName
            ' A blank or whitespace override keeps the source table name; otherwise rows are
            ' inserted into the named table, while the column layout still comes from the source
            ' table name.
            Dim strInsTbl As String = If(prm_strInsTblNm.Trim = "", strTblNm, prm_strInsTblNm)
            Dim sbSqlKakutei As New Text.StringBuilder
            Dim sbSqlKakuteiUnion As New Text.StringBuilder
            Dim sbSqlKakurteiWhere As New Text.StringBuilder
            Dim strCols As String = ""
            Dim strValuesUnion As String = ""
            Dim strValuesWhere As String = ""
            Dim strItem As String = ""
            Dim blnIsVar As Boolean = False

            '追加用SQL
            Dim intInsCnt As Integer = 0
            ' Only the column layout of the destination table is needed here; its column names and
            ' types decide what each generated SELECT contains.
            strSql = "SELECT TOP(1) * FROM {0} " & Environment.NewLine
            strSql = String.Format(strSql, strTblNm)
            Using dtVal As DataTable = pro_clsDb.fncGetQueryData(strSql, prm_strDbConnTo)
                If dtVal.Columns.Count > 0 Then
                    sbSqlKakutei.Length = 0 : sbSqlKakutei.Clear()
                    sbSqlKakutei.Append("INSERT INTO ").Append(strInsTbl)
                    sbSqlKakutei.Append(" SELECT WK.* FROM ")
                    sbSqlKakutei.Append("(SELECT ")
                    ' Common head of every statement, completed later by the column values and an
                    ' optional NOT EXISTS clause.
                    strCols = sbSqlKakutei.ToString()
                End If
                ' The source table is aliased A, so prm_strMotoWhere may refer to A's columns.
                strSql = "SELECT A.* FROM {0} A {1} " & Environment.NewLine
                strSql = String.Format(strSql, strTblNm, prm_strMotoWhere)
                Using dt As DataTable = pro_clsDb.fncGetQueryData(strSql, prm_strDbConnFrom)
                    Dim strColName As String = ""
                    Dim dr As DataRow
                    Dim i As Integer, j As Integer
                    For i = 0 To dt.Rows.Count - 1
                        sbSqlKakuteiUnion.Length = 0 : sbSqlKakuteiUnion.Clear()
                        dr = dt.Rows(i)

                        ' Values are read by name, not by position, so the source column order
                        ' does not matter; destination columns missing in the source get '' for
                        ' string columns and 0 for all others.
                        For j = 0 To dtVal.Columns.Count - 1
                            Select Case dtVal.Columns(j).DataType
                                Case GetType(String)
                                    blnIsVar = True
                                Case Else
                                    blnIsVar = False
                            End Select
                            ' Quotes are added only for string columns; other columns are written
                            ' by fncGetSqlValue as NULL, a quoted date or plain text.
                            strItem = If(blnIsVar, "'", "")
                            strColName = dtVal.Columns(j).ColumnName
                            If dt.Columns.Contains(strColName) = False Then
                                If blnIsVar Then
                                    sbSqlKakuteiUnion.Append("''")
                                Else
                                    sbSqlKakuteiUnion.Append("0")
                                End If
                            Else
                                If dtVal.Columns(j).DataType Is GetType(Boolean) Then
                                    sbSqlKakuteiUnion.Append(If(CBool(dr(strColName)) = True, "-1", "0"))
                                ElseIf blnIsVar Then
                                    sbSqlKakuteiUnion.Append(strItem).Append(pro_clsDb.fncStzSql(dr(strColName))).Append(strItem)
                                Else
                                    sbSqlKakuteiUnion.Append(fncGetSqlValue(dr(strColName)))
                                End If
                            End If
                            ' Each value is aliased with its destination column name so WK exposes
                            ' the same columns as the destination table. For key ID and column
                            ' QTY, a source row 5, 3 gives "(SELECT 5 [ID] ,3 [QTY] ) WK ".
                            sbSqlKakuteiUnion.Append(" [").Append(strColName).Append("]")
                            If j = dtVal.Columns.Count - 1 Then
                                sbSqlKakuteiUnion.Append(" ) WK ")
                            Else
                                sbSqlKakuteiUnion.Append(" ,")
                            End If
                        Next
                        dr = Nothing
                        strValuesUnion = sbSqlKakuteiUnion.ToString
                        sbSqlKakurteiWhere.Length = 0 : sbSqlKakurteiWhere.Clear()
                        ' With the flag set, the statement inserts only when the destination has
                        ' no row with the same primary key, for example "WHERE NOT EXISTS (SELECT
                        ' 1 FROM T  WHERE T.ID = WK.ID) "; the closing parenthesis is added after
                        ' the last key.
                        If prm_blnNotExistsOnly Then
                            For idx As Integer = LBound(strPkeyAry) To UBound(strPkeyAry)
                                If idx = 0 Then
                                    sbSqlKakurteiWhere.Append("WHERE NOT EXISTS (SELECT 1 FROM {0}  WHERE {0}.").Append(strPkeyAry(idx)).Append(" = WK.").Append(strPkeyAry(idx))
                                Else
                                    sbSqlKakurteiWhere.Append("        AND {0}.").Append(strPkeyAry(idx)).Append(" = WK.").Append(strPkeyAry(idx))
                                End If
                                If idx = UBound(strPkeyAry) Then
                                    sbSqlKakurteiWhere.Append(") ")
                                End If
                            Next
                        End If
                        strValuesWhere = sbSqlKakurteiWhere.ToString
                        ' {0} becomes the insert table name, so the duplicate check looks at the
                        ' table actually written, including the override name.
                        strValuesWhere = String.Format(strValuesWhere, strInsTbl)

                        prm_intSqlIdx += 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        ' One complete statement for each source row; rows are not combined into
                        ' UNION groups as in subGetDelAndInsSqlAllAnyTbl.
                        prm_strSql(prm_intSqlIdx) = strCols & strValuesUnion & strValuesWhere
                        intInsCnt += 1
                    Next
                End Using
            End Using

            Return intInsCnt

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    Protected Sub subGetDelSqlAnyTbl(ByVal prm_strDbConnFrom As String, _
                                     ByVal prm_TblId As clsEnum.e_tblId, _
                                     ByRef prm_strSql() As String, _
                                     ByRef prm_intSqlIdx As Integer, _
                                     Optional ByVal prm_strMotoWhere As String = "", _
                                     Optional ByVal prm_ParentTblId As clsEnum.e_tblId = clsEnum.e_tblId.ver)
        Try
            ' e_tblId.ver is the default and means no parent: both the rows read and the key
            ' columns come from the table being deleted from. With a parent given, the parent's
            ' rows and primary key decide which rows of prm_TblId are deleted.
            Dim TblId As clsEnum.e_tblId = If(prm_ParentTblId = clsEnum.e_tblId.ver, prm_TblId, prm_ParentTblId)
            Dim strPkeyAry() As String = fncGetTblPKeyAry(TblId)      'プライマリキー情報
            Dim strDelTbl As String = pro_srtTblAry(fncGetTblAryIdx(prm_TblId)).TblName
            ' The rows are read from the parent table when one is given, so the child table must
            ' have columns named like the parent's key columns.
            Dim strWhereTbl As String = If(prm_ParentTblId = clsEnum.e_tblId.ver, strDelTbl, pro_srtTblAry(fncGetTblAryIdx(prm_ParentTblId)).TblName)
            Dim strSq As String = ""

            Dim strSql As String = "SELECT * FROM {0} {1}" & Environment.NewLine
            strSql = String.Format(strSql, strWhereTbl, prm_strMotoWhere)
            Using dt As DataTable = pro_clsDb.fncGetQueryData(strSql, prm_strDbConnFrom)
                ' No source rows means no statements are appended and prm_intSqlIdx is unchanged.
                If dt.Rows.Count > 0 Then
                    Dim strWhere As String = ""
                    Dim sb As New Text.StringBuilder
                    Dim dr As DataRow
                    Dim i As Integer, j As Integer
                    Dim strKey As String
                    For i = 0 To dt.Rows.Count - 1
                        sb.Length = 0 : sb.Clear()
                        ' One DELETE for each source row, limited to that row's primary key
                        ' values.
                        sb.Append("DELETE FROM ").Append(strDelTbl)
                        dr = dt.Rows(i)
                        For j = LBound(strPkeyAry) To UBound(strPkeyAry)
                            strKey = strPkeyAry(j)
                            If j = 0 Then
                                sb.Append(" WHERE ")
                            Else
                                sb.Append(" AND ")
                            End If
                            If dt.Columns(strKey).DataType Is GetType(String) Then
                                strSq = "'"
                            Else
                                strSq = ""
                            End If
                            ' Booleans become -1 or 0, strings are quoted with inner single quotes
                            ' doubled, and all other types are appended as their text. A key (A,
                            ' B) with A = 1 and B = x'y gives "DELETE FROM T WHERE A = 1 AND B =
                            ' 'x''y'".
                            If dt.Columns(strKey).DataType Is GetType(Boolean) Then
                                sb.Append(strKey).Append(" = ").Append(If(CBool(dr(strKey)) = True, "-1", "0"))
                            ElseIf strSq = "'" Then
                                sb.Append(strKey).Append(" = ").Append(strSq).Append(dr(strKey).ToString().Replace("'", "''")).Append(strSq)
                            Else
                                sb.Append(strKey).Append(" = ").Append(strSq).Append(dr(strKey)).Append(strSq)
                            End If
                        Next

                        strWhere = sb.ToString
                        prm_intSqlIdx += 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        prm_strSql(prm_intSqlIdx) = strWhere
                        dr = Nothing
                    Next
                End If
            End Using
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 特定テーブルに対する挿入SQL作成
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subGetInsSqlPkDiff(ByVal prm_strDbConnFrom As String, _
                                     ByVal prm_strDbConnTo As String, _
                                     ByVal prm_TblId As clsEnum.e_tblId, _
                                     ByVal prm_PkAry() As String, _
                                     ByRef prm_strSql() As String, _
                                     ByRef prm_intSqlIdx As Integer, _
                                     Optional ByVal prm_strMotoWhere As String = "")
        Try
            Dim strSql As String = ""
            ' Key column names in schema order; their positions line up with the values in
            ' prm_PkAry.
            Dim strPkeyAry() As String = fncGetTblPKeyAry(prm_TblId)      'プライマリキー情報
            Dim strTblNm As String = pro_srtTblAry(fncGetTblAryIdx(prm_TblId)).TblName
            Dim sbSqlKakutei As New Text.StringBuilder
            Dim sbSqlKakuteiUnion As New Text.StringBuilder
            Dim strCols As String = ""
            Dim strValues As String = ""
            Dim strItem As String = ""
            Dim blnIsVar As Boolean = False
            Dim intPkIdx As Integer

            strSql = "SELECT TOP(1) * FROM {0}" & Environment.NewLine
            strSql = String.Format(strSql, strTblNm)

            Using dtVal As DataTable = pro_clsDb.fncGetQueryData(strSql, prm_strDbConnTo)
                If dtVal.Columns.Count > 0 Then
                    sbSqlKakutei.Length = 0 : sbSqlKakutei.Clear()
                    ' Unlike fncGetInsSqlAnyTbl there is neither a target name override nor a NOT
                    ' EXISTS clause, so inserting a key that already exists in the destination
                    ' fails when the script runs.
                    sbSqlKakutei.Append("INSERT INTO " & strTblNm)
                    sbSqlKakutei.Append(" SELECT WK.* FROM ")
                    sbSqlKakutei.Append("(SELECT ")
                    strCols = sbSqlKakutei.ToString()
                End If
                strSql = "SELECT * FROM {0} {1}" & Environment.NewLine
                strSql = String.Format(strSql, strTblNm, prm_strMotoWhere)
                Using dt As DataTable = pro_clsDb.fncGetQueryData(strSql, prm_strDbConnFrom)
                    Dim strColName As String = ""
                    Dim dr As DataRow
                    Dim i As Integer, j As Integer
                    For i = 0 To dt.Rows.Count - 1
                        sbSqlKakuteiUnion.Length = 0 : sbSqlKakuteiUnion.Clear()
                        dr = dt.Rows(i)

                        For j = 0 To dtVal.Columns.Count - 1
                            Select Case dtVal.Columns(j).DataType
                                Case GetType(String)
                                    blnIsVar = True
                                Case Else
                                    blnIsVar = False
                            End Select
                            strItem = If(blnIsVar, "'", "")
                            strColName = dtVal.Columns(j).ColumnName
                            ' Destination columns missing in the source get '' for string columns
                            ' and 0 for others, as in fncGetInsSqlAnyTbl.
                            If dt.Columns.Contains(strColName) = False Then
                                If blnIsVar Then
                                    sbSqlKakuteiUnion.Append("''")
                                Else
                                    sbSqlKakuteiUnion.Append("0")
                                End If
                            Else
                                ' A key column takes the value at its key position in prm_PkAry,
                                ' written as given and quoted only for string columns; keys past
                                ' the end of prm_PkAry keep the source value. With keys (ID, SEQ)
                                ' and prm_PkAry {"9"}, ID becomes 9 and SEQ is copied from the
                                ' source row.
                                If blnColumnPKeyIdx(strPkeyAry, strColName, intPkIdx) AndAlso intPkIdx <= UBound(prm_PkAry) Then
                                    'プライマリキーは引数で指定された値をセット
                                    sbSqlKakuteiUnion.Append(strItem).Append(prm_PkAry(intPkIdx)).Append(strItem)
                                ElseIf dtVal.Columns(j).DataType Is GetType(Boolean) Then
                                    sbSqlKakuteiUnion.Append(If(CBool(dr(strColName)) = True, "-1", "0"))
                                Else
                                    If blnIsVar Then
                                        sbSqlKakuteiUnion.Append(strItem).Append(pro_clsDb.fncStzSql(dr(strColName))).Append(strItem)
                                    Else
                                        sbSqlKakuteiUnion.Append(fncGetSqlValue(dr(strColName)))
                                    End If
                                End If
                            End If
                            sbSqlKakuteiUnion.Append(" [").Append(strColName).Append("]")
                            If j = dtVal.Columns.Count - 1 Then
                                sbSqlKakuteiUnion.Append(" ) WK ")
                            Else
                                sbSqlKakuteiUnion.Append(" ,")
                            End If
                        Next
                        dr = Nothing
                        strValues = sbSqlKakuteiUnion.ToString

                        prm_intSqlIdx += 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        ' One statement for each source row, appended through the shared index
                        ' like the other helpers.
                        prm_strSql(prm_intSqlIdx) = strCols & strValues
                    Next
                End Using
            End Using
        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' DBNull and Nothing become the SQL keyword NULL; dates become a quoted invariant-culture text
    ''' down to milliseconds; any other value is its ToString text without quotes.
    ''' </summary>
    Private Function fncGetSqlValue(ByVal prm_objVal As Object) As String
        If IsDBNull(prm_objVal) OrElse prm_objVal Is Nothing Then
            Return "NULL"
        ElseIf TypeOf prm_objVal Is Date Then
            Return "'" & CDate(prm_objVal).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & "'"
        End If
        Return prm_objVal.ToString()
    End Function

    ''' <summary>
    ''' Linear search of the key names: on a match it returns True and the position; otherwise it
    ''' returns False with prm_intIdx left at -1.
    ''' </summary>
    Private Function blnColumnPKeyIdx(ByVal prm_PKey() As String, _
                                      ByVal prm_strColumnName As String, _
                                      ByRef prm_intIdx As Integer) As Boolean
        blnColumnPKeyIdx = False
        Try
            prm_intIdx = -1 'Initialは存在しない
            For idx As Integer = LBound(prm_PKey) To UBound(prm_PKey)
                If prm_PKey(idx) = prm_strColumnName Then
                    prm_intIdx = idx
                    Return True
                End If
            Next

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Returns the position in pro_srtTblAry whose table number equals the enum's value, the first
    ''' one if numbers repeat, or -1 when none matches.
    ''' </summary>
    Protected Function fncGetTblAryIdx(ByVal prmTbl As clsEnum.e_tblId) As Integer
        fncGetTblAryIdx = -1
        Try
            For i As Integer = 0 To pro_srtTblAry.Length - 1
                If pro_srtTblAry(i).TblNo = CInt(prmTbl) Then
                    Return i
                End If
            Next

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 指定テーブルのプライマリキーカラム名を取得する。
    ''' </summary>
    ''' <param name="prmTbl">取得したいテーブル(列挙体e_tblId)からプライマリキーを取得したいテーブルを指定する</param>
    ''' <remarks></remarks>
    Protected Function fncGetTblPKeyAry(ByVal prmTbl As clsEnum.e_tblId) As String()
        ' Stays Nothing when the table has no primary key columns.
        fncGetTblPKeyAry = Nothing
        Try
            Dim strSql As String = ""

            'SQLCE SQL ==========================================
            strSql = "SELECT D.FIELD_NAME FROM ("
            strSql += " SELECT A.TABLE_NAME "
            strSql += " ,A.COLUMN_NAME AS FIELD_NAME "
            strSql += " ,A.DATA_TYPE AS FIELD_TYPE "
            strSql += " ,A.CHARACTER_MAXIMUM_LENGTH "
            strSql += " ,A.ORDINAL_POSITION "
            strSql += " ,CASE WHEN C.PRIMARY_KEY IS NULL THEN 0 ELSE 1 END AS IS_PK "
            strSql += " FROM INFORMATION_SCHEMA.COLUMNS AS A "
            ' Joins the schema columns to the table names recorded for this number in the version
            ' master, then keeps only columns that take part in a primary key index.
            strSql += " INNER JOIN (SELECT DISTINCT テーブル名 [TABLE_NAME] FROM M_バージョン WHERE テーブル番号={0}) B "
            strSql += "     ON A.TABLE_NAME=B.TABLE_NAME "
            strSql += " LEFT OUTER JOIN INFORMATION_SCHEMA.INDEXES AS C "
            strSql += "     ON A.TABLE_NAME=C.TABLE_NAME AND A.COLUMN_NAME=C.COLUMN_NAME AND C.PRIMARY_KEY = 1 "
            strSql += ") D "
            strSql += "WHERE D.IS_PK = 1 "
            ' Ordered by column position, so callers such as subGetInsSqlPkDiff can match keys to
            ' values by index.
            strSql += "ORDER BY D.ORDINAL_POSITION "

            strSql = String.Format(strSql, Integer.Parse(prmTbl))

            Using dt As DataTable = pro_clsDb.fncGetQueryData(strSql)
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' The array grows by one slot for each row; strAry refers to the same array as
                    ' the return value, so the assignment fills the result.
                    ReDim Preserve fncGetTblPKeyAry(i)
                    Dim strAry As String() = fncGetTblPKeyAry : strAry(i) = dt.Rows(i)("FIELD_NAME")
                Next
            End Using

        Catch exTh As clsShard.ThrowException
            exTh.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Sets up uscProgress with a message and range, then shows it; DoEvents lets the form repaint
    ''' during synchronous work on the UI thread.
    ''' </summary>
    Protected Sub subPrgrsBarStart(ByVal prm_strMsg As String, Optional ByVal prm_intMax As Integer = 0, Optional ByVal prm_intMin As Integer = 0)
        uscProgress.subSetInit(prm_strMsg, prm_intMax, prm_intMin)
        Prp_VisiblePrgrsBar = True
        Application.DoEvents()
        System.Threading.Thread.Sleep(1)
    End Sub

    ''' <summary>
    ''' Advances uscProgress by one step and processes pending messages so the new count is drawn
    ''' before work continues.
    ''' </summary>
    Protected Sub subPrgrsbarCountUp()
        uscProgress.subCountUp()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1)
    End Sub

    Protected Sub subPrgrsBarEnd()
        'バグ暫定処置
        Application.DoEvents()
        ' Pending messages are processed both before and after ending the bar, then the area is
        ' hidden and the form repainted.
        uscProgress.subEnd()
        Application.DoEvents()
        System.Threading.Thread.Sleep(1)
        Prp_VisiblePrgrsBar = False
    End Sub
    ''' <summary>
    ''' 画面コントロールすべて無効
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subCtrlAllDisabled()
        Try
            ' Redrawing is suspended while each control changes state and is turned back on in
            ' Finally, even if a step throws.
            Call pro_clsCom.subRedraw(Me, True)     '再描画しない
            ' The previous snapshot is dropped, so calling this twice without subCtrlAllEnabled in
            ' between records the already disabled states and loses the original ones.
            pri_CtrlStatusList.Clear()
            Dim ctrl As Control
            ' Only top-level controls are recorded and disabled; their child controls follow the
            ' parent's state.
            For Each ctrl In Me.Controls
                pri_CtrlStatusList.Add(ctrl, ctrl.Enabled)
                ctrl.Enabled = False
            Next
            ' The progress bar stays usable while everything else is disabled.
            uscProgress.Enabled = True

        Finally
            Call pro_clsCom.subRedraw(Me, False)     '再描画する
        End Try
    End Sub
    ''' <summary>
    ''' 画面コントロールすべて有効
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subCtrlAllEnabled()
        Try
            Call pro_clsCom.subRedraw(Me, True)     '再描画しない
            Dim ctrl As Control
            ' Restores each recorded control from its saved Boolean, read back through its text;
            ' with no earlier call to subCtrlAllDisabled the list is empty and only the progress
            ' bar changes.
            For Each ctrl In pri_CtrlStatusList.Keys
                ctrl.Enabled = Boolean.Parse(pri_CtrlStatusList(ctrl))
            Next
            uscProgress.Enabled = False

        Finally
            Call pro_clsCom.subRedraw(Me, False)     '再描画する
        End Try
    End Sub

    Protected Function fncGetFileNm(ByVal prm_save_kind As clsEnum.e_save_kind) As String
        fncGetFileNm = ""
        ' Both food-item kinds share index 4; a kind not listed returns "".
        Select Case prm_save_kind
            Case clsEnum.e_save_kind.h_hosyu_file
                '実行ファイル指定
                fncGetFileNm = proFileId(0)
            Case clsEnum.e_save_kind.h_pic_file
                '実行ファイル指定
                fncGetFileNm = proFileId(1)
            Case clsEnum.e_save_kind.h_gensi_file
                '実行ファイル指定
                fncGetFileNm = proFileId(2)
            Case clsEnum.e_save_kind.h_kondate_file
                '実行ファイル指定
                fncGetFileNm = proFileId(3)
            Case clsEnum.e_save_kind.h_syokuhin_file, clsEnum.e_save_kind.h_syokuhin_file_all
                '実行ファイル指定
                fncGetFileNm = proFileId(4)
            Case clsEnum.e_save_kind.h_ryouri_file
                '実行ファイル指定
                fncGetFileNm = proFileId(5)
            Case clsEnum.e_save_kind.h_master_file
                '実行ファイル指定
                fncGetFileNm = proFileId(6)
        End Select
    End Function

    Protected Function fncGetFileExtention(ByVal prm_save_kind As clsEnum.e_save_kind) As String
        fncGetFileExtention = ""
        ' Uses the same index for each save kind as fncGetFileNm, so a name and an extension
        ' always describe the same file type.
        Select Case prm_save_kind
            Case clsEnum.e_save_kind.h_hosyu_file
                '実行ファイル指定
                fncGetFileExtention = proExtention(0)
            Case clsEnum.e_save_kind.h_pic_file
                '実行ファイル指定
                fncGetFileExtention = proExtention(1)
            Case clsEnum.e_save_kind.h_gensi_file
                '実行ファイル指定
                fncGetFileExtention = proExtention(2)
            Case clsEnum.e_save_kind.h_kondate_file
                '実行ファイル指定
                fncGetFileExtention = proExtention(3)
            Case clsEnum.e_save_kind.h_syokuhin_file, clsEnum.e_save_kind.h_syokuhin_file_all
                '実行ファイル指定
                fncGetFileExtention = proExtention(4)
            Case clsEnum.e_save_kind.h_ryouri_file
                '実行ファイル指定
                fncGetFileExtention = proExtention(5)
            Case clsEnum.e_save_kind.h_master_file
                '実行ファイル指定
                fncGetFileExtention = proExtention(6)
        End Select
    End Function

#Region "Property"

    <Description("プログレスバー領域の表示状態を取得・設定します。"), DefaultValue(False)> _
    Private Property Prp_VisiblePrgrsBar() As Boolean
        Get
            Return _Prp_VisiblePrgrsBar
        End Get
        Set(ByVal value As Boolean)
            ' Setting the value shows or hides uscProgress at once; Invalidate followed by Refresh
            ' forces the form to repaint right away instead of waiting for the next message loop.
            uscProgress.Visible = value
            _Prp_VisiblePrgrsBar = value
            Me.Invalidate()
            Me.Refresh()
        End Set
    End Property
#End Region

End Class
