''' <summary>
''' Takes data from another .sdf database chosen by the user; it extends frmBaseDkOrg with the steps
''' that pick, copy and check that source before a reuse run. btnRecl_Click calls
''' subOverOpenFileDialog, which copies the chosen file into pro_srtPrmkey.data_dir under its own
''' name. For CAL7HOSYU files it also copies the CAL7PIC companion, then builds pro_strRcyMotoDbConn
''' for the copy, reads its serial number and clears ucpRecl when its database version differs from
''' the current one. subOverExecMain validates, asks for confirmation, copies the files again,
''' deletes *.bak files and calls the Overridable hooks subOverExecBeforeChk and subOverExec. The
''' SQL helpers append statements to a ByRef array together with its last index, growing it with
''' ReDim Preserve. The food-master helpers join against the work table named by pro_strMShnWkTblNm,
''' so subOvrInitBefore must run before them.
''' </summary>
Public Class frmBaseDkReclOrg
    Inherits frmBaseDkOrg

#Region "変数定義"
    ''' <summary>再利用元のＤＢのファイルパス(フルパス)</summary>
    Protected pro_strRcyMotoDbFullNm As String = ""
    ''' <summary>再利用元のＤＢの名称</summary>
    Protected pro_strRcyMotoDbNm As String = ""
    ''' <summary>再利用元のＤＢのパス(ファイル名なし)</summary>
    Protected pro_strRcyMotoPath As String = ""
    ''' <summary>再利用元のＤＢ接続文字列</summary>
    Protected pro_strRcyMotoDbConn As String = ""

    ''' <summary>進捗バーのメッセージ1</summary>
    Protected Const pro_conProgBarMsgBef1 As String = "再利用先の確認中"
    ''' <summary>進捗バーのメッセージ1</summary>
    Protected Const pro_conProgBarMsgBef2 As String = "再利用データの作成中"
    ''' <summary>進捗バーのメッセージ2</summary>
    Protected Const pro_conProgBarMsg As String = "データを再利用中です"

    ''' <summary>更新用に使用する食品マスタの更新のためのワークテーブル名</summary>
    Protected pro_strMShnWkTblNm As String = ""
    ''' <summary>保存条件</summary>
    Protected pro_strSaveJokenAry() As String

    'シリアルNO関連
    ''' <summary>自キーのシリアルNO</summary>
    Protected pro_strMySerialNo As String = ""
    ''' <summary>再利用元のシリアルNO</summary>
    Protected pro_strRcyMotoSerialNo As String = ""

    'メッセージ関連
    Protected pro_strRcyCntMsg As String = ""

    ''' <summary>
    ''' Filled by both subMakeDelInsSqlMitouroku overloads with the distinct 食品群/食品コード/食品枝番 keys of
    ''' the local M_食品, then scanned to find source keys that are not yet present. It keeps its
    ''' contents between calls and is resized only when the local table returns rows.
    ''' </summary>
    Protected w_shn() As srtShnKeyInfo                 '＠20190325 ＤＢダウングレード対応
    ''' <summary>
    ''' Holds one food key. The two subMakeDelInsSqlMitouroku overloads read and write only shnGun,
    ''' shnCode and shnEda, and the second overload takes an array of these as its list of source
    ''' keys.
    ''' </summary>
    Protected Structure srtShnKeyInfo                  '＠20190325 ＤＢダウングレード対応
        Dim shnGun As Integer                          '＠20190325 ＤＢダウングレード対応
        Dim shnCode As Integer                         '＠20190325 ＤＢダウングレード対応
        Dim shnEda As String                           '＠20190325 ＤＢダウングレード対応
        Dim sbnGun As Integer                          '＠20190325 ＤＢダウングレード対応  '＠20190404 一括献立複合登録修正
        Dim sbnCode As Integer                         '＠20190325 ＤＢダウングレード対応  '＠20190404 一括献立複合登録修正
        Dim sbnEda As String                           '＠20190325 ＤＢダウングレード対応  '＠20190404 一括献立複合登録修正
    End Structure
#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' Clears the source-file picker and the comment display after the designer has built the
    ''' controls, so ucpRecl stays empty until a file is accepted and subOverExecMain refuses to run
    ''' before that.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        ucpRecl.Prp_Text = ""
        uscComment.Prp_Text = ""

    End Sub

#End Region

#Region "イベント処理"

    ''' <summary>
    ''' イベント処理（再利用元選択）
    ''' </summary>
    ''' <param name="sender">起動コントロール</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnRecl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecl.Click

        ' Event handlers are the top of the call chain, so errors from subOverOpenFileDialog are
        ' shown to the user here instead of being rethrown. The dialog's Boolean result is not
        ' used by this handler.
        Try
            'フォルダ選択ダイアログを表示する
            subOverOpenFileDialog("sdf files (*.sdf)|*.sdf")

        Catch ex As clsShard.ThrowException
            ' A ThrowException already carries the class and method where it was raised, plus the
            ' route added by subAddKeiro on the way up, so those are displayed as they are.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, System.Windows.Forms.MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            ' Any other exception is wrapped with this handler's own class and method name, so it
            ' can be shown through the same message routine.
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                          System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                          System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            clsEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, _
                                    Me.Text, ex.Message, System.Windows.Forms.MessageBoxIcon.Error, "なし")
        Finally
            ' Restores the normal cursor whatever the outcome, also after an error message.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' イベント処理（終了後処理）
    ''' </summary>
    ''' <param name="sender">起動コントロール</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub frmBaseDkOrg_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Empties the food work table first and then removes the working copies. If clearing the
        ' table throws, the file deletion is skipped and the error is shown instead.
        Try

            '再利用機能（Ｃ＿再利用）と同タイミングで立ち上がる可能性があるため再利用完了後にクリア
            Call subWkTblClear("")

            '作業用のファイル削除
            Dim strFiles() As String
            ' Only files directly in data_dir whose names match CAL*.cal* are deleted; subfolders
            ' are left alone. This includes the reuse-source copy made by subOverOpenFileDialog
            ' when its name matches the pattern.
            strFiles = System.IO.Directory.GetFiles(pro_srtPrmkey.data_dir, "CAL*.cal*", System.IO.SearchOption.TopDirectoryOnly)
            If IsNothing(strFiles) = False Then
                For i As Integer = 0 To strFiles.Length - 1
                    System.IO.File.Delete(strFiles(i))
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, System.Windows.Forms.MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                          System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                          System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            clsEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, _
                                    Me.Text, ex.Message, System.Windows.Forms.MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

#End Region

#Region "基本処理"
    ''' <summary>
    ''' 初期処理（前）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()

        Try
            ' The base initialisation runs first. pro_strMShnWkTblNm must be set here before
            ' subWkTblClear or any food-master SQL helper runs, because they build this name into
            ' their SQL.
            MyBase.subOvrInitBefore()

            '再利用ボタンにイメージ設定
            Call pro_clsCom.subSetIconBtn(btnExec, My.Resources.recycle, 3)

            ' The current database's serial number comes from the shared parameter key; the
            ' source's serial number is read separately by fncGetSerialNo into
            ' pro_strRcyMotoSerialNo.
            pro_strMySerialNo = pro_srtPrmkey.sys_inf.serial_no
            ' The work table name is the shared work-place prefix followed by M_食品. Every SHK join
            ' in the SQL helpers below uses this name.
            pro_strMShnWkTblNm = clsShard.pub_strWkPlace & "M_食品"

        Catch ex As clsShard.ThrowException
            ' Non-event methods do not show errors. A ThrowException gets this method added to its
            ' route and is rethrown unchanged, while any other exception is wrapped in a
            ' ThrowException naming this method, so the top-level handler shows one message.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                           System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx

        End Try
    End Sub

    ''' <summary>フォルダ選択ダイアログの表示</summary>
    ''' <param name="prm_filter">ダイアログのフィルタ値</param>
    ''' <returns>True(OK押下時)、False(キャンセル押下時)</returns>
    ''' <remarks></remarks>
    Protected Overridable Function subOverOpenFileDialog(ByVal prm_filter As String) As Boolean

        ' Returns True whenever the user presses OK, even when the version check below rejects the
        ' file and clears ucpRecl. A caller that needs a usable source must look at ucpRecl, not
        ' only at the return value.
        Try
            '各変数の初期化
            Dim clsComn As New clsCommon                 'クラス
            Dim dlgResult As System.Windows.Forms.DialogResult
            Dim strFiles() As String
            subOverOpenFileDialog = False

            ' The wait cursor is put back in Finally, on the exception paths as well.
            Me.Cursor = Cursors.WaitCursor              'マウスポインターを砂時計にする。

            With OpenFileDialog1
                .FileName = ""
                .Filter = prm_filter
                .Title = "再利用元ファイルを指定します。"
                ' If the default-folder lookup or the dialog opened on it throws, the dialog is
                ' shown again with no initial folder, so a bad default path does not stop the user
                ' from choosing a file.
                Try
                    '初期表示のフォルダ位置を決定
                    .InitialDirectory = clsComn.fncGetDefaltDispPath(0)
                    dlgResult = .ShowDialog()
                Catch ex As Exception
                    .InitialDirectory = ""
                    dlgResult = .ShowDialog()
                End Try

                'キャンセル以外が押下時は、各処理を行う。
                If dlgResult = Windows.Forms.DialogResult.OK Then
                    subOverOpenFileDialog = True
                    ' The full chosen path is kept in the picker. subOverExecMain later copies
                    ' from this text again, so the original file must still be in place when the
                    ' run starts.
                    ucpRecl.Prp_Text = .FileName

                    '選択されたディレクトリのパスを取得する。
                    pro_strRcyCntMsg = ""
                    ' Only the file name is kept; the reuse source is always the copy placed in
                    ' data_dir. Choosing CAL7HOSYU01.sdf in any folder gives pro_strRcyMotoDbNm
                    ' CAL7HOSYU01.sdf, pro_strRcyMotoDbFullNm data_dir\CAL7HOSYU01.sdf and
                    ' pro_strRcyMotoPath data_dir\. pro_strRcyCntMsg is reset first, so text from
                    ' an earlier run is not shown again.
                    pro_strRcyMotoDbNm = System.IO.Path.GetFileName(Me.ucpRecl.Prp_Text.Trim)
                    pro_strRcyMotoDbFullNm = pro_srtPrmkey.data_dir & "\" & pro_strRcyMotoDbNm
                    pro_strRcyMotoPath = System.IO.Path.GetDirectoryName(pro_strRcyMotoDbFullNm) & "\"

                    '作業用のファイル削除
                    strFiles = System.IO.Directory.GetFiles(pro_srtPrmkey.data_dir, "CAL*.cal*", System.IO.SearchOption.TopDirectoryOnly)
                    ' Older working copies are removed before the new copy is made. Each file is
                    ' first passed to pro_clsCom.subSetFileAttribute and then deleted.
                    If IsNothing(strFiles) = False Then
                        For i As Integer = 0 To strFiles.Length - 1
                            Call pro_clsCom.subSetFileAttribute(strFiles(i))
                            System.IO.File.Delete(strFiles(i))
                        Next
                    End If
                    ' Copies the chosen file into data_dir under its own name. All later reads of
                    ' the source go through this copy and pro_strRcyMotoDbConn, not through the
                    ' original location.
                    Call subFileCopy(Me.ucpRecl.Prp_Text.Trim, pro_strRcyMotoDbFullNm, True)

                    'データベースファイル格納場所に健康食品データベースファイルが含まれる場合のみ
                    '健康食品データベースファイルコピー＠20180712
                    If pro_strRcyMotoDbNm.StartsWith("CAL7HOSYU", StringComparison.Ordinal) Then
                        ' The companion name swaps CAL7HOSYU for CAL7PIC and swaps the extension
                        ' returned for e_save_kind.all for the one returned for e_save_kind.pic.
                        ' The file is looked up beside the chosen file and copied only if it
                        ' exists there, so a missing companion is not an error.
                        Dim strPicNm As String = pro_strRcyMotoDbNm.Replace("CAL7HOSYU", "CAL7PIC").Replace(fncGetFileExtention(clsEnum.e_save_kind.all), fncGetFileExtention(clsEnum.e_save_kind.pic))
                        Dim strFromPath As String = System.IO.Path.GetDirectoryName(Me.ucpRecl.Prp_Text.Trim) & "\" & strPicNm
                        If System.IO.File.Exists(strFromPath) Then
                            Call subFileCopy(strFromPath, pro_srtPrmkey.data_dir & "\" & strPicNm, True)
                        End If
                    End If

                    '再利用元のデータベース接続文字列の設定
                    pro_strRcyMotoDbConn = pro_clsDb.fncGetConStr(clsShard.pub_DbKind, pro_strRcyMotoDbFullNm, clsShard.pub_PkgInfo.pkg_db_password, clsEnum.e_con_kind.local_compact, Nothing, True)

                    'シリアルNoを取得しておく。
                    pro_strRcyMotoSerialNo = fncGetSerialNo(pro_strRcyMotoDbConn)

                    'バージョンチェックを行う。
                    If pro_srtPrmkey.db_version <> pro_clsCom.fncGetNowVersion(clsEnum.e_now_ver_kind.db, pro_strRcyMotoDbConn) Then
                        ' This check runs after the copy and the serial read. A file with another
                        ' database version therefore still ends up copied into data_dir, with
                        ' pro_strRcyMotoDbConn and pro_strRcyMotoSerialNo pointing at it. Only
                        ' ucpRecl is cleared, and that is what stops subOverExecMain.
                        Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, _
                                                  pro_strGmnNm, "指定したファイルは現在のデータベースのバージョンと異なる為、" &
                                                  System.Environment.NewLine & "再利用できません。", _
                                                  System.Windows.Forms.MessageBoxButtons.OK, _
                                                  System.Windows.Forms.MessageBoxIcon.Warning, _
                                                  System.Windows.Forms.MessageBoxDefaultButton.Button1, _
                                                  "", _
                                                  False)
                        ucpRecl.Prp_Text = ""
                    End If

                End If
            End With

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        Finally
            Me.Cursor = Cursors.Default 'マウスポインタを元に戻す
        End Try

    End Function
#End Region

#Region "データアクセス"

#End Region

#Region "再利用処理"
    ''' <summary>再利用処理メイン</summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOverExecMain()
        Dim strBakFilePicName As String

        ' The order is: require a source, empty the work table, run the overridable pre-check, ask
        ' for confirmation, set pro_blnExecFlg, refresh the files, then call subOverExec. Leaving
        ' at any of the early steps still passes through Finally, so pro_srtPrmkey is cleared and
        ' pro_blnExecFlg reset even when nothing was done.
        Try
            '再利用元の指定がない場合はエラー
            If ucpRecl.Prp_Text.Trim = "" Then
                ' A blank ucpRecl means no file was accepted, either because none was chosen or
                ' because the version check cleared it.
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, _
                                                 Me.pro_strGmnNm, "再利用元を指定して下さい。", _
                                                 System.Windows.Forms.MessageBoxButtons.OK, _
                                                 System.Windows.Forms.MessageBoxIcon.Warning, _
                                                 System.Windows.Forms.MessageBoxDefaultButton.Button1, _
                                                 "", _
                                                 False)
                Exit Sub
            End If

            '作業用テーブルデータクリア
            Call subWkTblClear("")

            'HACCP用の再利用時の独自チェック処理
            If subOverExecBeforeChk() = False Then Exit Sub

            '再利用を行っても良いか確認処理
            If clsShard.fncShowMessage(clsEnum.e_msg_no.q_db_rcy, _
                                         Me.pro_strGmnNm, "", _
                                         System.Windows.Forms.MessageBoxButtons.YesNo, _
                                         System.Windows.Forms.MessageBoxIcon.Error, _
                                         System.Windows.Forms.MessageBoxDefaultButton.Button1, _
                                         "", _
                                         False) = Windows.Forms.DialogResult.No Then

                ' Answering No leaves the database untouched, although the work table has already
                ' been emptied by this point.
                Exit Sub
            End If

            ' pro_blnExecFlg is True only while the run is in progress; Finally sets it back to
            ' False.
            pro_blnExecFlg = True

            Me.Cursor = Cursors.WaitCursor

            '作業用のファイル削除
            Dim strFiles() As String
            ' The working copies are deleted before the source is copied again. If the order were
            ' reversed, a source copy whose name matches CAL*.cal* would be removed right after
            ' being made.
            strFiles = System.IO.Directory.GetFiles(pro_srtPrmkey.data_dir, "CAL*.cal*", System.IO.SearchOption.TopDirectoryOnly)
            If IsNothing(strFiles) = False Then
                For i As Integer = 0 To strFiles.Length - 1
                    System.IO.File.Delete(strFiles(i))
                Next
            End If
            ' The copy is made again because the deletion just above removes it when its name
            ' matches CAL*.cal*. This also picks up the current contents of the original file.
            Call subFileCopy(Me.ucpRecl.Prp_Text.Trim, pro_strRcyMotoDbFullNm, True)

            'データベースファイル格納場所に健康食品データベースファイルが含まれる場合のみ
            '健康食品データベースファイルコピー＠20180712
            If pro_strRcyMotoDbNm.StartsWith("CAL7HOSYU", StringComparison.Ordinal) Then
                ' The CAL7PIC companion is named and copied by the same rule as in
                ' subOverOpenFileDialog, and only if it exists beside the chosen file.
                strBakFilePicName = pro_strRcyMotoDbNm.Replace("CAL7HOSYU", "CAL7PIC").Replace(fncGetFileExtention(clsEnum.e_save_kind.all), fncGetFileExtention(clsEnum.e_save_kind.pic))
                Dim strFromPath As String = System.IO.Path.GetDirectoryName(Me.ucpRecl.Prp_Text.Trim) & "\" & strBakFilePicName
                If System.IO.File.Exists(strFromPath) Then
                    Call subFileCopy(strFromPath, pro_srtPrmkey.data_dir & "\" & strBakFilePicName, True)
                End If
            End If

            'バックアップファイルを削除
            Dim strFiles_0 As String() = System.IO.Directory.GetFiles(pro_srtPrmkey.data_dir, "*.bak")
            ' Every *.bak file directly in data_dir is removed before subOverExec, so backup names
            ' from fncGetBackFileNm start fresh for each run. The completion message appends
            ' pro_strRcyCntMsg, which this class only ever resets to empty.
            If IsNothing(strFiles_0) = False Then
                For i As Integer = 0 To strFiles_0.Length - 1
                    System.IO.File.Delete(strFiles_0(i))
                Next
            End If

            '再利用機能サブ処理を実行
            Call subOverExec()

            'メッセージを表示する。
            Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, _
                                        Me.pro_strGmnNm, "処理が完了しました。" & Environment.NewLine & Me.pro_strRcyCntMsg, _
                                        System.Windows.Forms.MessageBoxButtons.OK, _
                                        System.Windows.Forms.MessageBoxIcon.Information, _
                                        System.Windows.Forms.MessageBoxDefaultButton.Button1, _
                                        "", _
                                        False)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        Finally

            'メイン処理を行う前に一旦クリア
            pro_srtPrmkey.subSetPrmKey(Nothing)
            ' This Finally block runs on every exit, including the early Exit Sub paths. The
            ' parameter key is cleared and the flag reset even when the user declined or an error
            ' was rethrown.
            pro_blnExecFlg = False
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>再利用処理チェックサブ処理</summary>
    ''' <returns>チェック結果OK/NG</returns>
    ''' <remarks></remarks>
    Protected Overridable Function subOverExecBeforeChk() As Boolean
        ' Returning False makes subOverExecMain stop without a message, before the confirmation
        ' question. This version always allows the run.
        Try
            Return True
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try
    End Function

    ''' <summary>再利用処理サブ処理</summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOverExec()

        ' The Try is empty, so the handlers never run in this class. Any reuse work has to come
        ' from an override; it is called after the files are refreshed and before the completion
        ' message.
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Sub
#End Region

#Region "確認処理"
    ''' <summary>件名・コメント取得＋件数の確認・保存条件の取得</summary>
    ''' <returns>確認結果OK/NG</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOverDbKindCheckGetComment() As Boolean

        ' Returns True when the source copy is missing, when M_バージョン returns no row, or when the
        ' row's 保存種別 matches the current mode. It returns False only after showing the
        ' wrong-format warning. The comment and the save conditions are cleared first, so they
        ' stay empty in the first two cases.
        Dim blnFunctionRet As Boolean = False '戻り値

        Try
            Dim blnExecFlg As Boolean                   '処理実行フラグ

            Dim strSql As String = ""                    'SQL文
            Dim dtTbl As DataTable                      'データテーブル

            '初期化
            blnExecFlg = False
            Me.uscComment.Prp_Text = ""
            pro_strSaveJokenAry = Nothing

            ' fncDbFileExistsCheck is evaluated before the length test, so it is also called with
            ' an empty path when no file has been chosen.
            If fncDbFileExistsCheck(Me.pro_strRcyMotoDbFullNm, False, "") AndAlso Me.pro_strRcyMotoDbFullNm.Length > 0 Then
                With Me
                    'コメントを取得し画面にセットする。
                    'コメント取得
                    strSql = ""
                    strSql = "SELECT * FROM M_バージョン VM" & Environment.NewLine
                    strSql = strSql & "WHERE VM.テーブル番号 = {0}"

                    '再利用指定
                    If pro_JikkouKind = clsEnum.e_save_kind.all Then
                        '一括
                        strSql = strSql & "AND    (SUBSTRING('00' + CAST(VM.Version AS nvarchar(2)), LEN(VM.Version) + 1, 2) " & Environment.NewLine
                        ' Each of Version, Minor and Revision becomes two digits: '00' is prefixed
                        ' and two characters are taken, starting one past the value's own length.
                        ' Version 7 gives '007' from position 2, i.e. '07'; Revision 12 gives
                        ' '0012' from position 3, i.e. '12'. Version 7, Minor 3, Revision 12
                        ' therefore become '070312', which orders correctly as text while each
                        ' part stays below 100.
                        strSql = strSql & "       + SUBSTRING('00' + CAST(VM.Minor AS nvarchar(2)), LEN(VM.Minor) + 1, 2) " & Environment.NewLine
                        strSql = strSql & "       + SUBSTRING('00' + CAST(VM.Revision AS nvarchar(2)), LEN(VM.Revision) + 1, 2))" & Environment.NewLine
                        strSql = strSql & "  IN " & Environment.NewLine
                        ' The subquery takes the largest such six-digit string among rows with the
                        ' same table number, so in the all mode only the newest version row is
                        ' kept. In other modes every row with that table number is returned and
                        ' the first one is used.
                        strSql = strSql & "    (SELECT MAX((SUBSTRING('00' + CAST(Version AS nvarchar(2)), LEN(Version) + 1, 2) " & Environment.NewLine
                        strSql = strSql & "               + SUBSTRING('00' + CAST(Minor AS nvarchar(2)), LEN(Minor) + 1, 2)  " & Environment.NewLine
                        strSql = strSql & "               + SUBSTRING('00' + CAST(Revision AS nvarchar(2)), LEN(Revision) + 1, 2))) " & Environment.NewLine
                        strSql = strSql & "     FROM M_バージョン WHERE テーブル番号 = {0})" & Environment.NewLine
                    End If

                    ' The one table number fills both {0} placeholders, in the outer filter and in
                    ' the subquery.
                    strSql = String.Format(strSql, Integer.Parse(clsEnum.e_tblNo.no0))

                    ' The query runs through the connection to the data_dir copy of the source,
                    ' not the current database.
                    dtTbl = .pro_clsDb.fncGetQueryData(strSql, Me.pro_strRcyMotoDbConn, clsEnum.e_db_kind.compact)
                    Try
                        ' Only the first returned row is examined, and its 保存種別 must pass
                        ' fncOverDbKindCheck before the comment and conditions are taken.
                        If dtTbl.Rows.Count > 0 Then
                            'チェックOKの場合のみ、件名・コメントを取得する。
                            If fncOverDbKindCheck(Integer.Parse(dtTbl.Rows(0).Item("保存種別"))) = False Then
                                Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, _
                                                              pro_strGmnNm, "再利用元のファイルの形式が不正です。", _
                                                              System.Windows.Forms.MessageBoxButtons.OK, _
                                                              System.Windows.Forms.MessageBoxIcon.Warning, _
                                                              System.Windows.Forms.MessageBoxDefaultButton.Button1, _
                                                              "", _
                                                              False)
                                Return blnFunctionRet
                            End If
                            ' CStr raises an exception on a DBNull comment, and that exception
                            ' reaches the outer handler as a wrapped ThrowException. 保存条件 holds
                            ' tab-separated text, so 'A' tab 'B' becomes a two-element array.
                            uscComment.Prp_Text = CStr(dtTbl.Rows(0).Item("コメント"))
                            '保存条件を取得
                            pro_strSaveJokenAry = dtTbl.Rows(0).Item("保存条件").ToString.Split(Chr(9))
                        End If
                    Finally
                        ' The table is disposed on every path, including the early return after
                        ' the format warning.
                        If dtTbl Is Nothing = False Then dtTbl.Dispose()
                    End Try

                End With
            End If

            '上記処理が完了したら処理成功とする。
            blnExecFlg = True

            blnFunctionRet = blnExecFlg

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

        Return blnFunctionRet

    End Function

    ''' <summary>引数で渡された再利用条件が処理可能かどうかチェック</summary>
    ''' <param name="prm_save_kind">再利用条件</param>
    ''' <returns>True(ＯＫ)、False(ＮＧ)</returns>
    ''' <remarks>選択可能次ページがない場合Falseをかえす</remarks>
    Protected Overridable Function fncOverDbKindCheck(ByVal prm_save_kind As Integer) As Boolean

        ' The result starts as True and turns False only when the stored kind differs from the
        ' current mode pro_JikkouKind. An override can accept other combinations.
        fncOverDbKindCheck = True 'チェック戻り値初期値（ＯＫ）

        Try
            'レコードのもつ値と画面のモードがちがう場合はＮＧとする
            If prm_save_kind <> pro_JikkouKind Then
                fncOverDbKindCheck = False
                Exit Function
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Function
#End Region

#Region "ファイルアクセス"

    ''' <summary>
    ''' Builds a backup name from pro_DbFileNm by replacing its extension, dot included, with an
    ''' underscore, the text of pro_clsDb.fncGetUpdTime and .bak. X.sdf with time text T becomes
    ''' X_T.bak. A name without an extension gives an empty strExt, which String.Replace rejects
    ''' with an exception, and that exception is wrapped below.
    ''' </summary>
    Protected Function fncGetBackFileNm() As String
        Try
            Dim strExt As String = System.IO.Path.GetExtension(pro_DbFileNm)

            Return pro_DbFileNm.Replace(strExt, "_" & pro_clsDb.fncGetUpdTime() & ".bak")

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Same rule as fncGetBackFileNm, applied to pro_PicDbFileNm, the companion picture database
    ''' file.
    ''' </summary>
    Protected Function fncGetBackFileNmPic() As String
        Try
            Dim strExt As String = System.IO.Path.GetExtension(pro_PicDbFileNm)

            Return pro_PicDbFileNm.Replace(strExt, "_" & pro_clsDb.fncGetUpdTime() & ".bak")

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try
        Return ""
    End Function

#End Region

#Region "管理テーブルアクセス"

    ''' <summary>指定したDB接続文字列でのシリアルNoを取得する。</summary>
    ''' <param name="prm_strDbConn">DB接続文字列</param>
    ''' <returns>シリアルNo</returns>
    ''' <remarks></remarks>
    Protected Function fncGetSerialNo(ByVal prm_strDbConn As String) As String
        ' Returns the シリアルNO of the first m_system row read through the given connection, or an
        ' empty string when the table has no rows. subOverOpenFileDialog uses it on the source
        ' copy.
        Dim strFunctionRet As String = "" '戻り値
        Dim dtTbl As DataTable            'データテーブル
        Try
            With Me
                dtTbl = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_system, "", "", "", "", _
                                                   prm_strDbConn, clsEnum.e_db_kind.compact)
                Try
                    If dtTbl.Rows.Count > 0 Then
                        ' Only the first row counts; any further rows in m_system are ignored.
                        strFunctionRet = CStr(dtTbl.Rows(0).Item("シリアルNO"))
                    End If
                Finally
                    If dtTbl Is Nothing = False Then dtTbl.Dispose()
                End Try
            End With


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

        Return strFunctionRet

    End Function

#End Region

#Region "SQL生成"

    ''' <summary>
    ''' 権限マスタ、端末マスタデータをコピーするためのUPDATE文を取得する。
    ''' </summary>
    ''' <param name="prm_strDbConnFrom">コピー元のデータベース</param>
    ''' <param name="prm_TblId">テーブルID</param>
    ''' <param name="prm_strMotoSql">コピー元指定用のSQL</param>
    ''' <param name="prm_strSql">対応するSQL配列</param>
    ''' <param name="prm_intSqlIdx">SQL配列Index(戻り値）</param>
    ''' <remarks></remarks>
    Protected Sub subGetDelSqlSelKey(ByVal prm_strDbConnFrom As String, _
          ByVal prm_TblId As clsEnum.e_tblId, _
          ByVal prm_strMotoSql As String, _
          ByRef prm_strSql() As String, _
          ByRef prm_intSqlIdx As Integer)

        ' Reads the rows chosen by prm_strMotoSql from prm_strDbConnFrom and appends DELETE
        ' statements for the table of prm_TblId that match those rows on its key columns. The
        ' statements are only collected in prm_strSql, not run.
        Try
            Dim strFormat As String            'SQL文作成用フォーマット
            Dim intCommitRecCount As Integer   'コミット対象の対象件数
            Dim strMotoColumns() As String     '旧テーブル項目リスト
            Dim strTblNm As String             '対象のテーブル名
            Dim strDeleteSql As String         '変更後発生したSQL文
            Dim strUpdWhere As String          '変更後発生したSQL文の条件
            Dim strWkData As String            '変更後WHEREで使用するデータの前後の文字（文字型用）
            Dim dtTblMoto As DataTable         '旧テーブル選択時のテーブル

            Dim intRow As Integer
            Dim intColumn As Integer
            Dim strColumn As String
            Dim dtcolType As Type

            strFormat = "DELETE FROM {0} {1} "
            ' Rows are grouped 100 to a statement. With 250 rows, a DELETE is emitted as row 100
            ' starts (rows 0–99), as row 200 starts (rows 100–199) and after the last row (rows
            ' 200–249), three in all. Exactly 100 rows give one statement, and no rows give none.
            intCommitRecCount = 100
            ' strMotoColumns holds the key column names. Each must also appear in the rows
            ' returned by prm_strMotoSql, because values are read by name.
            strMotoColumns = fncGetTblPKeyAry(prm_TblId)
            ' The table name is looked up through the table index of prm_TblId in pro_srtTblAry.
            strTblNm = Me.pro_srtTblAry(fncGetTblAryIdx(prm_TblId)).TblName
            strDeleteSql = ""
            strUpdWhere = ""
            strWkData = ""

            dtTblMoto = pro_clsDb.fncGetQueryData(prm_strMotoSql, prm_strDbConnFrom, clsEnum.e_db_kind.compact)
            Try
                For intRow = 0 To dtTblMoto.Rows.Count - 1
                    'ループカウンタが0でなく、100件単位で発生
                    If intRow <> 0 AndAlso intRow Mod intCommitRecCount = 0 Then
                        'UPDATE文の確定
                        strDeleteSql = String.Format(strFormat, strTblNm, strUpdWhere)
                        ' The caller's index and array grow together: the index is raised first,
                        ' then the array is resized to that index and the statement is stored
                        ' there.
                        prm_intSqlIdx = prm_intSqlIdx + 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        prm_strSql(prm_intSqlIdx) = strDeleteSql
                    End If

                    '変更後SQL生成
                    If intRow Mod intCommitRecCount = 0 Then
                        'Where付近
                        strUpdWhere = "WHERE "
                    Else
                        ' Each row's key test is wrapped in parentheses and the rows are joined
                        ' with OR, e.g. WHERE (A = 1 AND B = 'x') OR (A = 2 AND B = 'y'), with a
                        ' line break after each group.
                        strUpdWhere = strUpdWhere & " OR "
                    End If

                    'Where部の変更記録間をつなぐカッコ作成
                    For intColumn = LBound(strMotoColumns) To UBound(strMotoColumns)
                        ' The loop stops once the key index reaches the number of columns in the
                        ' result, so a result with fewer columns than keys uses only the leading
                        ' key names.
                        If intColumn > dtTblMoto.Columns.Count - 1 Then
                            Exit For
                        End If
                        strColumn = strMotoColumns(intColumn)
                        dtcolType = dtTblMoto.Columns(strColumn).DataType
                        ' String values are quoted and passed through pro_clsDb.fncStzSql. Values
                        ' of other types are concatenated in their default text form.
                        If dtcolType Is GetType(String) Then
                            strWkData = "'"
                        Else
                            strWkData = ""
                        End If
                        If intColumn = LBound(strMotoColumns) Then
                            strUpdWhere = strUpdWhere & "("
                        Else
                            strUpdWhere = strUpdWhere & " AND "
                        End If
                        '等号
                        If dtcolType Is GetType(String) Then
                            strUpdWhere = strUpdWhere & strColumn & " = " & strWkData & pro_clsDb.fncStzSql(dtTblMoto.Rows(intRow).Item(strColumn)) & strWkData
                        Else
                            strUpdWhere = strUpdWhere & strColumn & " = " & strWkData & dtTblMoto.Rows(intRow).Item(strColumn) & strWkData
                        End If
                    Next

                    'Where部のカッコと改行
                    strUpdWhere = strUpdWhere & ")" & System.Environment.NewLine

                    '最終レコードでの処理
                    If intRow = dtTblMoto.Rows.Count - 1 Then
                        ' The last row always closes the open batch, whether it holds 1 or 100
                        ' rows.
                        strDeleteSql = String.Format(strFormat, strTblNm, strUpdWhere)
                        prm_intSqlIdx = prm_intSqlIdx + 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        prm_strSql(prm_intSqlIdx) = strDeleteSql
                    End If

                Next
            Finally
                If dtTblMoto Is Nothing = False Then dtTblMoto.Dispose()
            End Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Sub

    ''' <summary>
    ''' 食品日付指定用のINSERT用SQLを取得する
    ''' </summary>
    ''' <param name="prm_strDbConnFrom">コピー元接続文字列</param>
    ''' <param name="prm_strShnWhere">コピー対象食品</param>
    ''' <remarks></remarks>
    Protected Sub subInsShnWkTblKeyInf(ByVal prm_strDbConnFrom As String, ByVal prm_strShnWhere As String)

        ' Unlike the other SQL helpers in this class, this one does not collect statements for the
        ' caller; it executes them immediately.
        Try
            Dim strSqlAry() As String = Nothing     'SQL文(配列)
            Dim intSqlIdx As Integer = -1           'SQL文(配列)のインデックス
            ' Statements are built from prm_strDbConnFrom for m_shn rows that match
            ' prm_strShnWhere, with True and pro_strMShnWkTblNm as the last two arguments.
            Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn _
                                   , clsEnum.e_tblId.m_shn _
                                   , strSqlAry, intSqlIdx _
                                   , prm_strShnWhere, True _
                                   , Me.pro_strMShnWkTblNm)

            ' strSqlAry stays Nothing when no statement was produced, and then nothing is
            ' executed.
            If IsNothing(strSqlAry) = False Then
                '食品日付指定用のINSERT用SQL実行
                Call Me.pro_clsDb.fncDbExec(strSqlAry, "", Nothing, 1, 10, clsEnum.e_db_kind.compact)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Sub

    ''' <summary>食品マスタのシリアルNoが異なっている場合のUPDATE文を作成する。</summary>
    ''' <param name="prm_strSql">作成されたSQL文</param>
    ''' <param name="prm_intSqlIdx">作成されたSQL配列のIndex</param>
    ''' <remarks>引数のSQL文に追加する。</remarks>
    Protected Sub subGetShnUpdSqlSerialDiff(ByRef prm_strSql() As String, _
                                            ByRef prm_intSqlIdx As Integer)
        ' Appends two kinds of UPDATE to prm_strSql. For work-table keys already in M_食品, the
        ' row's current unit, price and ordering values are written back. For work-table keys not
        ' in M_食品, 発注業者コード is set to 0.
        Try
            Dim strBld As New System.Text.StringBuilder
            Dim strSql As String = ""
            Dim strUpdSql As String = ""

            '変更される可能性のある食品のキー項目を取得
            strSql = "SELECT M_食品.* FROM M_食品 " & System.Environment.NewLine
            ' The join on the three key columns limits the rows to foods whose keys are in the
            ' work table.
            strSql = strSql & "INNER JOIN " & Me.pro_strMShnWkTblNm & " SHK " & Environment.NewLine       '＠20150707食材→食品
            strSql = strSql & " ON M_食品.食品群 = SHK.食品群 " & Environment.NewLine                       '＠20150707食材→食品
            strSql = strSql & "AND M_食品.食品コード = SHK.食品コード " & Environment.NewLine           '＠20150707食材→食品
            strSql = strSql & "AND M_食品.食品枝番 = SHK.食品枝番 " & Environment.NewLine

            ' This query, and the one at dtTbl3, passes an empty connection string, unlike the
            ' reads of the source copy, which pass an explicit connection.
            Dim dtTbl2 As DataTable = pro_clsDb.fncGetQueryData(strSql, "", clsEnum.e_db_kind.compact)               'login データテーブル
            Dim intIdx As Integer
            Try
                ' One UPDATE is built for each joined row, with that row's current values as
                ' literals. When the array runs, the same keys get back the values they had when
                ' the SQL was built.
                For intIdx = 0 To dtTbl2.Rows.Count - 1
                    strBld.Length = 0
                    strBld.Clear()
                    strBld.Append("UPDATE M_食品 SET " & Environment.NewLine)  '＠20150707食材→食品
                    ' The text unit columns are quoted and escaped through fncStzSql. The numeric
                    ' columns go in as their default text form.
                    strBld.Append("    単位1 ='{0}', 単位2 ='{1}', 単位3 ='{2}', 単位4 ='{3}', ")
                    strBld.Append("    換算1 = {4}, 換算2 = {5}, 換算3 = {6}, 換算4 = {7}, ")
                    strBld.Append("    単価1 = {8}, 単価2 = {9}, 単価3 = {10}, 単価4 = {11}, ")
                    strBld.Append("    発注業者コード = {12}, 発注まるめ = {13}, 発注まるめ桁 = {14}, 発注区分 = {15}, 課税区分 = {16}, 消費税率区分 = {17}, ")
                    strBld.Append("    納品日指定 = {18}, 納品時刻区分={19}, 納品時刻時={20}, 納品時刻分={21} , 発注単位={22}")
                    strBld.Append("WHERE 食品群 = {23} AND 食品コード = {24} AND 食品枝番 = '{25}'" & Environment.NewLine)

                    ' CInt(CBool(...)) turns 納品時刻区分 into 0 for a false value and -1 for a true
                    ' one, the integer value of True in VB.
                    With dtTbl2.Rows(intIdx)
                        strUpdSql = String.Format(strBld.ToString, _
                                                    pro_clsDb.fncStzSql(.Item("単位1")), pro_clsDb.fncStzSql(.Item("単位2")), pro_clsDb.fncStzSql(.Item("単位3")), pro_clsDb.fncStzSql(.Item("単位4")), _
                                                    .Item("換算1"), .Item("換算2"), .Item("換算3"), .Item("換算4"), _
                                                    .Item("単価1"), .Item("単価2"), .Item("単価3"), .Item("単価4"), _
                                                    .Item("発注業者コード"), .Item("発注まるめ"), .Item("発注まるめ桁"), .Item("発注区分"), .Item("課税区分"), .Item("消費税率区分"), _
                                                    .Item("納品日指定"), CInt(CBool(.Item("納品時刻区分"))), .Item("納品時刻時"), .Item("納品時刻分"), .Item("発注単位"), _
                                                    .Item("食品群"), .Item("食品コード"), pro_clsDb.fncStzSql(.Item("食品枝番")))
                    End With
                    ' The statement is appended in the same way as in the other helpers: the index
                    ' is raised, the array resized and the statement stored.
                    prm_intSqlIdx = prm_intSqlIdx + 1
                    ReDim Preserve prm_strSql(prm_intSqlIdx)
                    prm_strSql(prm_intSqlIdx) = strUpdSql
                Next
            Finally
                If dtTbl2 Is Nothing = False Then dtTbl2.Dispose()
            End Try

            '登録する場合はUPDATEを見てからINSERT
            strSql = "SELECT * FROM " & Me.pro_strMShnWkTblNm & " SHK" & Environment.NewLine
            ' This query selects the work-table keys that have no M_食品 row yet.
            strSql = strSql & "WHERE NOT EXISTS "
            strSql = strSql & "    (SELECT 1 FROM M_食品 "       '＠20150707食材→食品
            strSql = strSql & "         WHERE M_食品.食品群 = SHK.食品群 " & Environment.NewLine            '＠20150707食材→食品
            strSql = strSql & "           AND M_食品.食品コード = SHK.食品コード " & Environment.NewLine   '＠20150707食材→食品
            strSql = strSql & "           AND M_食品.食品枝番 = SHK.食品枝番) " & Environment.NewLine

            Dim dtTbl3 As DataTable = pro_clsDb.fncGetQueryData(strSql, "", clsEnum.e_db_kind.compact)               'login データテーブル

            Try
                For intIdx = 0 To dtTbl3.Rows.Count - 1

                    ' The key is absent from M_食品 when this SQL is built. The UPDATE therefore
                    ' changes a row only if an earlier statement in the same array has inserted
                    ' that row by the time the array runs.
                    strUpdSql = String.Format("UPDATE M_食品 SET 発注業者コード={0} WHERE 食品群={1} AND 食品コード={2} AND 食品枝番='{3}'",
                                              0,
                                              dtTbl3.Rows(intIdx).Item("食品群"), _
                                              dtTbl3.Rows(intIdx).Item("食品コード"), _
                                              pro_clsDb.fncStzSql(dtTbl3.Rows(intIdx).Item("食品枝番")))

                    prm_intSqlIdx = prm_intSqlIdx + 1
                    ReDim Preserve prm_strSql(prm_intSqlIdx)
                    prm_strSql(prm_intSqlIdx) = strUpdSql

                Next
            Finally
                If dtTbl3 Is Nothing = False Then dtTbl3.Dispose()
            End Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Sub

    ''' <summary>再利用処理時に使用するワークテーブルをクリアする。</summary>
    ''' <remarks></remarks>
    Protected Sub subWkTblClear(Optional ByVal prm_strTblNm As String = "")
        ' Passing nothing, or the work table's own name, queues one DELETE for the work table and
        ' runs it. Any other non-blank name queues nothing, and strSql is then passed to fncDbExec
        ' still Nothing. Both calls in this class pass an empty string.
        Try
            Dim strSql() As String = Nothing   'SQL文
            Dim intSqlIdx As Integer = -1      'SQL文Index

            If prm_strTblNm.Trim <> "" AndAlso prm_strTblNm <> Me.pro_strMShnWkTblNm Then
                'すでにクリアされている場合は、何もしない。
            Else
                intSqlIdx = intSqlIdx + 1
                ReDim Preserve strSql(intSqlIdx)
                strSql(intSqlIdx) = "DELETE FROM " & Me.pro_strMShnWkTblNm & Environment.NewLine
            End If
            Me.pro_clsDb.fncDbExec(strSql, "", Nothing, 1, 10, clsEnum.e_db_kind.compact)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try
    End Sub


    ''' <summary>
    ''' 食品マスタの複数キーを条件に削除文、登録文作成＠20150602至急修正 保存先と保存元の食品マスタに同一食品マスタはあるが、食品の追加時間が異なるため未登録と判断し、食品マスタは登録せず、食品成分だけ登録する為、齟齬が出る。
    ''' </summary>
    ''' <param name="prm_strDbConnFrom">コピー元のデータベース</param>
    ''' <param name="prm_strSql">対応するSQL配列</param>
    ''' <param name="prm_intSqlIdx">SQL配列Index(戻り値）</param>
    ''' <remarks></remarks>
    Protected Sub subMakeDelInsSqlMitouroku(ByVal prm_strDbConnFrom As String, _
                                            ByRef prm_strSql() As String, _
                                            ByRef prm_intSqlIdx As Integer, _
                                            Optional ByVal prm_moto_select As String = "", _
                                            Optional ByVal prm_blnWkShnIns As Boolean = False)

        Try
            Dim strWhere As String                  'SQL実行(配列)
            Dim strSmpSql As String                 '食品マスタから食品キーを取得するためのサンプルＳＱＬ
            Dim dtTblSmp As DataTable               '食品キー取得テーブル
            Dim strMotoSql As String                'コピー元レコード取得用ＳＱＬ
            Dim intRowMoto As Integer               '旧テーブル選択時のレコード用ループカウンタ

            'コピー元食品マスタキー取得
            strSmpSql = "SELECT DISTINCT 食品群, 食品コード, 食品枝番 FROM M_食品 ORDER BY 食品群, 食品コード, 食品枝番 "   '＠20150630
            ' The same DISTINCT key query runs on the local database, ordered by key. The search
            ' below still scans w_shn from start to end.
            dtTblSmp = pro_clsDb.fncGetQueryData(strSmpSql, "", clsEnum.e_db_kind.compact)
            Dim i As Integer

            Try
                ' When the local table is empty, w_shn is not resized and keeps whatever an
                ' earlier call stored in it.
                If dtTblSmp.Rows.Count > 0 Then
                    '存在しているレコード数先にサイズ決定
                    ReDim w_shn(dtTblSmp.Rows.Count - 1)
                    For i = 0 To dtTblSmp.Rows.Count - 1     '(読み取りに使用するためSelect対象レコード数分のループ）
                        With dtTblSmp.Rows(i)
                            w_shn(i).shnGun = .Item(0)       '食品群
                            w_shn(i).shnCode = .Item(1)      '食品コード
                            w_shn(i).shnEda = .Item(2)       '食品枝番
                        End With
                    Next
                End If
            Finally
                If dtTblSmp Is Nothing = False Then dtTblSmp.Dispose()
            End Try

            ' The source query defaults to the same key query run against prm_strDbConnFrom. A
            ' custom prm_moto_select must return 食品群, 食品コード and 食品枝番 as its first three columns,
            ' because the rows are read by position.
            strMotoSql = If(prm_moto_select.Length > 0, prm_moto_select, strSmpSql)

            '旧レコードループ
            Dim dtTblMove As DataTable = pro_clsDb.fncGetQueryData(strMotoSql, prm_strDbConnFrom, clsEnum.e_db_kind.compact)
            Try
                Dim blnIsNew As Boolean = False
                Dim sbWhere As New System.Text.StringBuilder
                sbWhere.Length = 0
                sbWhere.Clear()
                ' Each source row is compared with every entry of w_shn, so the cost grows as
                ' source rows times local keys.
                For intRowMoto = 0 To dtTblMove.Rows.Count - 1
                    blnIsNew = False
                    If Not IsNothing(w_shn) Then
                        For i = 0 To w_shn.Length - 1
                            If w_shn(i).shnGun = dtTblMove.Rows(intRowMoto).Item(0) AndAlso
                                w_shn(i).shnCode = dtTblMove.Rows(intRowMoto).Item(1) AndAlso
                                w_shn(i).shnEda = dtTblMove.Rows(intRowMoto).Item(2) Then

                                ' blnIsNew becomes True when the key already exists locally. Only
                                ' rows left at False are added to the filter, so foods already
                                ' present are never copied again.
                                blnIsNew = True
                                Exit For
                            End If
                        Next
                    End If

                    If blnIsNew = False Then
                        If sbWhere.Length = 0 Then
                            sbWhere.Append("WHERE ")
                        Else
                            sbWhere.Append(" OR ")
                        End If
                        ' Each missing key adds one parenthesised test joined by OR, e.g. WHERE
                        ' (食品群=1 AND 食品コード=20 AND 食品枝番='0') OR (食品群=2 AND ...).
                        sbWhere.Append(String.Format("(食品群={0} AND 食品コード={1} AND 食品枝番='{2}')",
                                      dtTblMove.Rows(intRowMoto).Item(0), dtTblMove.Rows(intRowMoto).Item(1), pro_clsDb.fncStzSql(dtTblMove.Rows(intRowMoto).Item(2))))
                    End If
                Next

                strWhere = sbWhere.ToString
                ' When every source key already exists locally, strWhere is empty and nothing is
                ' appended or inserted.
                If strWhere.Length > 0 Then

                    Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn _
                                                    , clsEnum.e_tblId.m_shn _
                                                    , prm_strSql, prm_intSqlIdx _
                                                    , strWhere, False, "")

                    ' Only with prm_blnWkShnIns are the missing keys also written to the work
                    ' table. That insert happens at once through subInsShnWkTblKeyInf, while the
                    ' other statements wait in prm_strSql.
                    If prm_blnWkShnIns = True Then  '＠20150708食品マスタの食品キー系を保存する場合のみ
                        subInsShnWkTblKeyInf(prm_strDbConnFrom, strWhere)
                    End If
                    '削除＆登録モードの確認
                    Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn _
                                               , clsEnum.e_tblId.m_shn_fukugo _
                                               , prm_strSql, prm_intSqlIdx _
                                               , strWhere, False, "")
                    ' The filter is reworded for the m_shn_sei table by replacing each 食品 in it,
                    ' so 食品群=1 becomes 食品成分群=1, and the same happens for コード and 枝番. The
                    ' m_shn_fukugo statements above use the original names.
                    strWhere = strWhere.Replace("食品", "食品成分")

                    Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn _
                                           , clsEnum.e_tblId.m_shn_sei _
                                           , prm_strSql, prm_intSqlIdx _
                                           , strWhere, False, "")

                End If

            Finally
                If dtTblMove Is Nothing = False Then dtTblMove.Dispose()
            End Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Sub

    ''' <summary>
    ''' Works like the overload above, except that the source keys come from prm_moto_shn instead of
    ''' a query. prm_moto_shn must be an allocated array, because LBound and UBound throw on
    ''' Nothing, and only its shnGun, shnCode and shnEda are compared.
    ''' </summary>
    Protected Sub subMakeDelInsSqlMitouroku(ByVal prm_strDbConnFrom As String, _
                                            ByRef prm_strSql() As String, _
                                            ByRef prm_intSqlIdx As Integer, _
                                            ByVal prm_moto_shn() As srtShnKeyInfo, _
                                            Optional ByVal prm_blnWkShnIns As Boolean = False)

        Try
            Dim strSmpSql As String                 '食品マスタから食品キーを取得するためのサンプルＳＱＬ
            Dim dtTblSmp As DataTable               '食品キー取得テーブル

            'コピー元食品マスタキー取得
            strSmpSql = "SELECT DISTINCT 食品群, 食品コード, 食品枝番 FROM M_食品 ORDER BY 食品群, 食品コード, 食品枝番 "   '＠20150630
            ' w_shn is loaded from the local M_食品 exactly as in the first overload, and it is also
            ' left unchanged when that table is empty.
            dtTblSmp = pro_clsDb.fncGetQueryData(strSmpSql, "", clsEnum.e_db_kind.compact)
            Dim i As Integer

            Try
                If dtTblSmp.Rows.Count > 0 Then
                    '存在しているレコード数先にサイズ決定
                    ReDim w_shn(dtTblSmp.Rows.Count - 1)
                    For i = 0 To dtTblSmp.Rows.Count - 1     '(読み取りに使用するためSelect対象レコード数分のループ）
                        With dtTblSmp.Rows(i)
                            w_shn(i).shnGun = .Item(0)       '食品群
                            w_shn(i).shnCode = .Item(1)      '食品コード
                            w_shn(i).shnEda = .Item(2)       '食品枝番
                        End With
                    Next
                End If
            Finally
                If dtTblSmp Is Nothing = False Then dtTblSmp.Dispose()
            End Try


            '旧レコードループ
            Dim blnIsNew As Boolean = False
            Dim sbWhere As New System.Text.StringBuilder
            Dim strWhere As String

            sbWhere.Length = 0
            sbWhere.Clear()

            ' Each supplied key is searched for among the local keys, and only the keys not found
            ' are added to the OR filter.
            For intRowMoto As Integer = LBound(prm_moto_shn) To UBound(prm_moto_shn)
                blnIsNew = False
                If Not IsNothing(w_shn) Then
                    For i = 0 To w_shn.Length - 1
                        If w_shn(i).shnGun = prm_moto_shn(intRowMoto).shnGun AndAlso
                            w_shn(i).shnCode = prm_moto_shn(intRowMoto).shnCode AndAlso
                            w_shn(i).shnEda = prm_moto_shn(intRowMoto).shnEda Then

                            blnIsNew = True
                            Exit For
                        End If
                    Next
                End If

                If blnIsNew = False Then
                    If sbWhere.Length = 0 Then
                        sbWhere.Append("WHERE ")
                    Else
                        sbWhere.Append(" OR ")
                    End If
                    sbWhere.Append(String.Format("(食品群={0} AND 食品コード={1} AND 食品枝番='{2}')",
                                  prm_moto_shn(intRowMoto).shnGun, prm_moto_shn(intRowMoto).shnCode, pro_clsDb.fncStzSql(prm_moto_shn(intRowMoto).shnEda)))
                End If
            Next

            strWhere = sbWhere.ToString
            If strWhere.Length > 0 Then

                Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn _
                                                , clsEnum.e_tblId.m_shn _
                                                , prm_strSql, prm_intSqlIdx _
                                                , strWhere, False, "")

                If prm_blnWkShnIns = True Then  '＠20150708食品マスタの食品キー系を保存する場合のみ
                    subInsShnWkTblKeyInf(prm_strDbConnFrom, strWhere)
                End If
                '削除＆登録モードの確認
                Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn _
                                           , clsEnum.e_tblId.m_shn_fukugo _
                                           , prm_strSql, prm_intSqlIdx _
                                           , strWhere, False, "")
                ' The same 食品 to 食品成分 rewording is applied before the m_shn_sei statements, after
                ' the m_shn and m_shn_fukugo ones.
                strWhere = strWhere.Replace("食品", "食品成分")

                Call fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn _
                                       , clsEnum.e_tblId.m_shn_sei _
                                       , prm_strSql, prm_intSqlIdx _
                                       , strWhere, False, "")

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Sub


    ''' <summary>
    ''' 食品マスタの複合食品含む食品ＪＯＩＮ句生成
    ''' </summary>
    ''' <param name="prm_where_shn">食品マスタ用ＷＨＥＲＥ</param>
    ''' <param name="prm_where_fuku">複合食品用ＷＨＥＲＥ</param>
    ''' <returns>複合食品掲載食品を含んだＪＯＩＮ食品マスタ</returns>
    ''' <remarks></remarks>
    Protected Function fncGetShnFukuJoinSql(ByVal prm_where_shn As String, ByVal prm_where_fuku As String) As String
        ' Returns an INNER JOIN clause for a query whose food table has the alias A. It keeps only
        ' the keys that satisfy prm_where_shn in M_食品, or that are component foods of M_複合食品 rows
        ' satisfying prm_where_fuku.
        Dim strReturn As String = ""

        strReturn = "INNER JOIN ("
        ' UNION ALL can list a key twice, once directly and once as a component. The outer
        ' DISTINCT makes each key match A only once, so the join does not repeat A's rows.
        strReturn = strReturn & "    SELECT DISTINCT 食品群, 食品コード, 食品枝番 "
        strReturn = strReturn & "    FROM ("
        strReturn = strReturn & "        SELECT M_食品.食品群, M_食品.食品コード, M_食品.食品枝番 FROM M_食品 "
        ' Both filters are inserted verbatim, so each must be empty or a complete WHERE clause
        ' over the columns of its branch.
        strReturn = strReturn & "        " & prm_where_shn
        strReturn = strReturn & "        UNION ALL "
        ' This branch returns the M_食品 rows named by 構成食品群/構成食品コード/構成食品枝番, which are the component
        ' foods, not the compound food itself.
        strReturn = strReturn & "        SELECT M_食品.食品群, M_食品.食品コード, M_食品.食品枝番 FROM M_複合食品 "
        strReturn = strReturn & "        INNER JOIN M_食品 "
        strReturn = strReturn & "           ON M_食品.食品群    =M_複合食品.構成食品群 "
        strReturn = strReturn & "          AND M_食品.食品コード=M_複合食品.構成食品コード "
        strReturn = strReturn & "          AND M_食品.食品枝番  =M_複合食品.構成食品枝番 "
        strReturn = strReturn & "        " & prm_where_fuku
        strReturn = strReturn & "    ) W "
        strReturn = strReturn & ") SH "
        ' The caller's query must give its food table the alias A, because the join condition
        ' names it directly.
        strReturn = strReturn & "ON  A.食品群 = SH.食品群  "
        strReturn = strReturn & "AND A.食品コード = SH.食品コード "
        strReturn = strReturn & "AND A.食品枝番 = SH.食品枝番 "

        Return strReturn

    End Function

    ''' <summary>食品マスタの再利用時の更新用SQL文を作成する。</summary>
    ''' <param name="prm_blnShnTani">食品単位を含むか否か</param>
    ''' <param name="prm_blnShnHac">食品発注を含むか否か</param>
    ''' <param name="prm_strSql">SQL文</param>
    ''' <param name="prm_intSqlIdx">INDEX</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subGetShnMstUpdSql(ByVal prm_blnShnTani As Boolean, _
                                                 ByVal prm_blnShnHac As Boolean, _
                                                 ByRef prm_strSql() As String, _
                                                 ByRef prm_intSqlIdx As Integer)
        ' The flags decide which column groups are written. prm_blnShnTani False adds the unit,
        ' conversion and price columns. prm_blnShnHac False adds the ordering and delivery
        ' columns. With prm_blnShnHac True, only 発注単位 is added, and only when prm_blnShnTani is
        ' False. With both flags True, no statement is produced.
        Try
            Dim strBld As New System.Text.StringBuilder
            Dim strSql As String = ""
            Dim strUpdWhere As String = ""
            Dim strUpdSet As String = ""
            Dim strUpdSql As String = ""

            '件名を保存する指定がある場合
            Dim strSetTani As String
            Dim strSetHac As String
            Dim strSetHacTani As String
            strSetTani = ""
            strSetHac = ""
            strSetHacTani = ""

            strSetTani = " 単位1 ='{0}', 単位2 ='{1}', 単位3 ='{2}', 単位4 ='{3}', "
            strSetTani &= " 換算1 = {4}, 換算2 = {5}, 換算3 = {6}, 換算4 = {7}, "
            strSetTani &= " 単価1 = {8}, 単価2 = {9}, 単価3 = {10}, 単価4 = {11} "

            strSetHac &= " 発注業者コード = {0}, "
            strSetHac &= " 発注単位 = {1}, 発注まるめ = {2}, 発注まるめ桁 = {3}, 発注区分 = {4}, 課税区分 = {5},  消費税率区分 = {6}, "
            strSetHac &= " 納品日指定 = {7}, 納品時刻区分={8}, 納品時刻時={9}, 納品時刻分={10} "

            strSetHacTani &= " 発注単位 = {0} "

            '変更される可能性のある食品のキー項目を取得
            strSql = "SELECT M_食品.* FROM M_食品 " & System.Environment.NewLine       '＠20150707食材→食品
            strSql = strSql & "INNER JOIN " & Me.pro_strMShnWkTblNm & " SHK " & Environment.NewLine       '＠20150707食材→食品
            strSql = strSql & " ON M_食品.食品群 = SHK.食品群 " & Environment.NewLine                       '＠20150707食材→食品
            strSql = strSql & "AND M_食品.食品コード = SHK.食品コード " & Environment.NewLine           '＠20150707食材→食品        '＠20150707食材→食品
            strSql = strSql & "AND M_食品.食品枝番 = SHK.食品枝番 " & Environment.NewLine


            ' For work-table keys already in M_食品, the SET values are the row's current values,
            ' written back as literals. Only the keys are written in the WHERE clause.
            Dim dtTbl2 As DataTable = pro_clsDb.fncGetQueryData(strSql, "", clsEnum.e_db_kind.compact)               'login データテーブル
            Dim intIdx As Integer
            Try
                For intIdx = 0 To dtTbl2.Rows.Count - 1
                    strUpdSet = ""
                    strUpdWhere = ""
                    With dtTbl2.Rows(intIdx)
                        If prm_blnShnTani = False Then
                            strUpdSet &= String.Format(strSetTani,
                            pro_clsDb.fncStzSql(.Item("単位1")), pro_clsDb.fncStzSql(.Item("単位2")), pro_clsDb.fncStzSql(.Item("単位3")), pro_clsDb.fncStzSql(.Item("単位4")),
                            .Item("換算1"), .Item("換算2"), .Item("換算3"), .Item("換算4"),
                            .Item("単価1"), .Item("単価2"), .Item("単価3"), .Item("単価4"))
                        End If
                        '発注元の項目の保存指定がある場合
                        If prm_blnShnHac = False Then
                            ' A comma is inserted only when the unit part is already present, so
                            ' every combination gives a valid SET list. Tani False with Hac False
                            ' gives the twelve unit columns, a comma, then the eleven ordering
                            ' columns.
                            If strUpdSet <> "" Then strUpdSet = strUpdSet & ","
                            strUpdSet &= String.Format(strSetHac,
                            .Item("発注業者コード"), .Item("発注単位"), .Item("発注まるめ"), .Item("発注まるめ桁"), .Item("発注区分"), .Item("課税区分"), .Item("消費税率区分"),
                            .Item("納品日指定"), CInt(CBool(.Item("納品時刻区分"))), .Item("納品時刻時"), .Item("納品時刻分"))
                        Else
                            '発注元の項目の保存指定がない場合、発注単位が発生する場合
                            If prm_blnShnTani = False Then
                                If strUpdSet <> "" Then strUpdSet = strUpdSet & ","
                                ' 発注単位 is kept on its own when units are written without the
                                ' ordering group.
                                strUpdSet &= String.Format(strSetHacTani, .Item("発注単位"))
                            End If
                        End If
                        strUpdWhere = String.Format(" WHERE 食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}'",
                                                    .Item("食品群"), .Item("食品コード"), pro_clsDb.fncStzSql(.Item("食品枝番")))
                    End With
                    ' An empty SET, which happens when both flags are True, produces no statement
                    ' for the row.
                    If strUpdSet <> "" Then
                        '食品の変更があった場合、その文を追加する。
                        strUpdSql = "UPDATE M_食品 SET " & Environment.NewLine
                        strUpdSql = strUpdSql & strUpdSet & Environment.NewLine
                        strUpdSql = strUpdSql & strUpdWhere & Environment.NewLine

                        prm_intSqlIdx = prm_intSqlIdx + 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        prm_strSql(prm_intSqlIdx) = strUpdSql
                    End If
                Next
            Finally
                If dtTbl2 Is Nothing = False Then dtTbl2.Dispose()
            End Try

            '登録する場合はUPDATEを見てからINSERT
            strSql = "SELECT * FROM " & Me.pro_strMShnWkTblNm & " SHK" & Environment.NewLine       '＠20150707食材→食品
            strSql = strSql & "WHERE NOT EXISTS "
            strSql = strSql & "    (SELECT 1 FROM M_食品 "       '＠20150707食材→食品
            strSql = strSql & "         WHERE M_食品.食品群 = SHK.食品群 " & Environment.NewLine            '＠20150707食材→食品
            strSql = strSql & "           AND M_食品.食品コード = SHK.食品コード " & Environment.NewLine   '＠20150707食材→食品
            strSql = strSql & "           AND M_食品.食品枝番 = SHK.食品枝番) " & Environment.NewLine     '＠20150707食材→食品

            Dim dtTbl3 As DataTable = pro_clsDb.fncGetQueryData(strSql, "", clsEnum.e_db_kind.compact)               'login データテーブル
            Dim intIdx2 As Integer

            Try
                For intIdx2 = 0 To dtTbl3.Rows.Count - 1
                    strUpdSet = ""
                    strUpdSql = ""
                    With dtTbl3.Rows(intIdx2)
                        If prm_blnShnTani = False Then
                            ' Keys missing from M_食品 get default units: 単位1 'Kg' with 換算1 1000,
                            ' the other units empty with conversion 1, and all prices 0.
                            strUpdSet = strUpdSet & String.Format(strSetTani,
                            "Kg", "", "", "", 1000, 1, 1, 1, 0, 0, 0, 0)
                        End If
                        '発注元の項目の保存指定がある場合
                        If prm_blnShnHac = False Then
                            If strUpdSet <> "" Then strUpdSet = strUpdSet & ","
                            ' The ordering defaults are: 発注業者コード 0, 発注単位 1, 発注まるめ 1, 発注まるめ桁 0,
                            ' 発注区分 0, 課税区分 0, 消費税率区分 1, and 0 for the four delivery columns.
                            strUpdSet = strUpdSet & String.Format(strSetHac, 0, 1, 1, 0, 0, 0, 1, 0, 0, 0, 0)
                        Else
                            '発注元の項目の保存指定がない場合、発注単位が発生する場合
                            If prm_blnShnTani = False Then
                                If strUpdSet <> "" Then strUpdSet = strUpdSet & ","
                                strUpdSet = strUpdSet & String.Format(strSetHacTani, 1)
                            End If
                        End If
                        strUpdWhere = String.Format(" WHERE 食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}'",
                                                    .Item("食品群"), .Item("食品コード"), pro_clsDb.fncStzSql(.Item("食品枝番")))
                    End With
                    ' As in subGetShnUpdSqlSerialDiff, these keys are absent when the SQL is
                    ' built. Their UPDATEs change a row only if it is inserted earlier in the same
                    ' array.
                    If strUpdSet <> "" Then
                        '食品の変更があった場合、その文を追加する。
                        strUpdSql = "UPDATE M_食品 SET " & Environment.NewLine
                        strUpdSql = strUpdSql & strUpdSet & Environment.NewLine
                        strUpdSql = strUpdSql & strUpdWhere & Environment.NewLine

                        prm_intSqlIdx = prm_intSqlIdx + 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        prm_strSql(prm_intSqlIdx) = strUpdSql
                    End If
                Next
            Finally
                If dtTbl3 Is Nothing = False Then dtTbl3.Dispose()
            End Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Sub

    ''' <summary>食品マスタの補正が必要な項目の更新SQL文を作成する。</summary>
    ''' <param name="prm_blnShnTani">食品単位を含むか否か</param>
    ''' <param name="prm_blnShnHac">食品発注を含むか否か</param>
    ''' <param name="prm_strSql">SQL文</param>
    ''' <param name="prm_intSqlIdx">INDEX</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subGetShnMstHoseiSql(ByVal prm_blnShnTani As Boolean, _
                                                   ByVal prm_blnShnHac As Boolean, _
                                                   ByRef prm_strSql() As String, _
                                                   ByRef prm_intSqlIdx As Integer)

        ' Acts only when prm_blnShnTani is True. It then resets 発注単位 to 1 for every work-table
        ' food whose unit slot chosen by 発注単位 is empty.
        Try
            Dim strSql As String = ""
            Dim strUpdSql As String = ""

            If prm_blnShnTani = True Then
                '件名単位がある時は発注単位が発注単位にマッチする単位でなければならない。
                strSql = "SELECT M_食品.食品群, M_食品.食品コード, M_食品.食品枝番  FROM M_食品 " & Environment.NewLine
                strSql = strSql & "INNER JOIN " & Me.pro_strMShnWkTblNm & " SHK " & Environment.NewLine       '＠20150707食材→食品
                strSql = strSql & " ON M_食品.食品群 = SHK.食品群 " & Environment.NewLine                       '＠20150707食材→食品
                strSql = strSql & "AND M_食品.食品コード = SHK.食品コード " & Environment.NewLine           '＠20150707食材→食品      '＠20150707食材→食品
                strSql = strSql & "AND M_食品.食品枝番 = SHK.食品枝番 " & Environment.NewLine

                ' The CASE picks 単位1 to 単位4 by 発注単位, so 発注単位 3 with 単位3 '' selects the row. A 発注単位
                ' outside 1–4 makes the CASE NULL, which never equals '', so such rows are not
                ' selected.
                strSql = strSql & " WHERE '' = CASE WHEN M_食品.発注単位=1 THEN M_食品.単位1 " & Environment.NewLine
                strSql = strSql & "                 WHEN M_食品.発注単位=2 THEN M_食品.単位2 " & Environment.NewLine
                strSql = strSql & "                 WHEN M_食品.発注単位=3 THEN M_食品.単位3 " & Environment.NewLine
                strSql = strSql & "                 WHEN M_食品.発注単位=4 THEN M_食品.単位4 END " & Environment.NewLine

                Dim dtTbl3 As DataTable = pro_clsDb.fncGetQueryData(strSql, "", clsEnum.e_db_kind.compact)               'login データテーブル
                Dim intIdx2 As Integer
                Try
                    For intIdx2 = 0 To dtTbl3.Rows.Count - 1

                        Dim strSet As String = ""
                        Dim strUpdWhere As String = ""
                        ' The replacement is always 発注単位 = 1 and strSet is never empty, so every
                        ' selected row gets one UPDATE appended.
                        strSet = "発注単位 = 1"
                        With dtTbl3.Rows(intIdx2)
                            strUpdWhere = String.Format(" WHERE 食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}'",
                                                        .Item("食品群"), .Item("食品コード"), pro_clsDb.fncStzSql(.Item("食品枝番")))
                        End With
                        If strSet <> "" Then
                            '食品の変更があった場合、その文を追加する。
                            strUpdSql = "UPDATE M_食品 SET " & Environment.NewLine
                            strUpdSql = strUpdSql & strSet & Environment.NewLine
                            strUpdSql = strUpdSql & strUpdWhere & Environment.NewLine

                            prm_intSqlIdx = prm_intSqlIdx + 1
                            ReDim Preserve prm_strSql(prm_intSqlIdx)
                            prm_strSql(prm_intSqlIdx) = strUpdSql
                        End If
                    Next
                Finally
                    If dtTbl3 Is Nothing = False Then dtTbl3.Dispose()
                End Try
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Dim clsEx As New clsShard.ThrowException(ex.Message, ex, _
                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Throw clsEx
        End Try

    End Sub


#End Region

End Class
