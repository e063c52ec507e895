<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscCheckGrpEx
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
        Me.flpFlpPnl = New ComCalLib.flpFlowLayoutPanel()
        Me.chkBtn20 = New ComCalLib.chkCheckBox()
        Me.chkBtn19 = New ComCalLib.chkCheckBox()
        Me.chkBtn18 = New ComCalLib.chkCheckBox()
        Me.chkBtn17 = New ComCalLib.chkCheckBox()
        Me.chkBtn16 = New ComCalLib.chkCheckBox()
        Me.chkBtn15 = New ComCalLib.chkCheckBox()
        Me.chkBtn14 = New ComCalLib.chkCheckBox()
        Me.chkBtn13 = New ComCalLib.chkCheckBox()
        Me.chkBtn12 = New ComCalLib.chkCheckBox()
        Me.chkBtn11 = New ComCalLib.chkCheckBox()
        Me.chkBtn10 = New ComCalLib.chkCheckBox()
        Me.chkBtn9 = New ComCalLib.chkCheckBox()
        Me.chkBtn8 = New ComCalLib.chkCheckBox()
        Me.chkBtn7 = New ComCalLib.chkCheckBox()
        Me.chkBtn6 = New ComCalLib.chkCheckBox()
        Me.chkBtn5 = New ComCalLib.chkCheckBox()
        Me.chkBtn4 = New ComCalLib.chkCheckBox()
        Me.chkBtn3 = New ComCalLib.chkCheckBox()
        Me.chkBtn2 = New ComCalLib.chkCheckBox()
        Me.chkBtn1 = New ComCalLib.chkCheckBox()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.flpFlpPnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel
        '
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.flpFlpPnl)
        Me.slcPanel.Size = New System.Drawing.Size(872, 100)
        '
        'flpFlpPnl
        '
        Me.flpFlpPnl.Controls.Add(Me.chkBtn1)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn2)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn3)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn4)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn5)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn6)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn7)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn8)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn9)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn10)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn11)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn12)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn13)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn14)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn15)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn16)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn17)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn18)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn19)
        Me.flpFlpPnl.Controls.Add(Me.chkBtn20)
        Me.flpFlpPnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpFlpPnl.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.flpFlpPnl.Location = New System.Drawing.Point(0, 0)
        Me.flpFlpPnl.Name = "flpFlpPnl"
        Me.flpFlpPnl.Size = New System.Drawing.Size(743, 100)
        Me.flpFlpPnl.TabIndex = 0
        '
        'chkBtn20
        '
        Me.chkBtn20.Location = New System.Drawing.Point(276, 71)
        Me.chkBtn20.Name = "chkBtn20"
        Me.chkBtn20.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn20.TabIndex = 20
        Me.chkBtn20.Text = "Check20"
        Me.chkBtn20.UseVisualStyleBackColor = True
        '
        'chkBtn19
        '
        Me.chkBtn19.Location = New System.Drawing.Point(185, 71)
        Me.chkBtn19.Name = "chkBtn19"
        Me.chkBtn19.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn19.TabIndex = 19
        Me.chkBtn19.Text = "Check19"
        Me.chkBtn19.UseVisualStyleBackColor = True
        '
        'chkBtn18
        '
        Me.chkBtn18.Location = New System.Drawing.Point(94, 71)
        Me.chkBtn18.Name = "chkBtn18"
        Me.chkBtn18.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn18.TabIndex = 18
        Me.chkBtn18.Text = "Check18"
        Me.chkBtn18.UseVisualStyleBackColor = True
        '
        'chkBtn17
        '
        Me.chkBtn17.Location = New System.Drawing.Point(3, 71)
        Me.chkBtn17.Name = "chkBtn17"
        Me.chkBtn17.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn17.TabIndex = 17
        Me.chkBtn17.Text = "Check17"
        Me.chkBtn17.UseVisualStyleBackColor = True
        '
        'chkBtn16
        '
        Me.chkBtn16.Location = New System.Drawing.Point(640, 37)
        Me.chkBtn16.Name = "chkBtn16"
        Me.chkBtn16.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn16.TabIndex = 16
        Me.chkBtn16.Text = "Check16"
        Me.chkBtn16.UseVisualStyleBackColor = True
        '
        'chkBtn15
        '
        Me.chkBtn15.Location = New System.Drawing.Point(549, 37)
        Me.chkBtn15.Name = "chkBtn15"
        Me.chkBtn15.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn15.TabIndex = 15
        Me.chkBtn15.Text = "Check15"
        Me.chkBtn15.UseVisualStyleBackColor = True
        '
        'chkBtn14
        '
        Me.chkBtn14.Location = New System.Drawing.Point(458, 37)
        Me.chkBtn14.Name = "chkBtn14"
        Me.chkBtn14.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn14.TabIndex = 14
        Me.chkBtn14.Text = "Check14"
        Me.chkBtn14.UseVisualStyleBackColor = True
        '
        'chkBtn13
        '
        Me.chkBtn13.Location = New System.Drawing.Point(367, 37)
        Me.chkBtn13.Name = "chkBtn13"
        Me.chkBtn13.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn13.TabIndex = 13
        Me.chkBtn13.Text = "Check13"
        Me.chkBtn13.UseVisualStyleBackColor = True
        '
        'chkBtn12
        '
        Me.chkBtn12.Location = New System.Drawing.Point(276, 37)
        Me.chkBtn12.Name = "chkBtn12"
        Me.chkBtn12.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn12.TabIndex = 12
        Me.chkBtn12.Text = "Check12"
        Me.chkBtn12.UseVisualStyleBackColor = True
        '
        'chkBtn11
        '
        Me.chkBtn11.Location = New System.Drawing.Point(185, 37)
        Me.chkBtn11.Name = "chkBtn11"
        Me.chkBtn11.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn11.TabIndex = 11
        Me.chkBtn11.Text = "Check11"
        Me.chkBtn11.UseVisualStyleBackColor = True
        '
        'chkBtn10
        '
        Me.chkBtn10.Location = New System.Drawing.Point(94, 37)
        Me.chkBtn10.Name = "chkBtn10"
        Me.chkBtn10.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn10.TabIndex = 10
        Me.chkBtn10.Text = "Check10"
        Me.chkBtn10.UseVisualStyleBackColor = True
        '
        'chkBtn9
        '
        Me.chkBtn9.Location = New System.Drawing.Point(3, 37)
        Me.chkBtn9.Name = "chkBtn9"
        Me.chkBtn9.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn9.TabIndex = 9
        Me.chkBtn9.Text = "Check9"
        Me.chkBtn9.UseVisualStyleBackColor = True
        '
        'chkBtn8
        '
        Me.chkBtn8.Location = New System.Drawing.Point(640, 3)
        Me.chkBtn8.Name = "chkBtn8"
        Me.chkBtn8.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn8.TabIndex = 8
        Me.chkBtn8.Text = "Check8"
        Me.chkBtn8.UseVisualStyleBackColor = True
        '
        'chkBtn7
        '
        Me.chkBtn7.Location = New System.Drawing.Point(549, 3)
        Me.chkBtn7.Name = "chkBtn7"
        Me.chkBtn7.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn7.TabIndex = 7
        Me.chkBtn7.Text = "Check7"
        Me.chkBtn7.UseVisualStyleBackColor = True
        '
        'chkBtn6
        '
        Me.chkBtn6.Location = New System.Drawing.Point(458, 3)
        Me.chkBtn6.Name = "chkBtn6"
        Me.chkBtn6.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn6.TabIndex = 6
        Me.chkBtn6.Text = "Check6"
        Me.chkBtn6.UseVisualStyleBackColor = True
        '
        'chkBtn5
        '
        Me.chkBtn5.Location = New System.Drawing.Point(367, 3)
        Me.chkBtn5.Name = "chkBtn5"
        Me.chkBtn5.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn5.TabIndex = 5
        Me.chkBtn5.Text = "Check5"
        Me.chkBtn5.UseVisualStyleBackColor = True
        '
        'chkBtn4
        '
        Me.chkBtn4.Location = New System.Drawing.Point(276, 3)
        Me.chkBtn4.Name = "chkBtn4"
        Me.chkBtn4.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn4.TabIndex = 4
        Me.chkBtn4.Text = "Check4"
        Me.chkBtn4.UseVisualStyleBackColor = True
        '
        'chkBtn3
        '
        Me.chkBtn3.Location = New System.Drawing.Point(185, 3)
        Me.chkBtn3.Name = "chkBtn3"
        Me.chkBtn3.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn3.TabIndex = 3
        Me.chkBtn3.Text = "Check3"
        Me.chkBtn3.UseVisualStyleBackColor = True
        '
        'chkBtn2
        '
        Me.chkBtn2.Location = New System.Drawing.Point(94, 3)
        Me.chkBtn2.Name = "chkBtn2"
        Me.chkBtn2.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn2.TabIndex = 2
        Me.chkBtn2.Text = "Check2"
        Me.chkBtn2.UseVisualStyleBackColor = True
        '
        'chkBtn1
        '
        Me.chkBtn1.Location = New System.Drawing.Point(3, 3)
        Me.chkBtn1.Name = "chkBtn1"
        Me.chkBtn1.Size = New System.Drawing.Size(85, 28)
        Me.chkBtn1.TabIndex = 1
        Me.chkBtn1.Text = "Check1"
        Me.chkBtn1.UseVisualStyleBackColor = True
        '
        'uscCheckGrpEx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscCheckGrpEx"
        Me.Size = New System.Drawing.Size(872, 100)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.flpFlpPnl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flpFlpPnl As ComCalLib.flpFlowLayoutPanel
    Friend WithEvents chkBtn1 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn2 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn3 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn4 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn5 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn6 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn7 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn8 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn9 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn10 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn11 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn12 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn13 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn14 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn15 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn16 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn17 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn18 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn19 As ComCalLib.chkCheckBox
    Friend WithEvents chkBtn20 As ComCalLib.chkCheckBox

End Class
