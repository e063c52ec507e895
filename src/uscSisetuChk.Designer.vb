<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscSisetuChk
    Inherits ComCalLib.uscBaseOrg

    'コンポーネント デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャはコンポーネント デザイナーに必要です。
    'コンポーネント デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkSisetu3 = New ComCalLib.chkCheckBox()
        Me.chkSisetu1 = New ComCalLib.chkCheckBox()
        Me.chkSisetu4 = New ComCalLib.chkCheckBox()
        Me.chkSisetu2 = New ComCalLib.chkCheckBox()
        Me.chkSisetu0 = New ComCalLib.chkCheckBox()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCornerLabel
        '
        Me.lblTitle.Location = New System.Drawing.Point(0, 3)
        Me.lblTitle.Text = "枝  番"
        '
        'slcPanel
        '
        Me.slcPanel.Panel2.Controls.Add(Me.chkSisetu3)
        Me.slcPanel.Panel2.Controls.Add(Me.chkSisetu1)
        Me.slcPanel.Panel2.Controls.Add(Me.chkSisetu4)
        Me.slcPanel.Panel2.Controls.Add(Me.chkSisetu2)
        Me.slcPanel.Panel2.Controls.Add(Me.chkSisetu0)
        Me.slcPanel.Size = New System.Drawing.Size(580, 118)
        '
        'chkSisetu3
        '
        Me.chkSisetu3.AutoSize = True
        Me.chkSisetu3.Location = New System.Drawing.Point(5, 71)
        Me.chkSisetu3.Name = "chkSisetu3"
        Me.chkSisetu3.Size = New System.Drawing.Size(443, 20)
        Me.chkSisetu3.TabIndex = 4
        Me.chkSisetu3.Text = "4:12345678901234567890123456789012345678901234567890"
        Me.chkSisetu3.UseVisualStyleBackColor = True
        '
        'chkSisetu1
        '
        Me.chkSisetu1.AutoSize = True
        Me.chkSisetu1.Location = New System.Drawing.Point(5, 25)
        Me.chkSisetu1.Name = "chkSisetu1"
        Me.chkSisetu1.Size = New System.Drawing.Size(443, 20)
        Me.chkSisetu1.TabIndex = 2
        Me.chkSisetu1.Text = "2:12345678901234567890123456789012345678901234567890"
        Me.chkSisetu1.UseVisualStyleBackColor = True
        '
        'chkSisetu4
        '
        Me.chkSisetu4.AutoSize = True
        Me.chkSisetu4.Location = New System.Drawing.Point(5, 94)
        Me.chkSisetu4.Name = "chkSisetu4"
        Me.chkSisetu4.Size = New System.Drawing.Size(443, 20)
        Me.chkSisetu4.TabIndex = 5
        Me.chkSisetu4.Text = "5:12345678901234567890123456789012345678901234567890"
        Me.chkSisetu4.UseVisualStyleBackColor = True
        '
        'chkSisetu2
        '
        Me.chkSisetu2.AutoSize = True
        Me.chkSisetu2.Location = New System.Drawing.Point(5, 48)
        Me.chkSisetu2.Name = "chkSisetu2"
        Me.chkSisetu2.Size = New System.Drawing.Size(443, 20)
        Me.chkSisetu2.TabIndex = 3
        Me.chkSisetu2.Text = "3:12345678901234567890123456789012345678901234567890"
        Me.chkSisetu2.UseVisualStyleBackColor = True
        '
        'chkSisetu0
        '
        Me.chkSisetu0.AutoSize = True
        Me.chkSisetu0.Location = New System.Drawing.Point(5, 3)
        Me.chkSisetu0.Name = "chkSisetu0"
        Me.chkSisetu0.Size = New System.Drawing.Size(443, 20)
        Me.chkSisetu0.TabIndex = 1
        Me.chkSisetu0.Text = "1:12345678901234567890123456789012345678901234567890"
        Me.chkSisetu0.UseVisualStyleBackColor = True
        '
        'uscSisetuChk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscSisetuChk"
        Me.Prp_LblTitle = "枝  番"
        Me.Size = New System.Drawing.Size(580, 118)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        Me.slcPanel.Panel2.PerformLayout()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkSisetu0 As chkCheckBox
    Friend WithEvents chkSisetu2 As chkCheckBox
    Friend WithEvents chkSisetu4 As chkCheckBox
    Friend WithEvents chkSisetu1 As chkCheckBox
    Friend WithEvents chkSisetu3 As chkCheckBox

End Class
