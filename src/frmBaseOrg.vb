''' <summary>
''' Base form for the program's screens: it runs a fixed load sequence, routes keyboard input and
''' offers overridable hooks for initialisation, key handling, focus movement and closing. A caller
''' opens a screen through subShowForm, which stores the parameter key in pro_srtPrmkey before Load
''' runs. Load then calls the init hooks in order, shows the form, clears pro_blnExecFlg and resets
''' the key's selection state. Key events reach subOvrKeyDown and subOvrKeyPress only while
''' pro_blnExecFlg is False, so input is ignored during loading. Overridable methods add their class
''' and method to the exception's route and rethrow, and the event handlers show the error to the
''' user.
''' </summary>
Public Class frmBaseOrg
    ''' <summary>実行中フラグ</summary>
    ''' <value>True or False</value>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Protected pro_blnExecFlg As Boolean = True
    ''' <summary>プレスされたかどうかを格納するフラグ：初期化あり</summary>
    ''' <value>True or False</value>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Protected pro_blnPressFlg As Boolean = False
    ''' <summary>
    ''' 画面名称
    ''' </summary>
    ''' <value>strings</value>
    ''' <returns>strings</returns>
    ''' <remarks></remarks>
    Protected pro_strGmnNm As String = ""
    ''' <summary>
    ''' オーナー非表示モード
    ''' </summary>
    ''' <remarks></remarks>
    Protected pro_owner_hide As Boolean = True
    ''' <summary>
    ''' バッチモード
    ''' </summary>
    ''' <remarks>バッチモードとは、画面が表示されていても入力を受け付けない処理をする場合に使用するモードで、このモードを使用するためには、subShowForm関数で画面を表示しなければならない</remarks>
    Protected pro_batch_mode As Boolean = False

    ''' <summary>
    ''' 受渡パラメータ
    ''' </summary>
    ''' <remarks></remarks>
    Protected pro_srtPrmkey As clsShard.srtPrmKey

    ''' <summary>初期処理</summary>
    ''' <remarks>このイベントで処理系の初期処理を全てやる様にサブルーチンやファンクションを色々設定していく</remarks>
    Private Sub frmBaseOrg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Everything here relies on pro_srtPrmkey having been filled by subShowForm before Load
        ' fires; LoadErrFlg is cleared first so that, after a dialog, the caller sees True only
        ' when this Load failed.
        Try
            'エラーフラグを倒す
            pro_srtPrmkey.LoadErrFlg = False
            'カーソルをロード中にする
            Me.Cursor = Cursors.WaitCursor
            '画面を一旦非表示
            Me.Visible = False
            'キーのバックカラーが0でなければ背景色設定
            If pro_srtPrmkey.back_color.Name <> "0" Then
                ' A default (empty) Color reports its Name as "0", so a key passed without a
                ' colour leaves the designer's background in place.
                Me.BackColor = pro_srtPrmkey.back_color
            End If

            ' When the domain's friendly name is "DefaultDomain", the icon, the button image,
            ' every init hook and the title step are skipped, and only the visibility, focus line
            ' and flag updates below run.
            If AppDomain.CurrentDomain.FriendlyName <> "DefaultDomain" Then
                'デフォルトアプリケーションでない場合

                'アイコン設定
                Select Case pro_srtPrmkey.asm_name
                    ' The key's asm_name chooses the window icon: "AddOnCal8" gets the add-on icon
                    ' and any other value falls to Case Else.
                    Case "AddOnCal8" '追加処理の場合

                        Me.Icon = My.Resources.Calmake8Add
                    Case Else

                        Me.Icon = My.Resources.Calmake8
                End Select


                'ボタンにイメージをセット
                Dim common As New clsCommon
                ' The hooks below run in a fixed order (main, before, location, package, after,
                ' then handler wiring); an exception from any of them skips the rest and leaves
                ' pro_blnExecFlg True, which makes the Finally block close the form.
                Call common.subSetIconBtn(Me.btnEnd, My.Resources._end, 3)

                '初期化
                Call Me.subOvrInitFirstMain() '初期処理実行用メイン

                '初期化
                Call Me.subOvrInitBefore() '初期処理実行前

                '初期設定
                Call Me.subOvrInitLocation() '初期処理座標設定

                '初期設定
                Call Me.subOvrInitPkg() '初期処理パッケージ実行

                '初期化
                Call Me.subOvrInitAfter() '初期処理終了後

                'イベントハンドラ追加
                Call Me.subOvrAddHandler() '各伝票画面最後

                'タイトルバー設定
                If Me.Text.Length = 0 Then
                    ' The default title is built only when Text is still empty after the hooks, so
                    ' a designer caption or a call to subGmnNmSet wins. With an empty pro_strGmnNm
                    ' the title is just the system name; otherwise it is the system name, " - ",
                    ' then the screen name.
                    Me.Text = clsShard.pub_SysNm & If(Me.pro_strGmnNm.Length > 0, " - ", "") & Me.pro_strGmnNm
                End If
            End If

            'フォーカスラインを表示
            If pro_batch_mode = False Then Me.Visible = True
            ' In batch mode the form stays hidden, yet the focus line step still runs.
            Call Me.subOvrDispFocusLine()

            '実行中解除
            pro_blnExecFlg = False

            'バッチモードでない場合
            If pro_batch_mode = False Then
                ' Reaching this point means loading succeeded, and clearing pro_blnExecFlg just
                ' above is what lets key events through and keeps the Finally block from closing
                ' the form. Outside batch mode the key is reset to a new, unsaved, empty state, so
                ' values the caller put in selected, saved or prm_ary_key do not survive Load;
                ' batch mode leaves them as passed.
                pro_srtPrmkey.selected = False '新規へ遷移
                pro_srtPrmkey.saved = False '無保存へ遷移
                pro_srtPrmkey.prm_ary_key = Nothing '全消し
            End If
        Catch comEx As clsShard.ThrowException
            ' LoadErrFlg is set in both handlers so a caller of subShowForm can tell a failed load
            ' from a normal close.
            pro_srtPrmkey.LoadErrFlg = True

            '例外タイプにより、処理を分ける
            Dim strExType As String = comEx.GetBaseException.GetType.ToString

            'ユーザー定義例外ならば
            If strExType = "ComCalLib.UserException" Then
                Dim objUserEx As UserException = DirectCast(comEx.GetBaseException, UserException)

                'メッセージ表示
                Dim msgIcon As MessageBoxIcon = objUserEx.fncGetIcon
                Dim code As Integer = objUserEx.fncGetCode

            Else
                ' For any other wrapped exception, the class, method and remark carried by the
                ' exception are shown with the hand icon.
                comEx.subErrMsgDisp(comEx.strClassName, comEx.strMethodName, Me.Text, comEx.Message, MessageBoxIcon.Hand, comEx.strBiko)
            End If

        Catch ex As Exception
            ' An exception that is not already wrapped is wrapped here with this method's name and
            ' shown directly, because Load is the top of the call chain.
            pro_srtPrmkey.LoadErrFlg = True
            'その他の例外ならば
            Dim comEx As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

            '通常のメッセージ表示
            comEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
            ' The cursor is restored and a full collection is forced whether loading succeeded or
            ' not.
            Me.Cursor = Cursors.Default
            GC.Collect()

            'オーナーフォームを最小化する(関数で画面表示時)/実行中等の場合
            If Me.pro_blnExecFlg Or Me.pro_batch_mode Then
                ' The form closes itself when loading did not finish (pro_blnExecFlg still True)
                ' or in batch mode; in batch mode it is closed as soon as Load ends, so any batch
                ' work has to happen inside the init hooks.
                Call subOvrFormClose() 'マクロで閉じる
            Else
                'オーナーフォーム設定有り(関数で画面表示時)
                If IsNothing(Me.Owner) = False Then
                    ' The owner is hidden only when Load succeeded and a form was passed as owner;
                    ' this class has no code that shows the owner again.
                    If Me.pro_owner_hide Then
                        'オーナーフォームを非表示
                        Me.Owner.Hide()
                    End If
                End If
            End If
        End Try
    End Sub

