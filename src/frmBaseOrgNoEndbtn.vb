''' <summary>
''' A base Windows Forms screen that derived screens extend by overriding its hook methods.
''' subShowForm stores the parameter struct and shows the form modally or modelessly. Load then runs
''' the init hooks in a fixed order (first-main, before, location, package, after, add-handler) and
''' fills in the caption. pro_blnExecFlg stays True until Load ends without an exception, and the
''' key handlers only reach the overridable handlers once it is False. If it is still True, or batch
''' mode is set, Load's Finally closes the form. Hook errors are wrapped in ThrowException with
''' their class and method, and the event handlers show them in a message box.
''' </summary>
Public Class frmBaseOrgNoEndbtn
#Region "クラス内変数定義と変数プロパティ"
    '実行中フラグ
    Protected pro_blnExecFlg As Boolean = True
    'ボタン連続クリック時の2重実行防止
    Protected pro_blnPressFlg As Boolean = False
    'ガイダンス名称格納
    Protected pro_strGmnNm As String = ""
    '呼び元親をHideにするか
    Protected pro_owner_hide As Boolean = True
    'バッチモードですか？
    Protected pro_batch_mode As Boolean = False

    ''' <summary>
    ''' Set by subShowForm before the form is shown, and read by Load for back_color and asm_name.
    ''' After a modal ShowDialog returns it is assigned back to the caller's ByRef argument, so
    ''' derived screens return results through selected, saved and prm_ary_key.
    ''' </summary>
    Protected pro_srtPrmkey As clsShard.srtPrmKey
#End Region


