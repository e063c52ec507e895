Option Explicit On

''' <summary>
''' 機能:パスワード変更画面親画面クラス
''' </summary>
''' <remarks></remarks>
Public Class frmBasePassChange

    Inherits frmBaseOrg

    Protected pro_owner_form As Form

    'フォーム定数
    Private Const pri_strGmnNm As String = "パスワード設定"                                      'ヘッダータイトル
    ''' <summary>
    ''' Shown as a warning in either mode when a trimmed new-password entry is empty or the two new
    ''' entries differ after trimming.
    ''' </summary>
    Private Const pri_err_msg1 As String = "新しいパスワードが正しくありません。再入力してください。"
    ''' <summary>
    ''' Used only in login mode, when the trimmed current-password entry differs from the password
    ''' stored for pri_strLoginName.
    ''' </summary>
    Private Const pri_err_msg2 As String = "現在のパスワードが正しくありません。再入力してください。"
    ''' <summary>
    ''' Shown with an Information icon after the UPDATE in login mode completes without an
    ''' exception.
    ''' </summary>
    Private Const pri_err_msg3 As String = "パスワードを更新しました。"
    ''' <summary>
    ''' Form height for the g_master and g_user_kanri modes, where subSetGamen shows only the four
    ''' _User controls.
    ''' </summary>
    Private Const pri_master_form_height As Integer = 153
    ''' <summary>
    ''' Form height for g_login mode, which adds the current-password box and the arrow label, so it
    ''' is 60 pixels taller than the master height.
    ''' </summary>
    Private Const pri_login_form_height As Integer = 213

    'フォーム変数
    Private pri_strPassWordChar As String = "*"
    ''' <summary>
    ''' Set only by subSetGamen. It holds pro_srtPrmkey.user_nm in login mode and is empty
    ''' otherwise. It is the key for both the password lookup and the UPDATE's WHERE clause.
    ''' </summary>
    Private pri_strLoginName As String


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        pro_strGmnNm = Me.pri_strGmnNm

    End Sub

    ''' <summary>
    ''' オーバーライド イベントハンドラー登録実施
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrAddHandler()

        ' All four buttons share one handler, which dispatches on the sender's control name.
        ' Renaming a button therefore also requires changing the string literals in subBtnCkick.
        AddHandler btnOK.Click, AddressOf subBtnCkick
        AddHandler btnOK_User.Click, AddressOf subBtnCkick
        AddHandler btnCancel.Click, AddressOf subBtnCkick
        AddHandler btnCancel_User.Click, AddressOf subBtnCkick

    End Sub

    ''' <summary>
    ''' オーバーライド初期化処理実施
    ''' 処理概要 : 管理者・一般のパスワードを設定する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        ' Picks the layout from pro_srtPrmkey.gmn_prt_no. For example, g_login gives height 213,
        ' the login controls shown and the name taken from user_nm. A value outside the three
        ' cases keeps the defaults: height 0, login set hidden, _User set shown, name empty.
        Try
            Dim blnVisible As Boolean = False
            Dim intHeight As Integer = 0
            Dim strLoginName As String = String.Empty

            ' 起動区分判定
            Select Case pro_srtPrmkey.gmn_prt_no
                Case clsEnum.e_gmn_prt_no.g_login
                    intHeight = pri_login_form_height
                    blnVisible = True
                    strLoginName = pro_srtPrmkey.user_nm
                Case clsEnum.e_gmn_prt_no.g_master, clsEnum.e_gmn_prt_no.g_user_kanri
                    intHeight = pri_master_form_height
                    blnVisible = False
                    strLoginName = ""
            End Select
            subSetGamen(blnVisible, intHeight, strLoginName)

        Catch clsErr As clsShard.ThrowException
            '親画面に伝える
            clsErr.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            ' subAddKeiro is given this class and method name, and then the same exception object
            ' is rethrown to the caller.
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in clsShard.ThrowException, with the original as the
            ' inner exception, so callers see a single exception type.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#Region "画面制御関数"

    ''' <summary>
    ''' Unlike the other methods here, this top-level handler does not rethrow. Failures from saving
    ''' or closing are shown as error message boxes, and the form stays as it was.
    ''' </summary>
    Private Sub subBtnCkick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim clsCmn As New clsCommon

            '押下されたボタンのコントロール名を取得する
            Dim strCtrl As String

            ' The returned name is matched against literal control names below; any other name
            ' falls through with no action.
            strCtrl = clsCmn.fncGetSenderName(sender, clsEnum.e_type.btn)

            Select Case strCtrl
                Case "btnOK", "btnOK_User"
                    Call subcmdEntryClick()
                Case "btnCancel", "btnCancel_User"
                    Call subOvrFormCloseMain()
            End Select

        Catch clsErr As clsShard.ThrowException
            'メッセージ表示
            clsErr.subErrMsgDisp(clsErr.strClassName, clsErr.strMethodName, Me.pro_strGmnNm, clsErr.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            ' A wrapper exception is built only to reach subErrMsgDisp with this method's class
            ' and name.
            With New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
                .subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                               Reflection.MethodBase.GetCurrentMethod().Name, _
                               Me.pro_strGmnNm, _
                               ex.Message, _
                               MessageBoxIcon.Error, _
                               "なし")
            End With
        Finally
            ' Runs on success and on error, so the cursor always returns to the default.
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Switches between two mutually exclusive control sets. The login set is the current password,
    ''' arrow, new, confirm, btnOK and btnCancel; the _User set is new, confirm, OK and cancel. It
    ''' also stores the login name that subcmdEntryClick later needs.
    ''' </summary>
    Private Sub subSetGamen(ByVal prm_blnVisible As Boolean, _
                            ByVal prm_intHeight As Integer, _
                            ByVal prm_strLoginName As String)
        Try
            Me.Height = prm_intHeight
            uscPassword.Visible = prm_blnVisible
            lblYajirushi.Visible = prm_blnVisible
            uscNewPassWord.Visible = prm_blnVisible
            uscNewPassWordChk.Visible = prm_blnVisible
            btnOK.Visible = prm_blnVisible
            btnCancel.Visible = prm_blnVisible
            uscNewPassWord_User.Visible = Not prm_blnVisible
            uscNewPassWordChk_User.Visible = Not prm_blnVisible
            btnOK_User.Visible = Not prm_blnVisible
            btnCancel_User.Visible = Not prm_blnVisible
            Me.BackColor = Color.LavenderBlush
            ' Must be set before any OK click, because fncSysGetPassWord and subSetUserMaster both
            ' read this field.
            pri_strLoginName = prm_strLoginName

        Catch clsErr As clsShard.ThrowException
            '親画面に伝える
            clsErr.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