#Region "前面に表示"
    ''' <summary>
    ''' Activating the current process by its id brings this application's window to the foreground
    ''' when the form first appears.
    ''' </summary>
    Private Sub frmMenuMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            'メソッドの処理
            Dim myProc As System.Diagnostics.Process
            ' Visual Basic では、myProc = Process.GetCurrentProcess() と記述できます。
            ' C# では、myProc = Process.GetCurrentProcess(); と記述できます。
            myProc = System.Diagnostics.Process.GetCurrentProcess()

            ' アクティブ化します。
            AppActivate(myProc.Id)

        Catch comEx As clsShard.ThrowException
            ' Event handlers are the end of the rethrow chain: wrapped exceptions are shown with
            ' the class and method they carry, and raw ones are wrapped with this handler's name
            ' and then shown.
            comEx.subErrMsgDisp(comEx.strClassName, comEx.strMethodName, Me.Text, comEx.Message, MessageBoxIcon.Hand, "なし")
        Catch ex As Exception
            Dim comEx As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

            '通常のメッセージ表示
            comEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
        End Try

    End Sub
#End Region

#Region "終了ボタンイベントハンドラ"
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click

        ' Closing goes through subOvrFormCloseMain so that an override of subOvrFormCloseBefore
        ' runs, and can stop the close by throwing, before Close.
        Try
            'Mainでフォームを閉じる
            Call Me.subOvrFormCloseMain()

        Catch comEx As clsShard.ThrowException
            comEx.subErrMsgDisp(comEx.strClassName, comEx.strMethodName, Me.Text, comEx.Message, MessageBoxIcon.Hand, "なし")
        Catch ex As Exception
            Dim comEx As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

            '通常のメッセージ表示
            comEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
        End Try

    End Sub

