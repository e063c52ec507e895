<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkSaveOrg
    Inherits ComCalLib.frmBaseDkOrg

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseDkSaveOrg))
        Me.btnSave = New ComCalLib.btnButton()
        Me.uscFolderName = New ComCalLib.uscComText()
        Me.uscFolderCreateChk = New ComCalLib.uscComChk()
        Me.uscComment = New ComCalLib.uscComText()
        Me.uscSavePlace = New ComCalLib.uscComText()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.SuspendLayout()
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 5
        Me.btnExec.Text = "保　存"
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 6
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.Linen
        Me.btnSave.BackgroundImage = CType(resources.GetObject("btnSave.BackgroundImage"), System.Drawing.Image)
        Me.btnSave.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(878, 491)
        Me.btnSave.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnSave.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnSave.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnSave.Size = New System.Drawing.Size(100, 30)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "保存先"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'uscFolderName
        '
        Me.uscFolderName.BackColor = System.Drawing.Color.Transparent
        Me.uscFolderName.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscFolderName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscFolderName.Location = New System.Drawing.Point(26, 433)
        Me.uscFolderName.Margin = New System.Windows.Forms.Padding(4)
        Me.uscFolderName.Name = "uscFolderName"
        Me.uscFolderName.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscFolderName.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscFolderName.Prp_LblFontSize = 12.0!
        Me.uscFolderName.Prp_LblTitle = "フォルダ名"
        Me.uscFolderName.Prp_MaxByteLength = 20
        Me.uscFolderName.Prp_Text = "12345678901234567890"
        Me.uscFolderName.Size = New System.Drawing.Size(305, 26)
        Me.uscFolderName.TabIndex = 0
        '
        'uscFolderCreateChk
        '
        Me.uscFolderCreateChk.BackColor = System.Drawing.Color.Transparent
        Me.uscFolderCreateChk.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscFolderCreateChk.Location = New System.Drawing.Point(133, 459)
        Me.uscFolderCreateChk.Margin = New System.Windows.Forms.Padding(4)
        Me.uscFolderCreateChk.Name = "uscFolderCreateChk"
        Me.uscFolderCreateChk.Prp_ChkTitle = "フォルダを作成して保存"
        Me.uscFolderCreateChk.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscFolderCreateChk.Prp_LblFontSize = 12.0!
        Me.uscFolderCreateChk.Prp_VisibleLabel = False
        Me.uscFolderCreateChk.Size = New System.Drawing.Size(287, 26)
        Me.uscFolderCreateChk.TabIndex = 1
        '
        'uscComment
        '
        Me.uscComment.BackColor = System.Drawing.Color.Transparent
        Me.uscComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscComment.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.uscComment.Location = New System.Drawing.Point(26, 536)
        Me.uscComment.Margin = New System.Windows.Forms.Padding(4)
        Me.uscComment.Name = "uscComment"
        Me.uscComment.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscComment.Prp_ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.uscComment.Prp_LblFontSize = 12.0!
        Me.uscComment.Prp_LblTitle = "コメント"
        Me.uscComment.Prp_MaxByteLength = 50
        Me.uscComment.Prp_Text = "12345678901234567890123456789012345678901234567890"
        Me.uscComment.Size = New System.Drawing.Size(542, 26)
        Me.uscComment.TabIndex = 4
        '
        'uscSavePlace
        '
        Me.uscSavePlace.BackColor = System.Drawing.Color.Transparent
        Me.uscSavePlace.Enabled = False
        Me.uscSavePlace.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSavePlace.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSavePlace.Location = New System.Drawing.Point(26, 493)
        Me.uscSavePlace.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSavePlace.Name = "uscSavePlace"
        Me.uscSavePlace.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSavePlace.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSavePlace.Prp_LblFontSize = 12.0!
        Me.uscSavePlace.Prp_LblTitle = "保存場所"
        Me.uscSavePlace.Size = New System.Drawing.Size(850, 26)
        Me.uscSavePlace.TabIndex = 2
        '
        'FolderDialog
        '
        Me.FolderDialog.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'frmBaseDkSaveOrg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscSavePlace)
        Me.Controls.Add(Me.uscComment)
        Me.Controls.Add(Me.uscFolderCreateChk)
        Me.Controls.Add(Me.uscFolderName)
        Me.Controls.Add(Me.btnSave)
        Me.Name = "frmBaseDkSaveOrg"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnSave, 0)
        Me.Controls.SetChildIndex(Me.uscFolderName, 0)
        Me.Controls.SetChildIndex(Me.uscFolderCreateChk, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.uscSavePlace, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents btnSave As btnButton
    Protected WithEvents uscFolderName As uscComText
    Protected WithEvents uscFolderCreateChk As uscComChk
    Protected WithEvents uscComment As uscComText
    Protected WithEvents uscSavePlace As uscComText
    Protected WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
End Class
