<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscBaseOrg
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
        Me.slcPanel = New ComCalLib.slcSplitContainer()
        Me.lblTitle = New ComCalLib.lblCornerLabel()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel
        '
        Me.slcPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.slcPanel.Font = New System.Drawing.Font("ＭＳ ゴシック", pri_conLblFontSize, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.slcPanel.IsSplitterFixed = True
        Me.slcPanel.Location = New System.Drawing.Point(0, 0)
        Me.slcPanel.Name = "slcPanel"
        '
        'slcPanel.Panel1
        '
        Me.slcPanel.Panel1.Controls.Add(Me.lblTitle)
        Me.slcPanel.Panel1MinSize = 125
        Me.slcPanel.Size = New System.Drawing.Size(960, 26)
        Me.slcPanel.SplitterDistance = 125
        Me.slcPanel.TabIndex = 5
        Me.slcPanel.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", pri_conLblFontSize)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(9, 0, 9, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(120, 26)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "共通ラベル"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscComOrg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.slcPanel)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", pri_conLblFontSize, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "uscComOrg"
        Me.Size = New System.Drawing.Size(960, 26)
        Me.slcPanel.Panel1.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents lblTitle As lblCornerLabel
    Protected WithEvents slcPanel As slcSplitContainer

End Class