#End Region

#Region "Data制御関数"

    ''' <summary>
    ''' In login mode it checks the current password, validates the new pair, writes the database
    ''' and shows a confirmation. In other modes it only hands the new password to pro_srtPrmkey.
    ''' Every failure path warns, focuses the offending box and exits without setting changed.
    ''' </summary>
    Private Sub subcmdEntryClick()
        Try
            If pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.g_login Then
                ' Only the input is trimmed, not the stored value. If no row matches, the lookup
                ' returns an empty string, so any non-blank entry fails.
                If Trim(uscPassword.Prp_Text) <> fncSysGetPassWord(pri_strLoginName) Then
                    '現在のパスワードが正しくない旨メッセージをだす
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, _
                                            pri_strGmnNm, _
                                            pri_err_msg2, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Warning, _
                                            MessageBoxDefaultButton.Button1, _
                                            "", _
                                            False)
                    uscPassword.Focus()
                    Exit Sub
                End If
                ' And evaluates all three operands. For example, entries "pass" and "pass " both
                ' trim to "pass" and are accepted, and subSetUserMaster also saves the trimmed
                ' value.
                If Trim(uscNewPassWord.Prp_Text) <> "" And _
                    Trim(uscNewPassWordChk.Prp_Text) <> "" And _
                    Trim(uscNewPassWord.Prp_Text) = Trim(uscNewPassWordChk.Prp_Text) Then

                    'パスワード更新
                    Call subSetUserMaster()
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, _
                                            pri_strGmnNm, _
                                            pri_err_msg3, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Information, _
                                            MessageBoxDefaultButton.Button1, _
                                            "", _
                                            False)
                Else
                    '新パスワードが正しくない旨メッセージをだす
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, _
                                            pri_strGmnNm, _
                                            pri_err_msg1, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Warning, _
                                            MessageBoxDefaultButton.Button1, _
                                            "", _
                                            False)
                    uscNewPassWord.Focus()
                    Exit Sub
                End If
            Else
                If Trim(uscNewPassWord_User.Prp_Text) <> "" And _
                    Trim(uscNewPassWordChk_User.Prp_Text) <> "" And _
                    Trim(uscNewPassWord_User.Prp_Text) = Trim(uscNewPassWordChk_User.Prp_Text) Then

                    ' subSetPrmKey is called twice, first with Nothing and then with the trimmed
                    ' new password; no database write happens in this mode.
                    pro_srtPrmkey.subSetPrmKey(Nothing)
                    pro_srtPrmkey.subSetPrmKey(Trim(uscNewPassWord_User.Prp_Text))

                Else
                    '新パスワードが正しくない旨メッセージをだす
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.any, _
                                            pri_strGmnNm, _
                                            pri_err_msg1, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Warning, _
                                            MessageBoxDefaultButton.Button1, _
                                            "", _
                                            False)
                    uscNewPassWord_User.Focus()
                    Exit Sub
                End If
            End If
            ' This line is reached only after a successful path in either mode. The cancel buttons
            ' close the form without setting changed, so the flag distinguishes an accepted change
            ' from a cancel.
            pro_srtPrmkey.changed = True
            subOvrFormCloseMain()

        Catch ex As clsShard.ThrowException
            ' The exception is rethrown to subBtnCkick, which displays it.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exExp As Exception
            Throw New clsShard.ThrowException(exExp.Message, exExp, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' パスワード取得
    ''' </summary>
    ''' <param name="prm_strLoginNm">ログイン名</param>
    ''' <remarks>
    ''' </remarks>
    ''' <returns>パスワード</returns>
    Private Function fncSysGetPassWord(ByVal prm_strLoginNm As String) As String

        ' Holds the looked-up password despite its name. It starts empty, so an unknown login name
        ' yields an empty string.
        Dim strBackUpDir As String = String.Empty
        Try
            Dim clsMain As New clsDbMain

            '描画データを取得
            Dim strSelect As String = "M_ユーザー.ユーザー名 = '" + Replace(prm_strLoginNm, "'", "''") + "'"

            Using dtbGetData As DataTable = clsMain.fncGetTblData(clsEnum.e_data_kind.m_user, "", strSelect, "", "", "", clsEnum.e_db_kind.local)

                ' If several rows match, the last row's value wins; with zero rows the loop does
                ' nothing.
                For i As Integer = 0 To dtbGetData.Rows.Count - 1
                    With dtbGetData.Rows(i)
                        strBackUpDir = CStr(.Item("パスワード"))
                    End With
                Next

            End Using

        Catch clsErr As clsShard.ThrowException
            '親画面に伝える
            clsErr.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return strBackUpDir

    End Function

    Private Sub subSetUserMaster()
        Try
            Dim clsMain As New clsDbMain
            Dim strExecSql As String()
            strExecSql = Nothing
            ReDim strExecSql(0)
            ' The new password is trimmed to match the trimmed comparison made earlier. Both
            ' values have their single quotes doubled for the string literals.
            strExecSql(0) = String.Format("UPDATE M_ユーザー SET パスワード='{0}' WHERE ユーザー名='{1}'", _
                                          Replace(uscNewPassWord.Prp_Text.Trim, "'", "''"), Replace(pri_strLoginName, "'", "''"))
            ' Executes the one-element statement array against the local database kind.
            clsMain.fncDbExec(strExecSql, "", Nothing, 1, 10, clsEnum.e_db_kind.local)

        Catch clsErr As clsShard.ThrowException
            '親画面に伝える
            clsErr.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

