<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComChkGrp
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
        Me.chkChk7 = New ComCalLib.chkCheckBox()
        Me.chkChk6 = New ComCalLib.chkCheckBox()
        Me.chkChk5 = New ComCalLib.chkCheckBox()
        Me.chkChk4 = New ComCalLib.chkCheckBox()
        Me.chkChk3 = New ComCalLib.chkCheckBox()
        Me.chkChk2 = New ComCalLib.chkCheckBox()
        Me.chkChk1 = New ComCalLib.chkCheckBox()
        Me.flpFlowLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'flpFlowLayoutPanel
        '
        Me.flpFlowLayoutPanel.Controls.Add(Me.chkChk1)
        Me.flpFlowLayoutPanel.Controls.Add(Me.chkChk2)
        Me.flpFlowLayoutPanel.Controls.Add(Me.chkChk3)
        Me.flpFlowLayoutPanel.Controls.Add(Me.chkChk4)
        Me.flpFlowLayoutPanel.Controls.Add(Me.chkChk5)
        Me.flpFlowLayoutPanel.Controls.Add(Me.chkChk6)
        Me.flpFlowLayoutPanel.Controls.Add(Me.chkChk7)
        Me.flpFlowLayoutPanel.Size = New System.Drawing.Size(406, 86)
        '
        'chkChk7
        '
        Me.chkChk7.AutoSize = True
        Me.chkChk7.Location = New System.Drawing.Point(3, 55)
        Me.chkChk7.Name = "chkChk7"
        Me.chkChk7.Size = New System.Drawing.Size(123, 20)
        Me.chkChk7.TabIndex = 1
        Me.chkChk7.Text = "ChkCheckBox1"
        Me.chkChk7.UseVisualStyleBackColor = True
        '
        'chkChk6
        '
        Me.chkChk6.AutoSize = True
        Me.chkChk6.Location = New System.Drawing.Point(261, 29)
        Me.chkChk6.Name = "chkChk6"
        Me.chkChk6.Size = New System.Drawing.Size(123, 20)
        Me.chkChk6.TabIndex = 2
        Me.chkChk6.Text = "ChkCheckBox1"
        Me.chkChk6.UseVisualStyleBackColor = True
        '
        'chkChk5
        '
        Me.chkChk5.AutoSize = True
        Me.chkChk5.Location = New System.Drawing.Point(132, 29)
        Me.chkChk5.Name = "chkChk5"
        Me.chkChk5.Size = New System.Drawing.Size(123, 20)
        Me.chkChk5.TabIndex = 3
        Me.chkChk5.Text = "ChkCheckBox1"
        Me.chkChk5.UseVisualStyleBackColor = True
        '
        'chkChk4
        '
        Me.chkChk4.AutoSize = True
        Me.chkChk4.Location = New System.Drawing.Point(3, 29)
        Me.chkChk4.Name = "chkChk4"
        Me.chkChk4.Size = New System.Drawing.Size(123, 20)
        Me.chkChk4.TabIndex = 4
        Me.chkChk4.Text = "ChkCheckBox1"
        Me.chkChk4.UseVisualStyleBackColor = True
        '
        'chkChk3
        '
        Me.chkChk3.AutoSize = True
        Me.chkChk3.Location = New System.Drawing.Point(261, 3)
        Me.chkChk3.Name = "chkChk3"
        Me.chkChk3.Size = New System.Drawing.Size(123, 20)
        Me.chkChk3.TabIndex = 9
        Me.chkChk3.Text = "ChkCheckBox1"
        Me.chkChk3.UseVisualStyleBackColor = True
        '
        'chkChk2
        '
        Me.chkChk2.AutoSize = True
        Me.chkChk2.Location = New System.Drawing.Point(132, 3)
        Me.chkChk2.Name = "chkChk2"
        Me.chkChk2.Size = New System.Drawing.Size(123, 20)
        Me.chkChk2.TabIndex = 12
        Me.chkChk2.Text = "ChkCheckBox6"
        Me.chkChk2.UseVisualStyleBackColor = True
        '
        'chkChk1
        '
        Me.chkChk1.AutoSize = True
        Me.chkChk1.Location = New System.Drawing.Point(3, 3)
        Me.chkChk1.Name = "chkChk1"
        Me.chkChk1.Size = New System.Drawing.Size(123, 20)
        Me.chkChk1.TabIndex = 13
        Me.chkChk1.Text = "ChkCheckBox1"
        Me.chkChk1.UseVisualStyleBackColor = True
        '
        'uscComChkGrp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComChkGrp"
        Me.Size = New System.Drawing.Size(406, 86)
        Me.flpFlowLayoutPanel.ResumeLayout(False)
        Me.flpFlowLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkChk1 As ComCalLib.chkCheckBox
    Friend WithEvents chkChk2 As ComCalLib.chkCheckBox
    Friend WithEvents chkChk3 As ComCalLib.chkCheckBox
    Friend WithEvents chkChk4 As ComCalLib.chkCheckBox
    Friend WithEvents chkChk5 As ComCalLib.chkCheckBox
    Friend WithEvents chkChk6 As ComCalLib.chkCheckBox
    Friend WithEvents chkChk7 As ComCalLib.chkCheckBox

End Class
