<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscEdaChk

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
        Me.chkEda9 = New ComCalLib.chkCheckBox
        Me.chkEda7 = New ComCalLib.chkCheckBox
        Me.chkEda5 = New ComCalLib.chkCheckBox
        Me.chkEda3 = New ComCalLib.chkCheckBox
        Me.chkEda1 = New ComCalLib.chkCheckBox
        Me.chkEda8 = New ComCalLib.chkCheckBox
        Me.chkEda6 = New ComCalLib.chkCheckBox
        Me.chkEda4 = New ComCalLib.chkCheckBox
        Me.chkEda2 = New ComCalLib.chkCheckBox
        Me.chkEda0 = New ComCalLib.chkCheckBox
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(0, 3)
        Me.lblTitle.Text = "枝  番"
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda9)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda7)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda5)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda3)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda1)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda8)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda6)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda4)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda2)
        Me.slcPanel.Panel2.Controls.Add(Me.chkEda0)
        Me.slcPanel.Size = New System.Drawing.Size(830, 48)
        '
        'chkEda9
        '
        Me.chkEda9.AutoSize = True
        Me.chkEda9.Location = New System.Drawing.Point(541, 25)
        Me.chkEda9.Name = "chkEda9"
        Me.chkEda9.Size = New System.Drawing.Size(139, 20)
        Me.chkEda9.TabIndex = 10
        Me.chkEda9.Text = "9:12345678901X"
        Me.chkEda9.UseVisualStyleBackColor = True
        '
        'chkEda7
        '
        Me.chkEda7.AutoSize = True
        Me.chkEda7.Location = New System.Drawing.Point(407, 25)
        Me.chkEda7.Name = "chkEda7"
        Me.chkEda7.Size = New System.Drawing.Size(139, 20)
        Me.chkEda7.TabIndex = 8
        Me.chkEda7.Text = "8:12345678901X"
        Me.chkEda7.UseVisualStyleBackColor = True
        '
        'chkEda5
        '
        Me.chkEda5.AutoSize = True
        Me.chkEda5.Location = New System.Drawing.Point(273, 25)
        Me.chkEda5.Name = "chkEda5"
        Me.chkEda5.Size = New System.Drawing.Size(139, 20)
        Me.chkEda5.TabIndex = 6
        Me.chkEda5.Text = "7:12345678901X"
        Me.chkEda5.UseVisualStyleBackColor = True
        '
        'chkEda3
        '
        Me.chkEda3.AutoSize = True
        Me.chkEda3.Location = New System.Drawing.Point(139, 25)
        Me.chkEda3.Name = "chkEda3"
        Me.chkEda3.Size = New System.Drawing.Size(139, 20)
        Me.chkEda3.TabIndex = 4
        Me.chkEda3.Text = "6:12345678901X"
        Me.chkEda3.UseVisualStyleBackColor = True
        '
        'chkEda1
        '
        Me.chkEda1.AutoSize = True
        Me.chkEda1.Location = New System.Drawing.Point(5, 25)
        Me.chkEda1.Name = "chkEda1"
        Me.chkEda1.Size = New System.Drawing.Size(139, 20)
        Me.chkEda1.TabIndex = 2
        Me.chkEda1.Text = "5:12345678901X"
        Me.chkEda1.UseVisualStyleBackColor = True
        '
        'chkEda8
        '
        Me.chkEda8.AutoSize = True
        Me.chkEda8.Location = New System.Drawing.Point(541, 3)
        Me.chkEda8.Name = "chkEda8"
        Me.chkEda8.Size = New System.Drawing.Size(139, 20)
        Me.chkEda8.TabIndex = 9
        Me.chkEda8.Text = "4:12345678901X"
        Me.chkEda8.UseVisualStyleBackColor = True
        '
        'chkEda6
        '
        Me.chkEda6.AutoSize = True
        Me.chkEda6.Location = New System.Drawing.Point(407, 3)
        Me.chkEda6.Name = "chkEda6"
        Me.chkEda6.Size = New System.Drawing.Size(139, 20)
        Me.chkEda6.TabIndex = 7
        Me.chkEda6.Text = "3:12345678901X"
        Me.chkEda6.UseVisualStyleBackColor = True
        '
        'chkEda4
        '
        Me.chkEda4.AutoSize = True
        Me.chkEda4.Location = New System.Drawing.Point(273, 3)
        Me.chkEda4.Name = "chkEda4"
        Me.chkEda4.Size = New System.Drawing.Size(139, 20)
        Me.chkEda4.TabIndex = 5
        Me.chkEda4.Text = "2:12345678901X"
        Me.chkEda4.UseVisualStyleBackColor = True
        '
        'chkEda2
        '
        Me.chkEda2.AutoSize = True
        Me.chkEda2.Location = New System.Drawing.Point(139, 3)
        Me.chkEda2.Name = "chkEda2"
        Me.chkEda2.Size = New System.Drawing.Size(139, 20)
        Me.chkEda2.TabIndex = 3
        Me.chkEda2.Text = "1:12345678901X"
        Me.chkEda2.UseVisualStyleBackColor = True
        '
        'chkEda0
        '
        Me.chkEda0.AutoSize = True
        Me.chkEda0.Location = New System.Drawing.Point(5, 3)
        Me.chkEda0.Name = "chkEda0"
        Me.chkEda0.Size = New System.Drawing.Size(139, 20)
        Me.chkEda0.TabIndex = 1
        Me.chkEda0.Text = "0:12345678901X"
        Me.chkEda0.UseVisualStyleBackColor = True
        '
        'uscEdaChk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscEdaChk"
        Me.Prp_LblTitle = "枝  番"
        Me.Size = New System.Drawing.Size(830, 48)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        Me.slcPanel.Panel2.PerformLayout()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkEda0 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda2 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda8 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda6 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda4 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda1 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda9 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda7 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda5 As ComCalLib.chkCheckBox
    Friend WithEvents chkEda3 As ComCalLib.chkCheckBox

End Class
