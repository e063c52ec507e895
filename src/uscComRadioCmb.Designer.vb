<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComRadioCmb
    Inherits ComCalLib.uscComCmb

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.pnlRadioCmbGrp = New ComCalLib.pnlPanel()
        Me.rdoAll = New ComCalLib.rdoRadioButton()
        Me.rdoKobetsu = New ComCalLib.rdoRadioButton()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.pnlRadioCmbGrp.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbCom
        '
        Me.cmbCom.Dock = System.Windows.Forms.DockStyle.None
        Me.cmbCom.Enabled = False
        Me.cmbCom.Location = New System.Drawing.Point(236, 2)
        Me.cmbCom.Size = New System.Drawing.Size(200, 24)
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(0, 2)
        '
        'slcPanel
        '
        Me.slcPanel.Panel1.Padding = New System.Windows.Forms.Padding(0)
        Me.slcPanel.Panel2.Controls.Add(Me.pnlRadioCmbGrp)
        Me.slcPanel.Size = New System.Drawing.Size(570, 28)
        '
        'pnlRadioCmbGrp
        '
        Me.pnlRadioCmbGrp.Controls.Add(Me.rdoAll)
        Me.pnlRadioCmbGrp.Controls.Add(Me.rdoKobetsu)
        Me.pnlRadioCmbGrp.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlRadioCmbGrp.Location = New System.Drawing.Point(0, 1)
        Me.pnlRadioCmbGrp.Name = "pnlRadioCmbGrp"
        Me.pnlRadioCmbGrp.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlRadioCmbGrp.Size = New System.Drawing.Size(235, 26)
        Me.pnlRadioCmbGrp.TabIndex = 1
        '
        'rdoAll
        '
        Me.rdoAll.AutoSize = True
        Me.rdoAll.Checked = True
        Me.rdoAll.Location = New System.Drawing.Point(20, 3)
        Me.rdoAll.Margin = New System.Windows.Forms.Padding(0)
        Me.rdoAll.Name = "rdoAll"
        Me.rdoAll.Size = New System.Drawing.Size(74, 20)
        Me.rdoAll.TabIndex = 2
        Me.rdoAll.TabStop = True
        Me.rdoAll.Text = "すべて"
        Me.rdoAll.UseVisualStyleBackColor = True
        '
        'rdoKobetsu
        '
        Me.rdoKobetsu.AutoSize = True
        Me.rdoKobetsu.Location = New System.Drawing.Point(165, 3)
        Me.rdoKobetsu.Name = "rdoKobetsu"
        Me.rdoKobetsu.Size = New System.Drawing.Size(58, 20)
        Me.rdoKobetsu.TabIndex = 3
        Me.rdoKobetsu.Text = "個別"
        Me.rdoKobetsu.UseVisualStyleBackColor = True
        '
        'uscComRadioCmb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComRadioCmb"
        Me.Size = New System.Drawing.Size(570, 28)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.pnlRadioCmbGrp.ResumeLayout(False)
        Me.pnlRadioCmbGrp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlRadioCmbGrp As pnlPanel
    Private WithEvents rdoAll As rdoRadioButton
    Private WithEvents rdoKobetsu As rdoRadioButton

End Class
