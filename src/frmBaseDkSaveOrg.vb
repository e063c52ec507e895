' Implements the base data-save form: the user picks a destination folder and can add a subfolder,
' then subOverExecMain validates the inputs and asks for confirmation before calling subOverExec.
' subOverExec copies the template database from the data directory to a working file there, fills
' it with the INSERT statements a derived form returns from fncOverGetMakeInsSql, copies the
' result to the chosen path and deletes the working file. subOvrInitBefore must run before a save
' because it sets the template path. subGetFullPathTo sets pro_strDbFileNmCopyTo, and
' subOverExecMain reads that field afterwards to decide whether to show the completion message.
' The remaining helpers build version-table INSERTs and food join clauses for derived forms.
Option Explicit On

Public Class frmBaseDkSaveOrg

    '*************************************************************************************************
    '   機能：データ保守(保存)用ベースフォーム
    '*************************************************************************************************
#Region "定数・変数定義"
    ''メッセージ用 画面名称
    Private pri_strGmnNm As String = "データ保守_保存"

    ''' <summary>ステータスバー表示用</summary>
    Protected Const pro_conProgBarMsg As String = "データを保存中です"

    ''' <summary>一次保存ファイル名</summary>
    Protected Const pro_cnsTempDbNm As String = "CAL7SCHOOL_TEMP.sdf"

    ''' <summary>データ保持ディレクトリ&SDF名</summary>
    Protected pro_strTempDbFileNm As String = ""

    ''' <summary>保存場所選択後の保存先フルパス</summary>
    Protected pro_strDbFileNmTo As String = ""

    ''' <summary>一次保存先から保存後のフルパス</summary>
    Protected pro_strDbFileNmCopyTo As String = ""

    ''' <summary>
    ''' Extra text appended as the last line of the completion message. It is cleared at the start
    ''' of every run, so text from an earlier run never carries over.
    ''' </summary>
    Protected pro_strSaveCntMsg As String = ""
#End Region

    ''' <summary>
    ''' Copies this form's screen name into the inherited pro_strGmnNm, which every message box on
    ''' this form uses as its title.
    ''' </summary>
    Public Sub New()

        ''コントロール配置
        Me.InitializeComponent()

        ' メッセージ用 画面名称
        pro_strGmnNm = pri_strGmnNm

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim clsCom As clsCommon

            ' The inner Try shows errors to the user instead of rethrowing them, because nothing
            ' above a click handler would catch them.
            Try
                ''初期化
                clsCom = New clsCommon

                With FolderDialog
                    .Description = "保存先フォルダを選択して下さい。"
                    .ShowNewFolderButton = False
                    .RootFolder = Environment.SpecialFolder.Desktop
                    ' Preselects the path returned by fncGetDefaltDispPath(0). When that path
                    ' equals the value for index 1, the dialog instead opens at My Computer with
                    ' nothing selected.
                    Dim strDefalt As String = clsCom.fncGetDefaltDispPath(0)
                    .SelectedPath = strDefalt
                    If (strDefalt = clsCom.fncGetDefaltDispPath(1)) Then
                        .RootFolder = Environment.SpecialFolder.MyComputer
                        .SelectedPath = ""
                    End If
                    Dim ret As DialogResult = .ShowDialog
                    ' Only OK copies the chosen folder into uscSavePlace, so Cancel keeps the
                    ' previously entered save place.
                    If ret = Windows.Forms.DialogResult.OK Then
                        uscSavePlace.Prp_Text = .SelectedPath
                    End If
                End With
            Catch ex As clsShard.ThrowException
                ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
            Catch ex As Exception
                Dim clsThrEx As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
                clsThrEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
            End Try
        Finally
            ''デフォルトカーソルに.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' The folder-name box is usable only while the create-folder checkbox is ticked, which matches
    ''' the disabled state set in subOvrInitBefore.
    ''' </summary>
    Private Sub UscComOrgChk_Checked(ByVal blnChecked As Boolean) Handles uscFolderCreateChk.evtCheckedChanged
        uscFolderName.Enabled = blnChecked
    End Sub

    Private Sub uscFolderName_LostFocus(sender As Object, e As EventArgs) Handles uscFolderName.evtLostFocus
        Try
            ' On a failed check this only shows the error and leaves the text as typed. The same
            ' check is repeated in subOverExecMain, which blocks the save when the checkbox is
            ' ticked.
            If pro_clsCom.fncFolderNmCheck(uscFolderName.Prp_Text) = False Then 'フォルダ名は命名規則に適しているかチェック
                clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "フォルダ名に使用出来ない文字が含まれています。", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                Return
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim clsThrEx As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            clsThrEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ''デフォルトカーソルに.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '*************************************************************************************************
    '   機能：初期化実行前処理
    '       　上記の前処理（Load時の処理）の後に起動される。
    '　　    　継承先で独自に実装した処理を実行するので、Overrides対象。
    '  引数：Ins     :なし
    '  戻値：無し
    '*************************************************************************************************
    Protected Overrides Sub subOvrInitBefore()
        Const clsProcName As String = "subOvrInitBefore"

        Try
            ' The base initialisation runs first, so pro_srtPrmkey.data_dir is used only after the
            ' base class has had its turn.
            MyBase.subOvrInitBefore()

            ' Template path is the data directory, with a separator ensured, followed by the fixed
            ' template file name. subOverExecMain checks that this file exists, and subOverExec
            ' copies it as the starting point of every saved file.
            pro_strTempDbFileNm = fncAddDirSeparator(pro_srtPrmkey.data_dir) & pro_cnsTempDbNm

            ''ボタンアイコン
            pro_clsCom.subSetIconBtn(Me.btnExec, My.Resources.tenkai, 3)

            Me.uscComment.Prp_Text = ""

            ' Default subfolder name is today's date as eight digits (year, month, day). It is
            ' used only if the user ticks the checkbox.
            Me.uscFolderName.Prp_Text = Date.Today.ToString("yyyyMMdd")
            Me.uscFolderCreateChk.Prp_Checked = False

            Me.uscFolderName.Enabled = False
        Catch ex As clsShard.ThrowException
            ' Every method here uses this pattern: a ThrowException gets this method added to its
            ' call route and is rethrown unchanged, and any other exception is wrapped in a new
            ' ThrowException naming this class and method.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '*************************************************************************************************
    '   機能：本処理　実行
    '       　入力チェック・確認後に保存処理を起動する。
    '  引数：Ins     :なし
    '  戻値：無し
    '*************************************************************************************************
    Protected Overrides Sub subOverExecMain()
        Const clsProcName As String = "subOverExecMain"

        Try
            ' Each precondition below returns silently or after a message. Nothing is saved unless
            ' all of them pass and the user answers Yes.
            pro_strSaveCntMsg = "" 'メッセージ初期化
            '存在チェック(DBファイル)
            If Me.fncDbFileExistsCheck(pro_DbFileNm, True, "実行環境") = False Then
                Exit Sub
            End If

            ' The template file is checked only when the save kind is not "all". A save of kind
            ' "all" skips this check.
            If pro_JikkouKind <> clsEnum.e_save_kind.all Then
                If Me.fncDbFileExistsCheck(pro_strTempDbFileNm, True, "テンプレート") = False Then
                    Exit Sub
                End If
            End If

            ' Folder-name characters are validated only when a subfolder was requested. Otherwise
            ' the folder-name text is ignored by subGetFullPathTo.
            If uscFolderCreateChk.Prp_Checked = True Then
                If pro_clsCom.fncFolderNmCheck(uscFolderName.Prp_Text) = False Then 'フォルダ名は命名規則に適しているかチェック
                    clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "フォルダ名に使用出来ない文字が含まれています。", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                    Return
                End If
            End If

            ' Trim makes a save place of only spaces count as empty.
            If uscSavePlace.Prp_Text.Trim = "" Then
                '保存場所が入力されていません。
                clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "保存先フォルダを指定して下さい。", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, "", False)
                Exit Sub
            End If

            ' Hook for derived forms to add their own checks. The base version always returns
            ' True.
            If subOverExecBeforeChk() = False Then
                Exit Sub
            End If

            ' Anything other than No, i.e. Yes, continues to the save.
            If clsShard.fncShowMessage(clsEnum.e_msg_no.q_file_save, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = Windows.Forms.DialogResult.No Then
                '「いいえ」の場合、処理終了
                Exit Sub
            End If

            ' The flag is set before the save starts, so it stays True even when subOverExec ends
            ' without saving.
            pro_blnExecFlg = True
            Me.Cursor = Cursors.WaitCursor

            ' 本処理実行
            subOverExec()
            ' A run that saved nothing (no data, overwrite declined) leaves no path to report.
            If pro_strDbFileNmCopyTo = "" Then Exit Sub

            ' Splits the saved path for display. For example, C:\Save\Sub\X_T.sdf shows
            ' "C:\Save\Sub" as the location and "X_T.sdf" as the file name.
            clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, _
                                     "処理が完了しました。" & System.Environment.NewLine _
                                   & System.Environment.NewLine _
                                   & "保存場所　：" & System.IO.Path.GetDirectoryName(pro_strDbFileNmCopyTo) & System.Environment.NewLine _
                                   & "ファイル名：" & System.IO.Path.GetFileName(pro_strDbFileNmCopyTo) & System.Environment.NewLine _
                                   & pro_strSaveCntMsg _
                                   , MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, "", False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '*************************************************************************************************
    '   機能：保存実行前チェック
    '       　保存実行の確認前に起動される。
    '  引数：Ins     :なし
    '  戻値：True:続行　False:中止
    '*************************************************************************************************
    Protected Overridable Function subOverExecBeforeChk() As Boolean

        Const clsProcName As String = "subOverExecBeforeChk"

        Try

            ' Base version accepts unconditionally. Overrides return False to stop before the
            ' confirmation prompt.
            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    '*************************************************************************************************
    '   機能：本処理実行
    '       　subOverExecMain から呼ばれる。
    '　　    　継承先で独自に実装した処理を実行するので、Overrides対象。
    '  引数：Ins     : なし
    '  戻値：無し
    '*************************************************************************************************
    Protected Overridable Sub subOverExec()

        Const clsProcName As String = "subOverExec"

        Try
            Dim strDbConnTo As String = ""
            ' Set to True only after the copy and the cleanup have both succeeded. The Finally
            ' block uses it to decide whether the working file still has to be removed.
            Dim blnAggree As Boolean = False
            ' Passed to fncGetConStr without being assigned here.
            Dim srtKey As clsShard.srtPrmKey
            ' 作業用一時ＤＢ作成
            Try
                Me.Cursor = Cursors.WaitCursor
                ' コントロール使用制御
                subCtrlAllDisabled()

                ' ステータスバー開始
                Call subPrgrsBarStart(pro_conProgBarMsg, 0, 0)

                ' When the user declines to overwrite, subGetFullPathTo returns False but leaves
                ' the computed path in its ByRef argument. Clearing the field here is what stops
                ' subOverExecMain from showing a completion message. The working file name is then
                ' this destination's file name placed in the data directory.
                If Me.subGetFullPathTo(pro_strDbFileNmCopyTo) = False Then 'ビルド先取得
                    pro_strDbFileNmCopyTo = ""
                    Exit Sub
                End If

                ' データ保存先テンポラリDB名作成(テンポラリDBへコピーし、テンポラリDBで作業した内容をプロファイル格納先にコピーする）
                pro_strDbFileNmTo = pro_srtPrmkey.data_dir & System.IO.Path.GetFileName(pro_strDbFileNmCopyTo)

                ' データ保持ディレクトリにテンプレート版コピー
                subFileCopy(pro_strTempDbFileNm, pro_strDbFileNmTo, False)

                ' 登録対象のDB文字列作成
                strDbConnTo = pro_clsDb.fncGetConStr(clsShard.pub_DbKind, pro_strDbFileNmTo, clsShard.pub_PkgInfo.pkg_db_password, clsEnum.e_con_kind.local_compact, srtKey, True)

                'DBのインサート文取得
                Dim strInsSql() As String = fncOverGetMakeInsSql(strDbConnTo)
                ' The base fncOverGetMakeInsSql returns Nothing. A derived form that supplies no
                ' statements therefore ends up in the "no data" branch.
                If IsNothing(strInsSql) = False Then
                    ' One progress step per statement: 40 statements give a bar maximum of 40.
                    uscProgress.subPrgrsBarSetMaxValue(strInsSql.Length)

                    pro_clsDb.fncDbExec(strInsSql, strDbConnTo, uscProgress, 1, 10, clsEnum.e_db_kind.none)
                Else
                    ' The path is cleared so no completion message follows. blnAggree is still
                    ' False, so the Finally block deletes the working copy that was just made from
                    ' the template.
                    clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "保存対象のデータが存在しません。", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, "", False)
                    pro_strDbFileNmCopyTo = ""
                    Exit Sub
                End If
                ' テンポラリＤＢをビルド先へコピー
                subFileCopy(pro_strDbFileNmTo, pro_strDbFileNmCopyTo, False) 'ビルド先コピー
                ' テンポラリＤＢを削除
                subFileDel(pro_strDbFileNmTo) 'テンポラリＤＢ削除
                ' Reached only after the copy to the destination and the deletion of the working
                ' file. Any earlier exit or exception leaves this False, and the Finally block
                ' then deletes whatever pro_strDbFileNmTo names, if that is not blank.
                blnAggree = True
            Catch ex As clsShard.ThrowException
                ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                Throw
            Catch ex As Exception
                Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Finally
                ' コントロール使用可
                subCtrlAllEnabled()
                ' ステータスバー終了
                subPrgrsBarEnd()
                ' Controls, progress bar and cursor are restored on every path, including early
                ' exits and exceptions.
                Me.Cursor = Cursors.Default
                '異常終了時
                If Not blnAggree AndAlso Not pro_strDbFileNmTo.Trim = "" Then
                    'テンポラリＤＢを削除
                    subFileDel(pro_strDbFileNmTo) 'テンポラリＤＢ削除
                End If
            End Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

    End Sub
    '*************************************************************************************************
    '   機能：データ保存DBファイルに格納するインサート文を取得するオーバライド可能メソッド
    '  引数:INs         prm_strDbConnTo     : データ保存DBファイルの接続文字列
    '  戻値：Insert文
    '*************************************************************************************************
    Protected Overridable Function fncOverGetMakeInsSql(ByVal prm_strDbConnTo As String) As String()
        Const clsProcName As String = "fncOverGetMakeInsSql"

        ' Nothing is the result unless an override builds statements, and subOverExec treats
        ' Nothing as "no data to save".
        Dim strInsSql() As String = Nothing

        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try

        Return strInsSql

    End Function


    ''' <summary>
    ''' Builds the destination as save place, optional subfolder, file prefix, "_", update time and
    ''' extension; for example C:\Save plus subfolder Sub, prefix P, time T and .sdf gives
    ''' C:\Save\Sub\P_T.sdf. For kind "all" it also builds a photo path in the same folder. It
    ''' returns False only when the file already exists and the user declines to overwrite.
    ''' </summary>
    Protected Function subGetFullPathTo(ByRef prm_FullDbFileNmTo As String _
                                      , Optional ByRef prm_FullDbFileNmPicTo As String = "") As Boolean

        Const clsProcName As String = "subGetFullPathTo"

        subGetFullPathTo = False

        Try
            Dim strFileNm As String
            Dim strUpdTime As String
            Dim strExtention As String
            Dim strFolderNm As String

            ' Cleared first so that an exception raised before the path is built leaves the caller
            ' with an empty value.
            prm_FullDbFileNmTo = ""

            ''デフォルト名称
            ' 実行種別によるファイル名プレフィックス取得
            strFileNm = Me.fncGetFileNm(pro_JikkouKind)          ' "CAL7SCHOOL"
            ' データ更新時間
            strUpdTime = pro_clsDb.fncGetUpdTime()                  ' "yyyyMMdd_hhssmm"
            ' 実行種別によるファイル拡張子
            strExtention = Me.fncGetFileExtention(pro_JikkouKind)   ' ".sdf"

            ''採用するフォルダ名
            ' 保存場所
            strFolderNm = fncAddDirSeparator(uscSavePlace.Prp_Text)   ' 保存場所(\付き)
            If uscFolderCreateChk.Prp_Checked = True AndAlso uscFolderName.Prp_Text.Trim.Length > 0 Then
                strFolderNm = strFolderNm & fncAddDirSeparator(uscFolderName.Prp_Text.Trim) ' 中間フォルダ（\付き）
            End If

            ' 保存場所(\付き)
            ' フォルダ名
            ' "_"
            ' 日付(yyyyMMdd_hhssmm)

            prm_FullDbFileNmTo = strFolderNm & strFileNm & "_" & strUpdTime & strExtention

            ' 写真:保存種別が全部の場合
            If pro_JikkouKind = clsEnum.e_save_kind.all Then
                ' 実行種別によるファイル名プレフィックス取得
                strFileNm = Me.fncGetFileNm(clsEnum.e_save_kind.pic)            ' "写真"
                ' 実行種別によるファイル拡張子
                strExtention = Me.fncGetFileExtention(clsEnum.e_save_kind.pic)   ' ".sdf"

                ' 写真保存先フルパス設定
                prm_FullDbFileNmPicTo = strFolderNm & strFileNm & "_" & strUpdTime & strExtention
            End If

            'すでに同名がある場合は上書きしますか？
            If Me.fncDbFileExistsCheck(prm_FullDbFileNmTo, False, "") = True Then
                ' Overwrite is confirmed only for the main file. The photo path is not checked.
                ' The function returns False, the value set at the start.
                If clsShard.fncShowMessage(clsEnum.e_msg_no.q_file_overwrite, Me.Text, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = Windows.Forms.DialogResult.No Then
                    Exit Function
                End If
            End If

            ' The directory is created only after the overwrite question, so declining leaves no
            ' new folder behind.
            If uscFolderCreateChk.Prp_Checked = True AndAlso uscFolderName.Prp_Text.Trim.Length > 0 Then
                ' 保存先フォルダを作成する
                subCreateDirectory(strFolderNm)
            End If

            subGetFullPathTo = True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Appends one INSERT into M_バージョン for the given table when fncGetDtMVersionNewVer returns a
    ''' row, and appends nothing when it returns Nothing. prm_intSqlIdx must hold the last filled
    ''' index: an index of 4 becomes 5, and the array is resized to six elements.
    ''' </summary>
    Protected Sub subGetInsSqlVerTbl(ByVal prm_TblId As clsEnum.e_tblId _
                                   , ByRef prm_strSql() As String _
                                   , ByRef prm_intSqlIdx As Integer _
                                   , Optional ByVal prm_intSaveKind As Integer = 0 _
                                   , Optional ByVal prm_strComment As String = "" _
                                   , Optional ByVal prm_strSaveJoken As String = "")
        Const clsProcName As String = "subGetInsSqlVerTbl"

        Dim drwAny As DataRow
        Dim intAddVerKbn As Integer
        Dim strTblNm, strVerSelect As String

        Try

            strVerSelect = ""
            intAddVerKbn = Integer.Parse(prm_TblId)
            strTblNm = pro_srtTblAry(fncGetTblAryIdx(prm_TblId)).TblName

            drwAny = fncGetDtMVersionNewVer(prm_TblId)

            If IsNothing(drwAny) = False Then
                prm_intSqlIdx = prm_intSqlIdx + 1
                ReDim Preserve prm_strSql(prm_intSqlIdx)
                prm_strSql(prm_intSqlIdx) = "INSERT INTO M_バージョン "
                prm_strSql(prm_intSqlIdx) += "SELECT {0} [テーブル番号] "
                prm_strSql(prm_intSqlIdx) += "  ,{1} [Version] "
                prm_strSql(prm_intSqlIdx) += "  ,{2} [Minor] "
                prm_strSql(prm_intSqlIdx) += "  ,{3} [Revision] "
                prm_strSql(prm_intSqlIdx) += " ,'{4}' [テーブル名] "
                prm_strSql(prm_intSqlIdx) += "  ,{5} [保存種別] "
                prm_strSql(prm_intSqlIdx) += " ,'{6}' [保存条件] "
                prm_strSql(prm_intSqlIdx) += " ,'{7}' [コメント] "
                prm_strSql(prm_intSqlIdx) += " ,'{8}' [更新ユーザー名] "
                prm_strSql(prm_intSqlIdx) += " ,'{9}' [日付] "

                ' For table 0, the save condition, comment, user and time come from the arguments,
                ' the current user and fncGetUpdTime. Every other table copies the stored row's
                ' values. Text values have single quotes doubled, so it's becomes it''s, because
                ' they are placed inside quoted literals.
                prm_strSql(prm_intSqlIdx) = String.Format(prm_strSql(prm_intSqlIdx) _
                                                          , intAddVerKbn _
                                                          , Integer.Parse(CStr(drwAny("Version"))) _
                                                          , Integer.Parse(CStr(drwAny("Minor"))) _
                                                          , Integer.Parse(CStr(drwAny("Revision"))) _
                                                          , strTblNm _
                                                          , prm_intSaveKind _
                                                          , If(intAddVerKbn = 0, pro_clsDb.fncStzSql(prm_strSaveJoken), Replace(drwAny("保存条件").ToString, "'", "''")) _
                                                          , If(intAddVerKbn = 0, pro_clsDb.fncStzSql(prm_strComment), Replace(drwAny("コメント").ToString, "'", "''")) _
                                                          , If(intAddVerKbn = 0, Replace(pro_srtPrmkey.user_nm, "'", "''"), Replace(drwAny("更新ユーザー名").ToString, "'", "''")) _
                                                          , If(intAddVerKbn = 0, pro_clsDb.fncGetUpdTime, drwAny("更新日付").ToString) _
                                                          )
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Appends INSERTs that copy the system master from the working connection pro_strDbConn into
    ''' the target database. It then appends that table's version row with save kind 0 and empty
    ''' condition and comment, so the version row follows the data rows.
    ''' </summary>
    Protected Sub subGetInsSqlSystemMst(ByVal prm_strDbConnTo As String _
                                      , ByRef prm_strSql() As String _
                                      , ByRef prm_intSqlIdx As Integer)

        Const clsProcName As String = "subGetInsSqlSystemMst"

        Try

            ' データ保存DBのシステムマスタのテーブルへインサート文を作成
            Me.fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_system, prm_strSql, prm_intSqlIdx, "", False, "")

            ' バージョン登録
            ' m_version
            Me.subGetInsSqlVerTbl(clsEnum.e_tblId.m_system, prm_strSql, prm_intSqlIdx)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ' DB保守（保存）メニュー
    Protected Function fncGetSeibunJoinSql(ByVal prm_where_shn As String _
                                         , ByVal prm_where_fuku As String) As String
        ' 成分結合
        Const clsProcName As String = "fncGetSeibunJoinSql"

        ' Returns an INNER JOIN clause that keeps only rows of an outer table aliased A whose
        ' component group and code are used by single foods matching prm_where_shn or by
        ' constituents of compound foods matching prm_where_fuku. Both parameters are inserted as
        ' written, so each must be a complete WHERE clause or empty.
        Dim strSql As String = ""

        ' 食品：単品、をWHERE句に指定
        ' 食品：複数品、をWHERE句に指定

        strSql = "INNER JOIN ("
        ' DISTINCT collapses pairs that both branches of the UNION ALL produced. Without it, the
        ' join would repeat rows of A.
        strSql += "    SELECT DISTINCT 食品成分群, 食品成分コード "
        strSql += "    FROM ("
        strSql += "        SELECT M_食品.食品成分群, M_食品.食品成分コード FROM M_食品 "
        strSql += "        " & prm_where_shn
        strSql += "        UNION ALL "
        ' Compound foods are resolved to their constituent foods through the three-part food key.
        ' The component pair then comes from the constituent.
        strSql += "        SELECT M_食品.食品成分群, M_食品.食品成分コード FROM M_複合食品 "
        strSql += "        INNER JOIN M_食品 "
        strSql += "           ON M_食品.食品群    =M_複合食品.構成食品群 "
        strSql += "          AND M_食品.食品コード=M_複合食品.構成食品コード "
        strSql += "          AND M_食品.食品枝番  =M_複合食品.構成食品枝番 "
        strSql += "        " & prm_where_fuku
        strSql += "    ) W "
        strSql += ") SH "
        ' The caller's query must alias its table as A, or this ON clause will not resolve.
        strSql += "ON  A.食品成分群 = SH.食品成分群  "
        strSql += "AND A.食品成分コード = SH.食品成分コード "

        Return strSql
    End Function

    ''' <summary>
    ''' Same structure as fncGetSeibunJoinSql, but the filter works on the three-part food key
    ''' (group, code, branch number) instead of the component pair.
    ''' </summary>
    Protected Function fncGetArlJoinSql(ByVal prm_where_shn As String _
                                      , ByVal prm_where_fuku As String) As String

        Const clsProcName As String = "fncGetArlJoinSql"

        Dim strSql As String = ""

        ' 食品：単品、をWHERE句に指定
        ' 食品：複数品、をWHERE句に指定

        strSql = "INNER JOIN ("
        ' DISTINCT keeps a food that is used both on its own and as a constituent from appearing
        ' twice and duplicating rows of A.
        strSql += "    SELECT DISTINCT 食品群, 食品コード, 食品枝番 "
        strSql += "    FROM ("
        strSql += "        SELECT M_食品.食品群, M_食品.食品コード, M_食品.食品枝番 FROM M_食品 "
        strSql += "        " & prm_where_shn
        strSql += "        UNION ALL "
        strSql += "        SELECT M_食品.食品群, M_食品.食品コード, M_食品.食品枝番 FROM M_複合食品 "
        strSql += "        INNER JOIN M_食品 "
        strSql += "           ON M_食品.食品群    =M_複合食品.構成食品群 "
        strSql += "          AND M_食品.食品コード=M_複合食品.構成食品コード "
        strSql += "          AND M_食品.食品枝番  =M_複合食品.構成食品枝番 "
        strSql += "        " & prm_where_fuku
        strSql += "    ) W "
        strSql += ") SH "
        ' All three key columns must match. Matching on group and code alone would also keep other
        ' branch numbers of the same food.
        strSql += "ON  A.食品群 = SH.食品群  "
        strSql += "AND A.食品コード = SH.食品コード "
        strSql += "AND A.食品枝番 = SH.食品枝番 "

        Return strSql
    End Function
End Class
