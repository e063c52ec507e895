<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBasePassChange
    Inherits ComCalLib.frmBaseOrg

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasePassChange))
        Me.btnCancel = New ComCalLib.btnButton()
        Me.btnOK = New ComCalLib.btnButton()
        Me.uscPassword = New ComCalLib.uscComText()
        Me.uscNewPassWord = New ComCalLib.uscComText()
        Me.uscNewPassWordChk = New ComCalLib.uscComText()
        Me.lblYajirushi = New System.Windows.Forms.Label()
        Me.uscNewPassWord_User = New ComCalLib.uscComText()
        Me.uscNewPassWordChk_User = New ComCalLib.uscComText()
        Me.btnCancel_User = New ComCalLib.btnButton()
        Me.btnOK_User = New ComCalLib.btnButton()
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.BackgroundImage = CType(resources.GetObject("btnCancel.BackgroundImage"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(154, 143)
        Me.btnCancel.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnCancel.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnCancel.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnCancel.Size = New System.Drawing.Size(100, 30)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.BackgroundImage = CType(resources.GetObject("btnOK.BackgroundImage"), System.Drawing.Image)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(24, 143)
        Me.btnOK.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnOK.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnOK.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnOK.Size = New System.Drawing.Size(100, 30)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'uscPassword
        '
        Me.uscPassword.BackColor = System.Drawing.Color.Transparent
        Me.uscPassword.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscPassword.Location = New System.Drawing.Point(24, 13)
        Me.uscPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.uscPassword.Name = "uscPassword"
        Me.uscPassword.Prp_LblFontSize = 9.0!
        Me.uscPassword.Prp_LblTitle = "現在のパスワード"
        Me.uscPassword.Prp_PasswordChar = "*"
        Me.uscPassword.Size = New System.Drawing.Size(230, 26)
        Me.uscPassword.TabIndex = 1
        '
        'uscNewPassWord
        '
        Me.uscNewPassWord.BackColor = System.Drawing.Color.Transparent
        Me.uscNewPassWord.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscNewPassWord.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscNewPassWord.Location = New System.Drawing.Point(24, 63)
        Me.uscNewPassWord.Margin = New System.Windows.Forms.Padding(4)
        Me.uscNewPassWord.Name = "uscNewPassWord"
        Me.uscNewPassWord.Prp_LblFontSize = 9.0!
        Me.uscNewPassWord.Prp_LblTitle = "新しいパスワード"
        Me.uscNewPassWord.Prp_PasswordChar = "*"
        Me.uscNewPassWord.Size = New System.Drawing.Size(230, 26)
        Me.uscNewPassWord.TabIndex = 2
        '
        'uscNewPassWordChk
        '
        Me.uscNewPassWordChk.BackColor = System.Drawing.Color.Transparent
        Me.uscNewPassWordChk.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscNewPassWordChk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscNewPassWordChk.Location = New System.Drawing.Point(24, 97)
        Me.uscNewPassWordChk.Margin = New System.Windows.Forms.Padding(4)
        Me.uscNewPassWordChk.Name = "uscNewPassWordChk"
        Me.uscNewPassWordChk.Prp_LblFontSize = 9.0!
        Me.uscNewPassWordChk.Prp_LblTitle = "新しいパスワードの確認入力"
        Me.uscNewPassWordChk.Prp_PasswordChar = "*"
        Me.uscNewPassWordChk.Size = New System.Drawing.Size(230, 26)
        Me.uscNewPassWordChk.TabIndex = 3
        '
        'lblYajirushi
        '
        Me.lblYajirushi.AutoSize = True
        Me.lblYajirushi.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblYajirushi.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblYajirushi.Location = New System.Drawing.Point(195, 43)
        Me.lblYajirushi.Name = "lblYajirushi"
        Me.lblYajirushi.Size = New System.Drawing.Size(25, 16)
        Me.lblYajirushi.TabIndex = 112
        Me.lblYajirushi.Text = "↓"
        '
        'uscNewPassWord_User
        '
        Me.uscNewPassWord_User.BackColor = System.Drawing.Color.Transparent
        Me.uscNewPassWord_User.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscNewPassWord_User.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscNewPassWord_User.Location = New System.Drawing.Point(24, 13)
        Me.uscNewPassWord_User.Margin = New System.Windows.Forms.Padding(4)
        Me.uscNewPassWord_User.Name = "uscNewPassWord_User"
        Me.uscNewPassWord_User.Prp_LblFontSize = 9.0!
        Me.uscNewPassWord_User.Prp_LblTitle = "新しいパスワード"
        Me.uscNewPassWord_User.Prp_PasswordChar = "*"
        Me.uscNewPassWord_User.Size = New System.Drawing.Size(230, 26)
        Me.uscNewPassWord_User.TabIndex = 11
        '
        'uscNewPassWordChk_User
        '
        Me.uscNewPassWordChk_User.BackColor = System.Drawing.Color.Transparent
        Me.uscNewPassWordChk_User.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscNewPassWordChk_User.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscNewPassWordChk_User.Location = New System.Drawing.Point(24, 48)
        Me.uscNewPassWordChk_User.Margin = New System.Windows.Forms.Padding(4)
        Me.uscNewPassWordChk_User.Name = "uscNewPassWordChk_User"
        Me.uscNewPassWordChk_User.Prp_LblFontSize = 9.0!
        Me.uscNewPassWordChk_User.Prp_LblTitle = "新しいパスワードの確認入力"
        Me.uscNewPassWordChk_User.Prp_PasswordChar = "*"
        Me.uscNewPassWordChk_User.Size = New System.Drawing.Size(230, 26)
        Me.uscNewPassWordChk_User.TabIndex = 12
        '
        'btnCancel_User
        '
        Me.btnCancel_User.BackgroundImage = CType(resources.GetObject("btnCancel_User.BackgroundImage"), System.Drawing.Image)
        Me.btnCancel_User.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel_User.Location = New System.Drawing.Point(154, 81)
        Me.btnCancel_User.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnCancel_User.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnCancel_User.Name = "btnCancel_User"
        Me.btnCancel_User.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnCancel_User.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnCancel_User.Size = New System.Drawing.Size(100, 30)
        Me.btnCancel_User.TabIndex = 14
        Me.btnCancel_User.Text = "ｷｬﾝｾﾙ"
        Me.btnCancel_User.UseVisualStyleBackColor = True
        '
        'btnOK_User
        '
        Me.btnOK_User.BackgroundImage = CType(resources.GetObject("btnOK_User.BackgroundImage"), System.Drawing.Image)
        Me.btnOK_User.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK_User.Location = New System.Drawing.Point(24, 84)
        Me.btnOK_User.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnOK_User.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnOK_User.Name = "btnOK_User"
        Me.btnOK_User.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnOK_User.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnOK_User.Size = New System.Drawing.Size(100, 30)
        Me.btnOK_User.TabIndex = 13
        Me.btnOK_User.Text = "OK"
        Me.btnOK_User.UseVisualStyleBackColor = True
        '
        'frmBasePassChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(287, 185)
        Me.Controls.Add(Me.lblYajirushi)
        Me.Controls.Add(Me.uscNewPassWordChk)
        Me.Controls.Add(Me.uscNewPassWord)
        Me.Controls.Add(Me.uscPassword)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.uscNewPassWord_User)
        Me.Controls.Add(Me.uscNewPassWordChk_User)
        Me.Controls.Add(Me.btnCancel_User)
        Me.Controls.Add(Me.btnOK_User)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmBasePassChange"
        Me.Text = "パスワード設定"
        Me.Controls.SetChildIndex(Me.btnOK_User, 0)
        Me.Controls.SetChildIndex(Me.btnCancel_User, 0)
        Me.Controls.SetChildIndex(Me.uscNewPassWordChk_User, 0)
        Me.Controls.SetChildIndex(Me.uscNewPassWord_User, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.uscPassword, 0)
        Me.Controls.SetChildIndex(Me.uscNewPassWord, 0)
        Me.Controls.SetChildIndex(Me.uscNewPassWordChk, 0)
        Me.Controls.SetChildIndex(Me.lblYajirushi, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As ComCalLib.btnButton
    Friend WithEvents btnOK As ComCalLib.btnButton
    Friend WithEvents uscPassword As ComCalLib.uscComText
    Friend WithEvents uscNewPassWord As ComCalLib.uscComText
    Friend WithEvents uscNewPassWordChk As ComCalLib.uscComText
    Friend WithEvents lblYajirushi As System.Windows.Forms.Label
    Friend WithEvents uscNewPassWord_User As ComCalLib.uscComText
    Friend WithEvents uscNewPassWordChk_User As ComCalLib.uscComText
    Friend WithEvents btnCancel_User As ComCalLib.btnButton
    Friend WithEvents btnOK_User As ComCalLib.btnButton
End Class
