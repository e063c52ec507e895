<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComMltSelTgl
    Inherits ComCalLib.uscBaseOrgPnl

    'Form는 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.flpFlpPnl = New ComCalLib.flpFlowLayoutPanel
        Me.tbnBtn1 = New ComCalLib.tbnToggleBtn
        Me.tbnBtn2 = New ComCalLib.tbnToggleBtn
        Me.tbnBtn3 = New ComCalLib.tbnToggleBtn
        Me.tbnBtn4 = New ComCalLib.tbnToggleBtn
        Me.tbnBtn5 = New ComCalLib.tbnToggleBtn
        Me.tbnBtn6 = New ComCalLib.tbnToggleBtn
        Me.tbnBtn7 = New ComCalLib.tbnToggleBtn
        Me.tbnBtn8 = New ComCalLib.tbnToggleBtn
        Me.tbnBtn9 = New ComCalLib.tbnToggleBtn
        Me.pnlPanel.SuspendLayout()
        Me.flpFlpPnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.flpFlpPnl)
        Me.pnlPanel.Size = New System.Drawing.Size(311, 94)
        '
        'flpFlpPnl
        '
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn1)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn2)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn3)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn4)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn5)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn6)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn7)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn8)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn9)
        Me.flpFlpPnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpFlpPnl.Location = New System.Drawing.Point(0, 0)
        Me.flpFlpPnl.Name = "flpFlpPnl"
        Me.flpFlpPnl.Size = New System.Drawing.Size(311, 94)
        Me.flpFlpPnl.TabIndex = 1
        '
        'tbnBtn1
        '
        Me.tbnBtn1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn1.Location = New System.Drawing.Point(0, 0)
        Me.tbnBtn1.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn1.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn1.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn1.Name = "tbnBtn1"
        Me.tbnBtn1.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn1.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn1.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn1.TabIndex = 118
        Me.tbnBtn1.Text = "Btn1"
        Me.tbnBtn1.UseVisualStyleBackColor = False
        '
        'tbnBtn2
        '
        Me.tbnBtn2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn2.Location = New System.Drawing.Point(100, 0)
        Me.tbnBtn2.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn2.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn2.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn2.Name = "tbnBtn2"
        Me.tbnBtn2.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn2.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn2.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn2.TabIndex = 119
        Me.tbnBtn2.Text = "Btn2"
        Me.tbnBtn2.UseVisualStyleBackColor = False
        '
        'tbnBtn3
        '
        Me.tbnBtn3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn3.Location = New System.Drawing.Point(200, 0)
        Me.tbnBtn3.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn3.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn3.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn3.Name = "tbnBtn3"
        Me.tbnBtn3.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn3.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn3.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn3.TabIndex = 120
        Me.tbnBtn3.Text = "Btn3"
        Me.tbnBtn3.UseVisualStyleBackColor = False
        '
        'tbnBtn4
        '
        Me.tbnBtn4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn4.Location = New System.Drawing.Point(0, 30)
        Me.tbnBtn4.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn4.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn4.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn4.Name = "tbnBtn4"
        Me.tbnBtn4.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn4.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn4.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn4.TabIndex = 121
        Me.tbnBtn4.Text = "Btn4"
        Me.tbnBtn4.UseVisualStyleBackColor = False
        '
        'tbnBtn5
        '
        Me.tbnBtn5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn5.Location = New System.Drawing.Point(100, 30)
        Me.tbnBtn5.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn5.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn5.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn5.Name = "tbnBtn5"
        Me.tbnBtn5.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn5.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn5.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn5.TabIndex = 122
        Me.tbnBtn5.Text = "Btn5"
        Me.tbnBtn5.UseVisualStyleBackColor = False
        '
        'tbnBtn6
        '
        Me.tbnBtn6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn6.Location = New System.Drawing.Point(200, 30)
        Me.tbnBtn6.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn6.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn6.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn6.Name = "tbnBtn6"
        Me.tbnBtn6.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn6.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn6.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn6.TabIndex = 123
        Me.tbnBtn6.Text = "Btn6"
        Me.tbnBtn6.UseVisualStyleBackColor = False
        '
        'tbnBtn7
        '
        Me.tbnBtn7.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn7.Location = New System.Drawing.Point(0, 60)
        Me.tbnBtn7.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn7.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn7.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn7.Name = "tbnBtn7"
        Me.tbnBtn7.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn7.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn7.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn7.TabIndex = 125
        Me.tbnBtn7.Text = "Btn7"
        Me.tbnBtn7.UseVisualStyleBackColor = False
        '
        'tbnBtn8
        '
        Me.tbnBtn8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn8.Location = New System.Drawing.Point(100, 60)
        Me.tbnBtn8.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn8.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn8.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn8.Name = "tbnBtn8"
        Me.tbnBtn8.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn8.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn8.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn8.TabIndex = 126
        Me.tbnBtn8.Text = "Btn8"
        Me.tbnBtn8.UseVisualStyleBackColor = False
        '
        'tbnBtn9
        '
        Me.tbnBtn9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbnBtn9.Location = New System.Drawing.Point(200, 60)
        Me.tbnBtn9.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn9.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn9.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn9.Name = "tbnBtn9"
        Me.tbnBtn9.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn9.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnBtn9.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn9.TabIndex = 127
        Me.tbnBtn9.Text = "Btn9"
        Me.tbnBtn9.UseVisualStyleBackColor = False
        '
        'uscComMltSelTgl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComMltSelTgl"
        Me.Size = New System.Drawing.Size(311, 94)
        Me.pnlPanel.ResumeLayout(False)
        Me.flpFlpPnl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flpFlpPnl As flpFlowLayoutPanel
    Friend WithEvents tbnBtn1 As tbnToggleBtn
    Friend WithEvents tbnBtn2 As tbnToggleBtn
    Friend WithEvents tbnBtn3 As tbnToggleBtn
    Friend WithEvents tbnBtn4 As tbnToggleBtn
    Friend WithEvents tbnBtn5 As tbnToggleBtn
    Friend WithEvents tbnBtn6 As tbnToggleBtn
    Friend WithEvents tbnBtn7 As tbnToggleBtn
    Friend WithEvents tbnBtn8 As tbnToggleBtn
    Friend WithEvents tbnBtn9 As tbnToggleBtn

End Class
