<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscBaseOrgPnl
    Inherits System.Windows.Forms.UserControl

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
        Me.pnlPanel = New ComCalLib.pnlPanel()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPanel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlPanel.Location = New System.Drawing.Point(0, 0)
        Me.pnlPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlPanel.Name = "pnlPanel"
        Me.pnlPanel.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlPanel.Size = New System.Drawing.Size(200, 100)
        Me.pnlPanel.TabIndex = 0
        '
        'uscComOrgPnl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pnlPanel)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "uscComOrgPnl"
        Me.Size = New System.Drawing.Size(200, 100)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents pnlPanel As pnlPanel

End Class
