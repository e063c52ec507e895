Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscEiyokaMain
    Inherits ComCalLib.uscBaseOrgFlPnl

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
        Me.pnlPanelSub4 = New ComCalLib.pnlPanel()
        Me.lblEiyouDesc4 = New ComCalLib.lblLabel()
        Me.lblEiyouTanni4 = New ComCalLib.lblLabel()
        Me.lblEiyoVal4 = New ComCalLib.lblLabel()
        Me.pnlPanelSub5 = New ComCalLib.pnlPanel()
        Me.lblEiyouDesc5 = New ComCalLib.lblLabel()
        Me.lblEiyouTanni5 = New ComCalLib.lblLabel()
        Me.lblEiyoVal5 = New ComCalLib.lblLabel()
        Me.pnlPanelSub6 = New ComCalLib.pnlPanel()
        Me.lblEiyouDesc6 = New ComCalLib.lblLabel()
        Me.lblEiyouTanni6 = New ComCalLib.lblLabel()
        Me.lblEiyoVal6 = New ComCalLib.lblLabel()
        Me.pnlPanelSub1 = New ComCalLib.pnlPanel()
        Me.lblEiyouDesc1 = New ComCalLib.lblLabel()
        Me.lblEiyouTanni1 = New ComCalLib.lblLabel()
        Me.lblEiyoVal1 = New ComCalLib.lblLabel()
        Me.pnlPanelSub2 = New ComCalLib.pnlPanel()
        Me.lblEiyouDesc2 = New ComCalLib.lblLabel()
        Me.lblEiyouTanni2 = New ComCalLib.lblLabel()
        Me.lblEiyoVal2 = New ComCalLib.lblLabel()
        Me.pnlPanelSub3 = New ComCalLib.pnlPanel()
        Me.lblEiyouDesc3 = New ComCalLib.lblLabel()
        Me.lblEiyouTanni3 = New ComCalLib.lblLabel()
        Me.lblEiyoVal3 = New ComCalLib.lblLabel()
        Me.flpFlowLayoutPanel.SuspendLayout()
        Me.pnlPanelSub4.SuspendLayout()
        Me.pnlPanelSub5.SuspendLayout()
        Me.pnlPanelSub6.SuspendLayout()
        Me.pnlPanelSub1.SuspendLayout()
        Me.pnlPanelSub2.SuspendLayout()
        Me.pnlPanelSub3.SuspendLayout()
        Me.SuspendLayout()
        '
        'flpFlowLayoutPanel
        '
        Me.flpFlowLayoutPanel.Controls.Add(Me.pnlPanelSub1)
        Me.flpFlowLayoutPanel.Controls.Add(Me.pnlPanelSub2)
        Me.flpFlowLayoutPanel.Controls.Add(Me.pnlPanelSub3)
        Me.flpFlowLayoutPanel.Controls.Add(Me.pnlPanelSub4)
        Me.flpFlowLayoutPanel.Controls.Add(Me.pnlPanelSub5)
        Me.flpFlowLayoutPanel.Controls.Add(Me.pnlPanelSub6)
        Me.flpFlowLayoutPanel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.flpFlowLayoutPanel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.flpFlowLayoutPanel.Size = New System.Drawing.Size(594, 54)
        '
        'pnlPanelSub4
        '
        Me.pnlPanelSub4.Controls.Add(Me.lblEiyouDesc4)
        Me.pnlPanelSub4.Controls.Add(Me.lblEiyouTanni4)
        Me.pnlPanelSub4.Controls.Add(Me.lblEiyoVal4)
        Me.pnlPanelSub4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlPanelSub4.Location = New System.Drawing.Point(3, 30)
        Me.pnlPanelSub4.Name = "pnlPanelSub4"
        Me.pnlPanelSub4.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlPanelSub4.Size = New System.Drawing.Size(192, 21)
        Me.pnlPanelSub4.TabIndex = 149
        '
        'lblEiyouDesc4
        '
        Me.lblEiyouDesc4.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouDesc4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEiyouDesc4.Location = New System.Drawing.Point(0, 0)
        Me.lblEiyouDesc4.Name = "lblEiyouDesc4"
        Me.lblEiyouDesc4.Size = New System.Drawing.Size(90, 18)
        Me.lblEiyouDesc4.TabIndex = 129
        Me.lblEiyouDesc4.Text = "主栄養価４"
        Me.lblEiyouDesc4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyouTanni4
        '
        Me.lblEiyouTanni4.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouTanni4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyouTanni4.Location = New System.Drawing.Point(152, 0)
        Me.lblEiyouTanni4.Name = "lblEiyouTanni4"
        Me.lblEiyouTanni4.Size = New System.Drawing.Size(40, 18)
        Me.lblEiyouTanni4.TabIndex = 133
        Me.lblEiyouTanni4.Text = "g"
        Me.lblEiyouTanni4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyoVal4
        '
        Me.lblEiyoVal4.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyoVal4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyoVal4.Location = New System.Drawing.Point(91, 0)
        Me.lblEiyoVal4.Name = "lblEiyoVal4"
        Me.lblEiyoVal4.Size = New System.Drawing.Size(65, 18)
        Me.lblEiyoVal4.TabIndex = 126
        Me.lblEiyoVal4.Text = "9990.00"
        Me.lblEiyoVal4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlPanelSub5
        '
        Me.pnlPanelSub5.Controls.Add(Me.lblEiyouDesc5)
        Me.pnlPanelSub5.Controls.Add(Me.lblEiyouTanni5)
        Me.pnlPanelSub5.Controls.Add(Me.lblEiyoVal5)
        Me.pnlPanelSub5.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlPanelSub5.Location = New System.Drawing.Point(201, 30)
        Me.pnlPanelSub5.Name = "pnlPanelSub5"
        Me.pnlPanelSub5.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlPanelSub5.Size = New System.Drawing.Size(192, 21)
        Me.pnlPanelSub5.TabIndex = 148
        '
        'lblEiyouDesc5
        '
        Me.lblEiyouDesc5.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouDesc5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEiyouDesc5.Location = New System.Drawing.Point(0, 0)
        Me.lblEiyouDesc5.Name = "lblEiyouDesc5"
        Me.lblEiyouDesc5.Size = New System.Drawing.Size(90, 18)
        Me.lblEiyouDesc5.TabIndex = 129
        Me.lblEiyouDesc5.Text = "主栄養価５"
        Me.lblEiyouDesc5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyouTanni5
        '
        Me.lblEiyouTanni5.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouTanni5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyouTanni5.Location = New System.Drawing.Point(152, 0)
        Me.lblEiyouTanni5.Name = "lblEiyouTanni5"
        Me.lblEiyouTanni5.Size = New System.Drawing.Size(40, 18)
        Me.lblEiyouTanni5.TabIndex = 133
        Me.lblEiyouTanni5.Text = "g"
        Me.lblEiyouTanni5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyoVal5
        '
        Me.lblEiyoVal5.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyoVal5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyoVal5.Location = New System.Drawing.Point(91, 0)
        Me.lblEiyoVal5.Name = "lblEiyoVal5"
        Me.lblEiyoVal5.Size = New System.Drawing.Size(65, 18)
        Me.lblEiyoVal5.TabIndex = 126
        Me.lblEiyoVal5.Text = "9990.00"
        Me.lblEiyoVal5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlPanelSub6
        '
        Me.pnlPanelSub6.Controls.Add(Me.lblEiyouDesc6)
        Me.pnlPanelSub6.Controls.Add(Me.lblEiyouTanni6)
        Me.pnlPanelSub6.Controls.Add(Me.lblEiyoVal6)
        Me.pnlPanelSub6.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlPanelSub6.Location = New System.Drawing.Point(399, 30)
        Me.pnlPanelSub6.Name = "pnlPanelSub6"
        Me.pnlPanelSub6.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlPanelSub6.Size = New System.Drawing.Size(192, 21)
        Me.pnlPanelSub6.TabIndex = 147
        '
        'lblEiyouDesc6
        '
        Me.lblEiyouDesc6.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouDesc6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEiyouDesc6.Location = New System.Drawing.Point(0, 0)
        Me.lblEiyouDesc6.Name = "lblEiyouDesc6"
        Me.lblEiyouDesc6.Size = New System.Drawing.Size(90, 18)
        Me.lblEiyouDesc6.TabIndex = 129
        Me.lblEiyouDesc6.Text = "主栄養価６"
        Me.lblEiyouDesc6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyouTanni6
        '
        Me.lblEiyouTanni6.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouTanni6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyouTanni6.Location = New System.Drawing.Point(152, 0)
        Me.lblEiyouTanni6.Name = "lblEiyouTanni6"
        Me.lblEiyouTanni6.Size = New System.Drawing.Size(40, 18)
        Me.lblEiyouTanni6.TabIndex = 133
        Me.lblEiyouTanni6.Text = "g"
        Me.lblEiyouTanni6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyoVal6
        '
        Me.lblEiyoVal6.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyoVal6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyoVal6.Location = New System.Drawing.Point(91, 0)
        Me.lblEiyoVal6.Name = "lblEiyoVal6"
        Me.lblEiyoVal6.Size = New System.Drawing.Size(65, 18)
        Me.lblEiyoVal6.TabIndex = 126
        Me.lblEiyoVal6.Text = "9990.00"
        Me.lblEiyoVal6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlPanelSub1
        '
        Me.pnlPanelSub1.Controls.Add(Me.lblEiyouDesc1)
        Me.pnlPanelSub1.Controls.Add(Me.lblEiyouTanni1)
        Me.pnlPanelSub1.Controls.Add(Me.lblEiyoVal1)
        Me.pnlPanelSub1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlPanelSub1.Location = New System.Drawing.Point(3, 3)
        Me.pnlPanelSub1.Name = "pnlPanelSub1"
        Me.pnlPanelSub1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlPanelSub1.Size = New System.Drawing.Size(192, 21)
        Me.pnlPanelSub1.TabIndex = 152
        '
        'lblEiyouDesc1
        '
        Me.lblEiyouDesc1.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouDesc1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEiyouDesc1.Location = New System.Drawing.Point(0, 0)
        Me.lblEiyouDesc1.Name = "lblEiyouDesc1"
        Me.lblEiyouDesc1.Size = New System.Drawing.Size(90, 18)
        Me.lblEiyouDesc1.TabIndex = 129
        Me.lblEiyouDesc1.Text = "主栄養価１"
        Me.lblEiyouDesc1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyouTanni1
        '
        Me.lblEiyouTanni1.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouTanni1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyouTanni1.Location = New System.Drawing.Point(152, 0)
        Me.lblEiyouTanni1.Name = "lblEiyouTanni1"
        Me.lblEiyouTanni1.Size = New System.Drawing.Size(40, 18)
        Me.lblEiyouTanni1.TabIndex = 133
        Me.lblEiyouTanni1.Text = "kcal"
        Me.lblEiyouTanni1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyoVal1
        '
        Me.lblEiyoVal1.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyoVal1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyoVal1.Location = New System.Drawing.Point(91, 0)
        Me.lblEiyoVal1.Name = "lblEiyoVal1"
        Me.lblEiyoVal1.Size = New System.Drawing.Size(65, 18)
        Me.lblEiyoVal1.TabIndex = 126
        Me.lblEiyoVal1.Text = "9990.00"
        Me.lblEiyoVal1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlPanelSub2
        '
        Me.pnlPanelSub2.Controls.Add(Me.lblEiyouDesc2)
        Me.pnlPanelSub2.Controls.Add(Me.lblEiyouTanni2)
        Me.pnlPanelSub2.Controls.Add(Me.lblEiyoVal2)
        Me.pnlPanelSub2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlPanelSub2.Location = New System.Drawing.Point(201, 3)
        Me.pnlPanelSub2.Name = "pnlPanelSub2"
        Me.pnlPanelSub2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlPanelSub2.Size = New System.Drawing.Size(192, 21)
        Me.pnlPanelSub2.TabIndex = 151
        '
        'lblEiyouDesc2
        '
        Me.lblEiyouDesc2.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouDesc2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEiyouDesc2.Location = New System.Drawing.Point(0, 0)
        Me.lblEiyouDesc2.Name = "lblEiyouDesc2"
        Me.lblEiyouDesc2.Size = New System.Drawing.Size(90, 18)
        Me.lblEiyouDesc2.TabIndex = 129
        Me.lblEiyouDesc2.Text = "主栄養価２"
        Me.lblEiyouDesc2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyouTanni2
        '
        Me.lblEiyouTanni2.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouTanni2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyouTanni2.Location = New System.Drawing.Point(152, 0)
        Me.lblEiyouTanni2.Name = "lblEiyouTanni2"
        Me.lblEiyouTanni2.Size = New System.Drawing.Size(40, 18)
        Me.lblEiyouTanni2.TabIndex = 133
        Me.lblEiyouTanni2.Text = "g"
        Me.lblEiyouTanni2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyoVal2
        '
        Me.lblEiyoVal2.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyoVal2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyoVal2.Location = New System.Drawing.Point(91, 0)
        Me.lblEiyoVal2.Name = "lblEiyoVal2"
        Me.lblEiyoVal2.Size = New System.Drawing.Size(65, 18)
        Me.lblEiyoVal2.TabIndex = 126
        Me.lblEiyoVal2.Text = "9990.00"
        Me.lblEiyoVal2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlPanelSub3
        '
        Me.pnlPanelSub3.Controls.Add(Me.lblEiyouDesc3)
        Me.pnlPanelSub3.Controls.Add(Me.lblEiyouTanni3)
        Me.pnlPanelSub3.Controls.Add(Me.lblEiyoVal3)
        Me.pnlPanelSub3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlPanelSub3.Location = New System.Drawing.Point(399, 3)
        Me.pnlPanelSub3.Name = "pnlPanelSub3"
        Me.pnlPanelSub3.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlPanelSub3.Size = New System.Drawing.Size(192, 21)
        Me.pnlPanelSub3.TabIndex = 150
        '
        'lblEiyouDesc3
        '
        Me.lblEiyouDesc3.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouDesc3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblEiyouDesc3.Location = New System.Drawing.Point(0, 0)
        Me.lblEiyouDesc3.Name = "lblEiyouDesc3"
        Me.lblEiyouDesc3.Size = New System.Drawing.Size(90, 18)
        Me.lblEiyouDesc3.TabIndex = 129
        Me.lblEiyouDesc3.Text = "主栄養価３"
        Me.lblEiyouDesc3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyouTanni3
        '
        Me.lblEiyouTanni3.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyouTanni3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyouTanni3.Location = New System.Drawing.Point(152, 0)
        Me.lblEiyouTanni3.Name = "lblEiyouTanni3"
        Me.lblEiyouTanni3.Size = New System.Drawing.Size(40, 18)
        Me.lblEiyouTanni3.TabIndex = 133
        Me.lblEiyouTanni3.Text = "kcal"
        Me.lblEiyouTanni3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEiyoVal3
        '
        Me.lblEiyoVal3.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyoVal3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEiyoVal3.Location = New System.Drawing.Point(91, 0)
        Me.lblEiyoVal3.Name = "lblEiyoVal3"
        Me.lblEiyoVal3.Size = New System.Drawing.Size(65, 18)
        Me.lblEiyoVal3.TabIndex = 126
        Me.lblEiyoVal3.Text = "9990.00"
        Me.lblEiyoVal3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'uscEiyokaMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "uscEiyokaMain"
        Me.Size = New System.Drawing.Size(594, 54)
        Me.flpFlowLayoutPanel.ResumeLayout(False)
        Me.pnlPanelSub4.ResumeLayout(False)
        Me.pnlPanelSub5.ResumeLayout(False)
        Me.pnlPanelSub6.ResumeLayout(False)
        Me.pnlPanelSub1.ResumeLayout(False)
        Me.pnlPanelSub2.ResumeLayout(False)
        Me.pnlPanelSub3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPanelSub1 As ComCalLib.pnlPanel
    Friend WithEvents lblEiyouTanni1 As ComCalLib.lblLabel
    Friend WithEvents lblEiyouDesc1 As ComCalLib.lblLabel
    Friend WithEvents lblEiyoVal1 As ComCalLib.lblLabel
    Friend WithEvents pnlPanelSub2 As ComCalLib.pnlPanel
    Friend WithEvents lblEiyouTanni2 As ComCalLib.lblLabel
    Friend WithEvents lblEiyouDesc2 As ComCalLib.lblLabel
    Friend WithEvents lblEiyoVal2 As ComCalLib.lblLabel
    Friend WithEvents pnlPanelSub3 As ComCalLib.pnlPanel
    Friend WithEvents lblEiyouTanni3 As ComCalLib.lblLabel
    Friend WithEvents lblEiyouDesc3 As ComCalLib.lblLabel
    Friend WithEvents lblEiyoVal3 As ComCalLib.lblLabel
    Friend WithEvents pnlPanelSub4 As ComCalLib.pnlPanel
    Friend WithEvents lblEiyouTanni4 As ComCalLib.lblLabel
    Friend WithEvents lblEiyouDesc4 As ComCalLib.lblLabel
    Friend WithEvents lblEiyoVal4 As ComCalLib.lblLabel
    Friend WithEvents pnlPanelSub5 As ComCalLib.pnlPanel
    Friend WithEvents lblEiyouTanni5 As ComCalLib.lblLabel
    Friend WithEvents lblEiyouDesc5 As ComCalLib.lblLabel
    Friend WithEvents lblEiyoVal5 As ComCalLib.lblLabel
    Friend WithEvents pnlPanelSub6 As ComCalLib.pnlPanel
    Friend WithEvents lblEiyouTanni6 As ComCalLib.lblLabel
    Friend WithEvents lblEiyouDesc6 As ComCalLib.lblLabel
    Friend WithEvents lblEiyoVal6 As ComCalLib.lblLabel

End Class
