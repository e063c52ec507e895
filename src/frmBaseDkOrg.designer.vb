<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkOrg
    Inherits frmBaseOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseDkOrg))
        Me.btnExec = New ComCalLib.btnButton()
        Me.uscProgress = New ComCalLib.uscComProgress()
        Me.SuspendLayout()
        '
        'btnExec
        '
        Me.btnExec.BackColor = System.Drawing.Color.Linen
        Me.btnExec.BackgroundImage = CType(resources.GetObject("btnExec.BackgroundImage"), System.Drawing.Image)
        Me.btnExec.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExec.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExec.Location = New System.Drawing.Point(732, 645)
        Me.btnExec.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnExec.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnExec.Name = "btnExec"
        Me.btnExec.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnExec.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnExec.Size = New System.Drawing.Size(120, 40)
        Me.btnExec.TabIndex = 102
        Me.btnExec.Text = "実　行"
        Me.btnExec.UseVisualStyleBackColor = False
        '
        'uscProgress
        '
        Me.uscProgress.BackColor = System.Drawing.Color.Transparent
        Me.uscProgress.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscProgress.Location = New System.Drawing.Point(50, 580)
        Me.uscProgress.Margin = New System.Windows.Forms.Padding(4)
        Me.uscProgress.Name = "uscProgress"
        Me.uscProgress.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscProgress.Prp_LblFontSize = 12.0!
        Me.uscProgress.Prp_VisibleBtn = False
        Me.uscProgress.Prp_VisibleLabel = False
        Me.uscProgress.Size = New System.Drawing.Size(830, 49)
        Me.uscProgress.TabIndex = 105
        '
        'frmBaseDkOrg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscProgress)
        Me.Controls.Add(Me.btnExec)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Name = "frmBaseDkOrg"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscProgress As ComCalLib.uscComProgress
    Protected WithEvents btnExec As ComCalLib.btnButton
End Class