#End Region

#Region "KeyDown(キーが押された時)フォーム全体に対して反応するキー項目"

    Private Sub BaseForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try
            ' KeyCode excludes modifiers, so this matches Ctrl+Enter even with other modifiers
            ' held; the key press is suppressed and subOvrKeyDown never sees it.
            If e.Control And e.KeyCode = Keys.Enter Then
                'この２つ無いとキャビアーン入っているからコントロール＋エンターが効く事が分かった
                e.SuppressKeyPress = True
                Exit Sub
            End If

            '実行中フラグが倒れていれば
            If Me.pro_blnExecFlg = False Then
                ' While pro_blnExecFlg is True, keys are ignored rather than queued.
                Call Me.subOvrKeyDown(e)
            End If

        Catch comEx As clsShard.ThrowException
            comEx.subErrMsgDisp(comEx.strClassName, comEx.strMethodName, Me.Text, comEx.Message, MessageBoxIcon.Hand, "なし")
        Catch ex As Exception
            Dim comEx As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

            '通常のメッセージ表示
            comEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")
        End Try
    End Sub

#End Region

#Region "Keypress(キーが押された時)フォーム全体に対して反応するキー項目"

    Private Sub frmBaseOrg_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPress is gated by the same flag as KeyDown.
        Try
            '実行中フラグが倒れていれば
            If Me.pro_blnExecFlg = False Then
                'キー項目
                Call subOvrKeyPress(e)
            End If

        Catch comEx As clsShard.ThrowException
            comEx.subErrMsgDisp(comEx.strClassName, comEx.strMethodName, Me.Text, comEx.Message, MessageBoxIcon.Hand, "なし")
        Catch ex As Exception
            Dim comEx As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

            '通常のメッセージ表示
            comEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")
        End Try
    End Sub

#End Region

#Region "画面終了時"

    ''' <summary>
    ''' Unlike the other handlers this one has no Try, so an exception thrown by an override of
    ''' subOvrDisposed leaves the handler as is.
    ''' </summary>
    Private Sub frmBaseOrg_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        '終了時処理
        Call Me.subOvrDisposed()

        GC.Collect()

    End Sub

