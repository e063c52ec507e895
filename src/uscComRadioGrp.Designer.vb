<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComRadioGrp
    Inherits ComCalLib.uscBaseOrg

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
        Me.rdoBtn5 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn4 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn2 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn3 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn1 = New ComCalLib.rdoRadioButton()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.rdoBtn5)
        Me.slcPanel.Panel2.Controls.Add(Me.rdoBtn4)
        Me.slcPanel.Panel2.Controls.Add(Me.rdoBtn2)
        Me.slcPanel.Panel2.Controls.Add(Me.rdoBtn3)
        Me.slcPanel.Panel2.Controls.Add(Me.rdoBtn1)
        Me.slcPanel.Size = New System.Drawing.Size(806, 29)
        '
        'rdoBtn5
        '
        Me.rdoBtn5.AutoSize = True
        Me.rdoBtn5.Location = New System.Drawing.Point(549, 3)
        Me.rdoBtn5.Name = "rdoBtn5"
        Me.rdoBtn5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn5.Size = New System.Drawing.Size(122, 20)
        Me.rdoBtn5.TabIndex = 111
        Me.rdoBtn5.TabStop = True
        Me.rdoBtn5.Text = "RadioButton5"
        '
        'rdoBtn4
        '
        Me.rdoBtn4.AutoSize = True
        Me.rdoBtn4.Location = New System.Drawing.Point(412, 3)
        Me.rdoBtn4.Name = "rdoBtn4"
        Me.rdoBtn4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn4.Size = New System.Drawing.Size(122, 20)
        Me.rdoBtn4.TabIndex = 110
        Me.rdoBtn4.TabStop = True
        Me.rdoBtn4.Text = "RadioButton4"
        '
        'rdoBtn2
        '
        Me.rdoBtn2.AutoSize = True
        Me.rdoBtn2.Location = New System.Drawing.Point(140, 3)
        Me.rdoBtn2.Name = "rdoBtn2"
        Me.rdoBtn2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn2.Size = New System.Drawing.Size(122, 20)
        Me.rdoBtn2.TabIndex = 108
        Me.rdoBtn2.TabStop = True
        Me.rdoBtn2.Text = "RadioButton2"
        '
        'rdoBtn3
        '
        Me.rdoBtn3.AutoSize = True
        Me.rdoBtn3.Location = New System.Drawing.Point(276, 3)
        Me.rdoBtn3.Name = "rdoBtn3"
        Me.rdoBtn3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn3.Size = New System.Drawing.Size(122, 20)
        Me.rdoBtn3.TabIndex = 109
        Me.rdoBtn3.TabStop = True
        Me.rdoBtn3.Text = "RadioButton3"
        '
        'rdoBtn1
        '
        Me.rdoBtn1.AutoSize = True
        Me.rdoBtn1.Location = New System.Drawing.Point(12, 3)
        Me.rdoBtn1.Name = "rdoBtn1"
        Me.rdoBtn1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn1.Size = New System.Drawing.Size(122, 20)
        Me.rdoBtn1.TabIndex = 107
        Me.rdoBtn1.TabStop = True
        Me.rdoBtn1.Text = "RadioButton1"
        '
        'uscComOrgRadioGrp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComOrgRadioGrp"
        Me.Size = New System.Drawing.Size(806, 29)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        Me.slcPanel.Panel2.PerformLayout()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rdoBtn5 As ComCalLib.rdoRadioButton
    Friend WithEvents rdoBtn4 As ComCalLib.rdoRadioButton
    Friend WithEvents rdoBtn2 As ComCalLib.rdoRadioButton
    Friend WithEvents rdoBtn3 As ComCalLib.rdoRadioButton
    Friend WithEvents rdoBtn1 As ComCalLib.rdoRadioButton

End Class
