<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscPrintSelect
    Inherits ComCalLib.uscBaseOrg

    'UserControl は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.grpGroup = New ComCalLib.grpGroupBox
        Me.lblPercent = New ComCalLib.lblLabel
        Me.pnlPanelRadio = New ComCalLib.pnlPanel
        Me.rdoB4 = New ComCalLib.rdoRadioButton
        Me.rdoA3 = New ComCalLib.rdoRadioButton
        Me.rdoA4 = New ComCalLib.rdoRadioButton
        Me.nudScale = New ComCalLib.nudNumericUpDown
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.grpGroup.SuspendLayout()
        Me.pnlPanelRadio.SuspendLayout()
        CType(Me.nudScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(0, 14)
        Me.lblTitle.Text = "用  紙"
        '
        'slcPanel
        '
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.nudScale)
        Me.slcPanel.Panel2.Controls.Add(Me.grpGroup)
        Me.slcPanel.Size = New System.Drawing.Size(660, 48)
        '
        'grpGroup
        '
        Me.grpGroup.Controls.Add(Me.lblPercent)
        Me.grpGroup.Controls.Add(Me.pnlPanelRadio)
        Me.grpGroup.Location = New System.Drawing.Point(3, 0)
        Me.grpGroup.Name = "grpGroup"
        Me.grpGroup.Size = New System.Drawing.Size(520, 43)
        Me.grpGroup.TabIndex = 0
        Me.grpGroup.TabStop = False
        '
        'lblPercent
        '
        Me.lblPercent.Location = New System.Drawing.Point(364, 19)
        Me.lblPercent.Name = "lblPercent"
        Me.lblPercent.Size = New System.Drawing.Size(156, 16)
        Me.lblPercent.TabIndex = 0
        Me.lblPercent.Text = "％（１０～２００）"
        '
        'pnlPanelRadio
        '
        Me.pnlPanelRadio.Controls.Add(Me.rdoB4)
        Me.pnlPanelRadio.Controls.Add(Me.rdoA3)
        Me.pnlPanelRadio.Controls.Add(Me.rdoA4)
        Me.pnlPanelRadio.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlPanelRadio.Location = New System.Drawing.Point(20, 12)
        Me.pnlPanelRadio.Name = "pnlPanelRadio"
        Me.pnlPanelRadio.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlPanelRadio.Size = New System.Drawing.Size(240, 27)
        Me.pnlPanelRadio.TabIndex = 0
        '
        'rdoB4
        '
        Me.rdoB4.AutoSize = True
        Me.rdoB4.Location = New System.Drawing.Point(170, 3)
        Me.rdoB4.Name = "rdoB4"
        Me.rdoB4.Size = New System.Drawing.Size(58, 20)
        Me.rdoB4.TabIndex = 3
        Me.rdoB4.TabStop = True
        Me.rdoB4.Text = "Ｂ４"
        Me.rdoB4.UseVisualStyleBackColor = True
        '
        'rdoA3
        '
        Me.rdoA3.AutoSize = True
        Me.rdoA3.Location = New System.Drawing.Point(90, 3)
        Me.rdoA3.Name = "rdoA3"
        Me.rdoA3.Size = New System.Drawing.Size(58, 20)
        Me.rdoA3.TabIndex = 2
        Me.rdoA3.TabStop = True
        Me.rdoA3.Text = "Ａ３"
        Me.rdoA3.UseVisualStyleBackColor = True
        '
        'rdoA4
        '
        Me.rdoA4.AutoSize = True
        Me.rdoA4.Location = New System.Drawing.Point(10, 3)
        Me.rdoA4.Name = "rdoA4"
        Me.rdoA4.Size = New System.Drawing.Size(58, 20)
        Me.rdoA4.TabIndex = 1
        Me.rdoA4.TabStop = True
        Me.rdoA4.Text = "Ａ４"
        Me.rdoA4.UseVisualStyleBackColor = True
        '
        'nudScale
        '
        Me.nudScale.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudScale.InterceptArrowKeys = False
        Me.nudScale.Location = New System.Drawing.Point(295, 15)
        Me.nudScale.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nudScale.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudScale.Name = "nudScale"
        Me.nudScale.Prp_Increment = 0.0!
        Me.nudScale.Size = New System.Drawing.Size(68, 23)
        Me.nudScale.TabIndex = 6
        Me.nudScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudScale.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'uscPrintSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscPrintSelect"
        Me.Prp_LblTitle = "用  紙"
        Me.Size = New System.Drawing.Size(660, 48)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.grpGroup.ResumeLayout(False)
        Me.pnlPanelRadio.ResumeLayout(False)
        Me.pnlPanelRadio.PerformLayout()
        CType(Me.nudScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPercent As ComCalLib.lblLabel
    Friend WithEvents pnlPanelRadio As ComCalLib.pnlPanel
    Private WithEvents rdoB4 As ComCalLib.rdoRadioButton
    Private WithEvents rdoA3 As ComCalLib.rdoRadioButton
    Private WithEvents rdoA4 As ComCalLib.rdoRadioButton
    Friend WithEvents nudScale As ComCalLib.nudNumericUpDown
    Private WithEvents grpGroup As grpGroupBox

End Class