#End Region

#Region "パブリック関数群も定義"

    ''' <summary>
    ''' フォームの表示処理関数
    ''' </summary>
    ''' <param name="Owner">オーナーフォーム指定</param>
    ''' <param name="prm_key">パラメータキー素</param>
    ''' <param name="prm_dialog">デフォルト画面がダイアログかどうかのフラグ(省略可)</param>
    ''' <param name="prm_owner_hide">オーナーフォームを隠すかどうか(省略可)</param>
    ''' <remarks></remarks>
    Public Overloads Sub subShowForm(ByVal Owner As System.Windows.Forms.IWin32Window, ByRef prm_key As clsShard.srtPrmKey, Optional ByVal prm_dialog As Boolean = True, Optional ByVal prm_owner_hide As Boolean = True)
        Try
            ' The key and the owner-hide choice must be stored before ShowDialog or Show, because
            ' both raise Load, which reads them.
            Me.pro_srtPrmkey = prm_key
            Me.pro_owner_hide = prm_owner_hide

            If prm_dialog Then
                Me.ShowDialog(Owner)
                ' ShowDialog blocks until the form closes, so this writes the form's final key,
                ' including LoadErrFlg and Load's resets, back into the caller's variable; in the
                ' modeless branch Show returns at once and no write-back is done.
                prm_key = Me.pro_srtPrmkey
            Else
                Me.Show(Owner)
            End If

        Catch comEx As clsShard.ThrowException
            ' Public and overridable methods add their class and method to the exception's route
            ' and rethrow, while any other exception is wrapped with this method's name; display
            ' happens only in the event handlers.
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region