#Region "基本イベント定義"
    ''' <summary>
    ''' Builds the screen while it is hidden, then either shows it or closes it from Finally,
    ''' depending on pro_blnExecFlg and pro_batch_mode.
    ''' </summary>
    Private Sub frmBaseOrg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor

            ' The form stays hidden while the hooks lay out and position controls, and only
            ' appears at the Visible = True step below, unless batch mode is on.
            Me.Visible = False

            ' A back_color whose Name is "0" leaves the designer colour unchanged.
            If pro_srtPrmkey.back_color.Name <> "0" Then Me.BackColor = pro_srtPrmkey.back_color

            ' The icon, the hooks and the default caption only run when the app domain's friendly
            ' name is not "DefaultDomain". Otherwise the form still becomes visible and the flag
            ' is still cleared.
            If System.AppDomain.CurrentDomain.FriendlyName <> "DefaultDomain" Then '起動クラス名称を取得 
                ' An asm_name of "AddOnCal8" selects one icon resource, and every other value
                ' selects the other.
                Select Case pro_srtPrmkey.asm_name
                    Case "AddOnCal8"

                        Me.Icon = My.Resources.Calmake8Add
                    Case Else

                        Me.Icon = My.Resources.Calmake8
                End Select


                'アプリケーションオブジェクトの設定
                subOvrInitFirstMain()

                'フォームの初期化前処理実行
                subOvrInitBefore()

                '初期位置の設定
                subOvrInitLocation()

                'フォームの初期化実行（オーバーライドすることで、コンポーネントの初期設定して下さい）
                subOvrInitPkg()

                'フォームの初期化後処理実行
                subOvrInitAfter()

                'イベントの定義（オーバーライドすることで、コンポーネントとのイベント定義を行えます）
                subOvrAddHandler()

                ' Only fills the caption when the hooks left it empty. For example, a system name
                ' "Sys" with pro_strGmnNm "Menu" gives "Sys - Menu", and with an empty
                ' pro_strGmnNm it gives "Sys".
                If Me.Text.Length = 0 Then Me.Text = pub_SysNm & If(pro_strGmnNm.Length > 0, " - ", "") & pro_strGmnNm
            End If

            If pro_batch_mode = False Then Me.Visible = True
            ' Cleared last, so an exception anywhere above leaves it True and Finally closes the
            ' form. Until this point the key handlers ignore input.
            pro_blnExecFlg = False
            ' Resets the result fields every time the form loads, so a derived screen must set
            ' them after Load for the caller to see them.
            pro_srtPrmkey.selected = False
            pro_srtPrmkey.saved = False
            pro_srtPrmkey.prm_ary_key = Nothing
        Catch exth As ThrowException
            Dim strErrType As String = exth.GetBaseException.GetType.ToString()
            If strErrType = "ComCalLib.UserException" Then
                Dim ue As UserException = CType(exth.GetBaseException, UserException)
                Dim msgIcon As MessageBoxIcon = ue.fncGetIcon()
                Dim msgCode As Integer = ue.fncGetCode()
                '個別処理が必要な場合記載

            Else
                exth.subErrMsgDisp(exth.strClassName, exth.strMethodName, Me.Text, exth.Message, MessageBoxIcon.Error, exth.strBiko)
            End If
        Catch ex As Exception
            Dim exth As New ThrowException(ex.Message, ex,
               Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
               Reflection.MethodBase.GetCurrentMethod().Name, "")
            exth.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                   Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
            ' Either a failed load (flag still True) or batch mode closes and disposes through
            ' subOvrFormClose directly, skipping subOvrFormCloseBefore. A successful interactive
            ' load instead hides the owner, when there is one and pro_owner_hide is True.
            If (pro_blnExecFlg Or pro_batch_mode = True) Then
                subOvrFormClose()
            ElseIf IsNothing(Me.Owner) = False AndAlso pro_owner_hide = True Then
                Me.Owner.Hide()
            End If

        End Try
    End Sub

    Private Sub frmMenuMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            Dim proc As Process = Process.GetCurrentProcess()
            ' Activates the window of the current process by its process id, so the new screen
            ' comes to the foreground.
            AppActivate(proc.Id)
        Catch exth As ThrowException
            exth.subErrMsgDisp(exth.strClassName, exth.strMethodName, Me.Text, exth.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim exth As New ThrowException(ex.Message, ex,
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                Reflection.MethodBase.GetCurrentMethod().Name, "")
            exth.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally

        End Try
    End Sub

    Private Sub BaseForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Ctrl+Enter is suppressed and never reaches subOvrKeyDown. Any other key is passed on
            ' only after Load has finished.
            If e.Control And e.KeyCode = Keys.Return Then
                e.SuppressKeyPress = True
            ElseIf pro_blnExecFlg = False Then
                subOvrKeyDown(e)
            End If
        Catch exth As ThrowException
            exth.subErrMsgDisp(exth.strClassName, exth.strMethodName, Me.Text, exth.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim exth As New ThrowException(ex.Message, ex,
                    Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                    Reflection.MethodBase.GetCurrentMethod().Name, "")
            exth.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                    Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    Private Sub frmBaseOrg_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            ' Same gate as KeyDown: key presses are ignored while pro_blnExecFlg is still True.
            If pro_blnExecFlg = False Then
                subOvrKeyPress(e)
            End If
        Catch exth As ThrowException
            exth.subErrMsgDisp(exth.strClassName, exth.strMethodName, Me.Text, exth.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim exth As New ThrowException(ex.Message, ex,
                 Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                 Reflection.MethodBase.GetCurrentMethod().Name, "")
            exth.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                 Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        End Try
    End Sub

    Private Sub frmBaseOrg_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Runs the derived screen's disposal hook, then forces a garbage collection. Both run
        ' whenever Dispose is called, including from subOvrFormClose.
        Call subOvrDisposed()
        GC.Collect()
    End Sub
#End Region

#Region "起動"
    ''' <summary>
    ''' With prm_dialog True this blocks until the form closes, then writes the updated struct back
    ''' into prm_key. In modeless mode it returns at once and prm_key is not updated. pro_owner_hide
    ''' decides whether Load hides the owner.
    ''' </summary>
    Public Sub subShowForm(ByVal Owner As IWin32Window, ByRef prm_key As clsShard.srtPrmKey,
                           Optional ByVal prm_dialog As Boolean = True, Optional ByVal prm_owner_hide As Boolean = True)
        Try
            ' Must be assigned before Show or ShowDialog, because Load reads it.
            pro_srtPrmkey = prm_key
            pro_owner_hide = prm_owner_hide
            If prm_dialog = True Then
                Me.ShowDialog(Owner)
                prm_key = pro_srtPrmkey
            Else
                Me.Show(Owner)
            End If
        Catch exth As ThrowException
            ' subAddKeiro adds this class and method to the exception's route before rethrowing.
            ' Any other exception is wrapped in a new ThrowException, and the same pattern repeats
            ' in each hook below.
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "Close処理"
    ''' <summary>
    ''' The close sequence used by Ctrl+Q: the before-close hook, then the close itself. An override
    ''' can cancel or extend either step.
    ''' </summary>
    Protected Overridable Sub subOvrFormCloseMain()
        Try
            Call subOvrFormCloseBefore()
            Call subOvrFormClose()
        Catch exth As ThrowException
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Empty hook that derived screens can override, for example to save or check state before
    ''' closing.
    ''' </summary>
    Protected Overridable Sub subOvrFormCloseBefore()
        Try

        Catch exth As ThrowException
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Protected Overridable Sub subOvrFormClose()
        Try
            ' Close is followed by Dispose, which raises Disposed and so runs subOvrDisposed and
            ' GC.Collect.
            Me.Close()
            Me.Dispose()
        Catch exth As ThrowException
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "dispose処理"
    ''' <summary>
    ''' Empty hook called from the Disposed handler. That handler has no Try around this call, so
    ''' anything thrown here leaves the Disposed event.
    ''' </summary>
    Protected Overridable Sub subOvrDisposed()
        Try

        Catch exth As ThrowException
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "初期化追加"
    ''' <summary>
    ''' Empty hooks that Load calls first and second, before positioning.
    ''' </summary>
    Protected Overridable Sub subOvrInitFirstMain()

    End Sub
    Protected Overridable Sub subOvrInitBefore()

    End Sub

    ''' <summary>
    ''' Centres the form using the primary monitor's full width and the working-area height. For
    ''' example, width 1920, height 1040 and a form of 800×600 give (560, 220).
    ''' </summary>
    Protected Overridable Sub subOvrInitLocation()
        Try
            'クライアント中央に表示（PC位置に依存しないよう）
            Dim size As Size = New Size(SystemInformation.PrimaryMonitorSize.Width,
                                           SystemInformation.WorkingArea.Height) 'PC のResolutionで変わる 
            ' CInt rounds halves to even, so (1920 - 801) / 2 = 559.5 becomes 560.
            Me.Location = New Point(CInt((size.Width - Me.Width) / 2), CInt((size.Height - Me.Height) / 2))
        Catch exth As ThrowException
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                                     Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Main initialisation hook, run after positioning and before subOvrInitAfter.
    ''' </summary>
    Protected Overridable Sub subOvrInitPkg()

    End Sub

    Protected Overridable Sub subOvrInitAfter()

    End Sub
    '************'
    ' ガイダンス
    '*************
    Protected Sub subGmnNmSet(ByVal strGmnNm As String,
                              Optional ByVal blnDispSystemNm As Boolean = True)
        ' With blnDispSystemNm False only strGmnNm is shown. Load's default caption uses
        ' pro_strGmnNm instead and is skipped once Text is set.
        Me.Text = If(blnDispSystemNm, pub_SysNm & " - ", "") & strGmnNm
    End Sub

    ''' <summary>
    ''' Called last during Load, so controls set up by the earlier hooks already exist when handlers
    ''' are attached.
    ''' </summary>
    Protected Overridable Sub subOvrAddHandler()
        'イベントの定義（オーバーライドすることで、コンポーネントとのイベント定義を行えます）
    End Sub

    ''' <summary>
    ''' Empty hook run on Ctrl+Q before the close sequence.
    ''' </summary>
    Protected Overridable Sub subOvrListEditModeOff()
        Try

        Catch exth As ThrowException
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "キー押し下げ"
    ''' <summary>
    ''' Enter moves focus to the next control unless the active control uses Enter itself: a
    ''' multi-line TextBox, any RichTextBox, uscComList, uscEiyokaList or uscAllergyList. Ctrl+Q
    ''' leaves list edit mode and then closes.
    ''' </summary>
    Protected Overridable Sub subOvrKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Try
                If e.KeyCode = Keys.Enter Then
                    ' Raised while Enter is being handled, and lowered by the outer Finally even
                    ' on Exit Sub or an exception.
                    pro_blnPressFlg = True
                    Dim l_blnMultiLine As Boolean = False
                    If IsNothing(Me.ActiveControl) Then '「nothing」
                        Exit Sub
                    ElseIf TypeOf Me.ActiveControl Is TextBox Then
                        If CType(Me.ActiveControl, TextBox).Multiline = True Then l_blnMultiLine = True
                    ElseIf TypeOf Me.ActiveControl Is RichTextBox Then
                        l_blnMultiLine = True
                    ElseIf TypeOf Me.ActiveControl Is uscComList Then
                        l_blnMultiLine = True
                    ElseIf TypeOf Me.ActiveControl Is uscEiyokaList Then
                        l_blnMultiLine = True
                    ElseIf TypeOf Me.ActiveControl Is uscAllergyList Then
                        l_blnMultiLine = True
                    End If
                    If l_blnMultiLine = False Then subOvrNextCtrl() '次の項目へ 
                ElseIf e.Control = True AndAlso e.KeyCode = Keys.Q Then
                    subOvrListEditModeOff()
                    subOvrFormCloseMain()
                End If
            Catch exth As ThrowException
                exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
                Throw
            Catch ex As Exception
                Throw New ThrowException(ex.Message, ex,
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                        Reflection.MethodBase.GetCurrentMethod().Name, "")
            End Try

        Finally
            pro_blnPressFlg = False
        End Try
    End Sub

    ''' <summary>
    ''' Marks Enter (13) and Escape (27) as handled so the active control does not receive them,
    ''' except in a multi-line TextBox or RichTextBox. Unlike KeyDown, this checks the RichTextBox's
    ''' Multiline property.
    ''' </summary>
    Protected Overridable Sub subOvrKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try

            'ENTERKey抑制 複数行のテキストボックスを除く
            If TypeOf Me.ActiveControl Is TextBox Then
                If CType(Me.ActiveControl, TextBox).Multiline = True Then Exit Sub
            ElseIf TypeOf Me.ActiveControl Is RichTextBox Then
                If CType(Me.ActiveControl, RichTextBox).Multiline = True Then Exit Sub
            End If
            If e.KeyChar = Chr(Keys.Enter) OrElse e.KeyChar = Chr(Keys.Escape) Then e.Handled = True
        Catch exth As ThrowException
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                    Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                    Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' A focused UserControl first decides through fncNextCtl whether focus should leave it. If so,
    ''' focus moves forward in tab order, wrapping and entering nested containers, skipping Buttons
    ''' and uscEiyokaSel, until another kind of control is active.
    ''' </summary>
    Protected Overridable Sub subOvrNextCtrl()
        Try
            Dim blnNCtl As Boolean = True
            Dim w_object As Object
            If TypeOf Me.ActiveControl Is UserControl Then
                w_object = Me.ActiveControl
                ' This is a late-bound call. A UserControl without fncNextCtl raises an exception,
                ' which is wrapped below.
                blnNCtl = w_object.fncNextCtl()
            End If
            If blnNCtl = True Then
                With Me.ActiveControl
                    While blnNCtl = True
                        ' The arguments mean forward, tab stops only, nested controls included,
                        ' and wrap from the last control back to the first.
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        If TypeOf Me.ActiveControl Is Button OrElse
                           TypeOf Me.ActiveControl Is uscEiyokaSel Then
                        Else
                            blnNCtl = False
                        End If
                    End While
                End With
            End If
        Catch exth As ThrowException
            exth.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex,
                        Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                        Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Returns True for Alt+F4 so the keyboard shortcut cannot close the form. Every other key
        ' goes through the normal processing.
        If (keyData = (Keys.Alt Or Keys.F4)) Then
            Return True  '何もしない
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