#Region "overrideイベント"

    ''' <summary>
    ''' オーバーライド：TABキーで次のコントロールに移る
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrNextCtrl()
        ' If a UserControl is active, it first decides whether focus may leave it. Focus then
        ' steps forward through the tab order, skipping buttons, but stops on either OK button.
        Try
            Dim getCtrl As Boolean = True
            '1コントロールがユーザコントロールの場合
            If TypeOf Me.ActiveControl Is UserControl Then
                '判定用オブジェクト作成
                Dim cansel As Object = Me.ActiveControl
                '編集メソッドの呼び出し
                getCtrl = cansel.fncNextCtl()

            End If

            If getCtrl = True Then
                'カレントコントロールを保存
                Dim MovCtrl As Control
                MovCtrl = Me.ActiveControl

                Do Until getCtrl = False
                    ' Moves to the next tab-stop control, including nested controls, and wraps
                    ' from the last control back to the first.
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                    ' Focus is left on an OK button so confirmation is the next step. For example,
                    ' Tab from the confirm box stops on btnOK.
                    If Me.ActiveControl.Name = "btnOK" OrElse _
                       Me.ActiveControl.Name = "btnOK_User" Then
                        Exit Sub
                    End If

                    ' Any non-button control ends the loop, while cancel buttons are passed over.
                    ' For example, from btnOK focus skips btnCancel and wraps to the first input.
                    If TypeOf Me.ActiveControl Is Button = False Then
                        getCtrl = False
                    End If
                    MovCtrl = Me.ActiveControl

                    If getCtrl = True Then
                        Continue Do
                    End If

                Loop

            End If

        Catch clsErr As clsShard.ThrowException
            '親画面に伝える
            clsErr.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

End Class