#Region "仮想関数群も定義"


    ''' <summary>
    ''' 各フォームで閉じる時の処理(メイン)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrFormCloseMain()
        Try
            ' Before runs first; if it throws, Close is not reached and the form stays open.
            Call Me.subOvrFormCloseBefore() '閉じる前の処理
            Call Me.subOvrFormClose() '閉じる処理
        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 各フォームで閉じる時の処理(閉じる前)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrFormCloseBefore()
        ' Empty in the base class; an override can run its own steps before the form closes.
        Try

        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 各フォームで閉じる時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrFormClose()
        Try
            ' Load's Finally block calls this directly, so closing after a failed or batch load
            ' skips subOvrFormCloseBefore.
            Me.Close()
        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 終了時処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrDisposed()
        ' Empty here; it is called from the Disposed handler.
        Try

        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 初期処理(メイン)
    ''' </summary>
    ''' <remarks>全体をここに纏める</remarks>
    Protected Overridable Sub subOvrInitFirstMain()

    End Sub


    ''' <summary>
    ''' 初期処理(前)
    ''' </summary>
    ''' <remarks>主に初期化処理</remarks>
    Protected Overridable Sub subOvrInitBefore()

    End Sub

    ''' <summary>
    ''' 初期処理(座標)
    ''' </summary>
    ''' <remarks>主に座標設定処理</remarks>
    Protected Overridable Sub subOvrInitLocation()
        Try
            '座標設定
            Dim sysScreenSize As New Size(SystemInformation.PrimaryMonitorSize.Width, SystemInformation.WorkingArea.Height)
            ' Horizontal centring uses the full primary monitor width and vertical centring the
            ' working area height. For example, a 1920-wide monitor, a 1040-high working area and
            ' an 801x600 form give X = CInt(559.5) = 560, because CInt rounds halves to even, and
            ' Y = 220; a form larger than the screen gets a negative coordinate.
            Me.Location = New Point(CInt((sysScreenSize.Width - Me.Width) / 2), CInt((sysScreenSize.Height - Me.Height) / 2))

        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 初期処理(パッケージ)
    ''' </summary>
    ''' <remarks>パッケージ処理</remarks>
    Protected Overridable Sub subOvrInitPkg()

    End Sub

    ''' <summary>
    ''' 初期処理(後)
    ''' </summary>
    ''' <remarks>色々な後処理</remarks>
    Protected Overridable Sub subOvrInitAfter()

    End Sub

    ''' <summary>
    ''' 画面名称の設定
    ''' </summary>
    ''' <param name="strGmnNm">画面名称をセット</param>
    ''' <param name="blnDispSystemNm">システム名称を表示するかどうかのフラグ</param>
    ''' <remarks></remarks>
    Protected Sub subGmnNmSet(ByVal strGmnNm As String, Optional ByVal blnDispSystemNm As Boolean = True)
        ' Calling this from an init hook sets Text, which stops Load from building its default
        ' title, since that only happens while Text is empty.
        Me.Text = If(blnDispSystemNm, clsShard.pub_SysNm & " - ", "") & strGmnNm
    End Sub

    ''' <summary>
    ''' イベントハンドラ
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrAddHandler()

    End Sub

    ''' <summary>
    ''' 一覧選択用エディットモードOFF
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrListEditModeOff()
        ' Empty here; subOvrKeyDown calls it before closing on Ctrl+Q.
        Try

        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' キーダウン
    ''' </summary>
    ''' <remarks>Enter,Ctrl+Q</remarks>
    Protected Overridable Sub subOvrKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try

            ' Enter moves focus unless the active control uses the key itself: a multiline
            ' TextBox, a RichTextBox or one of the three list controls keeps Enter.
            If e.KeyCode = Keys.Enter Then
                Dim check As Boolean = False

                'Nothingならば処理を抜ける
                If IsNothing(Me.ActiveControl) Then Exit Sub

                '0)スタンダード　TextBoxの時
                If TypeOf Me.ActiveControl Is TextBox Then
                    ' Only a multiline TextBox keeps Enter; a single-line one falls through to
                    ' focus movement.
                    If CType(Me.ActiveControl, TextBox).Multiline = True Then
                        check = True
                    End If

                ElseIf TypeOf Me.ActiveControl Is RichTextBox Then
                    '1)スタンダード RichTextBoxの時

                    check = True
                ElseIf TypeOf Me.ActiveControl Is uscComList Then
                    'ユーザーコントロール：uscComListの時
                    check = True
                ElseIf TypeOf Me.ActiveControl Is uscEiyokaList Then
                    '広域名リストコントロール
                    check = True
                ElseIf TypeOf Me.ActiveControl Is uscAllergyList Then
                    'アレルギー品リストコントロール
                    check = True
                End If

                If check = False Then
                    ' subOvrNextCtrl is overridable, so a screen can change where Enter leads.
                    Call Me.subOvrNextCtrl()
                End If

            ElseIf e.Control AndAlso e.KeyCode = Keys.Q Then
                ' pro_blnPressFlg is True only while the Ctrl+Q close runs, so overrides of
                ' subOvrListEditModeOff or the close hooks can tell that the close came from the
                ' keyboard.
                Me.pro_blnPressFlg = True

                '入力項目一覧のエディットモートを抜ける
                Call Me.subOvrListEditModeOff()

                'フォームを閉じる
                Call Me.subOvrFormCloseMain()
            End If

        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' This also runs for plain Enter and on the early Exit Sub, so the flag is False after
            ' every call, even when closing throws.
            Me.pro_blnPressFlg = False
        End Try
    End Sub

    ''' <summary>
    ''' キープレス
    ''' </summary>
    ''' <remarks>Enter,Esc</remarks>
    Protected Overridable Sub subOvrKeyPress(ByVal e As KeyPressEventArgs)
        Try
            'マルチラインテキスト ならば抜ける
            If TypeOf Me.ActiveControl Is TextBox Then
                ' Every multiline TextBox (txtLengthTxt included) keeps Enter, as in subOvrKeyDown.
                If CType(Me.ActiveControl, TextBox).Multiline Then
                    ' Returning early leaves the character unhandled, so the multiline box
                    ' receives its new line.
                    Exit Sub
                End If
            End If

            If e.KeyChar = ChrW(Keys.Enter) OrElse _
               e.KeyChar = ChrW(Keys.Escape) Then
                ' In every other control, Enter and Escape characters are marked handled, which
                ' stops the control from processing them further as typed characters.
                e.Handled = True
            End If
        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 次の項目への遷移
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrNextCtrl()
        Try
            Dim ec As Boolean = True

            'ユーザーコントロールの時
            If TypeOf Me.ActiveControl Is UserControl Then
                ' A user control gets the first chance: fncNextCtl is called late-bound on it, so
                ' it fails at run time if the control lacks that member, and a False result means
                ' no further focus movement happens here.
                Dim objEnter As Object = Me.ActiveControl

                'ユーザーコントロールの次コントロール返し関数を実行
                ec = CType(objEnter.fncNextCtl(), Boolean)
            End If

            'フラグが立っているならば
            If ec Then
                ' ctrlStart remembers where the search began and ctrl the previous stop, so the
                ' loop ends on wrap-around or when SelectNextControl cannot move.
                Dim ctrl As Control = Me.ActiveControl
                Dim ctrlStart As Control = ctrl

                'フラグが倒れるまでループ
                Do While ec
                    '次の項目へ
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                    ' Buttons and uscEiyokaSel controls are skipped. For example, with tab order
                    ' text box A, Button B, text box C and focus on A, the first pass lands on B
                    ' and continues, and the second lands on C and stops there.
                    If TypeOf Me.ActiveControl Is Button = False AndAlso _
                       TypeOf Me.ActiveControl Is uscEiyokaSel = False Then
                        'ボタンでも、ユーザーコントロールでもないならば
                        ec = False
                    ElseIf Me.ActiveControl Is ctrlStart OrElse Me.ActiveControl Is ctrl Then
                        '一周した、または移動できない場合
                        ec = False
                    End If

                    ctrl = Me.ActiveControl
                Loop
            End If

        Catch comEx As clsShard.ThrowException
            comEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' フォーカスラインを表示
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrDispFocusLine()
        'ActiveControl はターゲットのコントロールの事でFocusを行う度に変更される
        Me.ActiveControl = btnEnd
        '^ActiveControl にTabを送る事で表面上は特に問題なく設定された訳である
        SendKeys.Send("{TAB}")
        ' The Tab queued by SendKeys is processed later and moves focus from btnEnd to the next
        ' control in tab order; Refresh repaints the form now.
        Me.Refresh()
    End Sub

