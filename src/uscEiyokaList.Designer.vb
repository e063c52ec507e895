<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscEiyokaList
    Inherits uscBaseOrgPnl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.ucpLabel = New ComCalLib.lblCornerLabel()
        Me.spdList = New ComCalLib.uscComList()
        Me.pnlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.spdList)
        Me.pnlPanel.Controls.Add(Me.ucpLabel)
        Me.pnlPanel.Size = New System.Drawing.Size(680, 505)
        '
        'ucpLabel
        '
        Me.ucpLabel.BackColor = System.Drawing.Color.Transparent
        Me.ucpLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucpLabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ucpLabel.ForeColor = System.Drawing.Color.White
        Me.ucpLabel.Location = New System.Drawing.Point(0, 0)
        Me.ucpLabel.Name = "ucpLabel"
        Me.ucpLabel.Size = New System.Drawing.Size(680, 22)
        Me.ucpLabel.TabIndex = 1
        Me.ucpLabel.Text = "栄養価"
        Me.ucpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(0, 22)
        Me.spdList.Name = "spdList"
        Me.spdList.Size = New System.Drawing.Size(680, 483)
        Me.spdList.TabIndex = 0
        '
        'uscEiyokaList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscEiyokaList"
        Me.Size = New System.Drawing.Size(680, 505)
        Me.pnlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ucpLabel As ComCalLib.lblCornerLabel
    Friend WithEvents spdList As ComCalLib.uscComList

End Class
