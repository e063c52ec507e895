<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkReclOrg
    Inherits ComCalLib.frmBaseDkOrg

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseDkReclOrg))
        Me.btnRecl = New ComCalLib.btnButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ucpRecl = New ComCalLib.uscComText()
        Me.uscComment = New ComCalLib.uscComText()
        Me.grpRecl = New ComCalLib.grpGroupBox()
        Me.SuspendLayout()
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 4
        Me.btnExec.Text = "再利用"
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 5
        '
        'btnRecl
        '
        Me.btnRecl.BackgroundImage = CType(resources.GetObject("btnRecl.BackgroundImage"), System.Drawing.Image)
        Me.btnRecl.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRecl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRecl.Location = New System.Drawing.Point(886, 25)
        Me.btnRecl.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnRecl.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnRecl.Name = "btnRecl"
        Me.btnRecl.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnRecl.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnRecl.Size = New System.Drawing.Size(100, 30)
        Me.btnRecl.TabIndex = 1
        Me.btnRecl.Text = "再利用元"
        Me.btnRecl.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ucpRecl
        '
        Me.ucpRecl.BackColor = System.Drawing.Color.Transparent
        Me.ucpRecl.Enabled = False
        Me.ucpRecl.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.ucpRecl.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ucpRecl.Location = New System.Drawing.Point(30, 27)
        Me.ucpRecl.Margin = New System.Windows.Forms.Padding(4)
        Me.ucpRecl.Name = "ucpRecl"
        Me.ucpRecl.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.ucpRecl.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ucpRecl.Prp_LblFontSize = 12.0!
        Me.ucpRecl.Prp_LblTitle = "再利用元"
        Me.ucpRecl.Size = New System.Drawing.Size(850, 26)
        Me.ucpRecl.TabIndex = 0
        '
        'uscComment
        '
        Me.uscComment.BackColor = System.Drawing.Color.Transparent
        Me.uscComment.Enabled = False
        Me.uscComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscComment.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscComment.Location = New System.Drawing.Point(30, 61)
        Me.uscComment.Margin = New System.Windows.Forms.Padding(4)
        Me.uscComment.Name = "uscComment"
        Me.uscComment.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscComment.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscComment.Prp_LblFontSize = 12.0!
        Me.uscComment.Prp_LblTitle = "コメント"
        Me.uscComment.Prp_MaxByteLength = 50
        Me.uscComment.Prp_Text = "12345678901234567890123456789012345678901234567890"
        Me.uscComment.Size = New System.Drawing.Size(540, 26)
        Me.uscComment.TabIndex = 2
        '
        'grpRecl
        '
        Me.grpRecl.Enabled = False
        Me.grpRecl.Location = New System.Drawing.Point(21, 350)
        Me.grpRecl.Name = "grpRecl"
        Me.grpRecl.Size = New System.Drawing.Size(972, 219)
        Me.grpRecl.TabIndex = 3
        Me.grpRecl.TabStop = False
        Me.grpRecl.Text = "再利用先"
        '
        'frmBaseDkReclOrg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.grpRecl)
        Me.Controls.Add(Me.uscComment)
        Me.Controls.Add(Me.ucpRecl)
        Me.Controls.Add(Me.btnRecl)
        Me.Name = "frmBaseDkReclOrg"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.btnRecl, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.ucpRecl, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.grpRecl, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents btnRecl As ComCalLib.btnButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Protected WithEvents ucpRecl As ComCalLib.uscComText
    Protected WithEvents uscComment As ComCalLib.uscComText
    Protected WithEvents grpRecl As ComCalLib.grpGroupBox

End Class