#End Region

#Region "Keyイベント処理 Alt + F4 を無効化"
    ''' <summary>
    ''' Alt+F4 is swallowed by returning True before the base key processing, so that key
    ''' combination never closes the window; every other key goes to the base implementation.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = (Keys.Alt Or Keys.F4) Then
            Return True
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
#End Region

    ''' <summary>デザイナーが設定した自動スケールの基準（文字の大きさ）</summary>
    Private pri_szfAutoScale As System.Drawing.SizeF
    ''' <summary>
    ''' 自動スケールの基準。Mono は継承の段ごとのデザイナーがこれを設定し直すたびに、前の段で拡大済みの
    ''' コントロールまで拡大し直す（段が深い画面ほど下にずれる）。ここで受け取り、読込時に一度だけ拡大する。
    ''' </summary>
    Public Shadows Property AutoScaleDimensions As System.Drawing.SizeF
        Get
            Return pri_szfAutoScale
        End Get
        Set(ByVal value As System.Drawing.SizeF)
            ' The designer's value is only stored here and not passed to Form, so no scaling
            ' happens when each inheritance level's designer sets it; code that holds the form as
            ' a plain Form still reaches the base property.
            pri_szfAutoScale = value
        End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The stored value is handed to the base property once, just before the base OnLoad raises
        ' Load, so the base scaling logic sees a single value before frmBaseOrg_Load and the init
        ' hooks run.
        MyBase.AutoScaleDimensions = pri_szfAutoScale
        MyBase.OnLoad(e)
    End Sub

End Class
