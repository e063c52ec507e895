<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComChk
    Inherits uscBaseOrg

    'Component は dispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Component デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Component デザイナーで必要です。
    'Component デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkChkBox = New ComCalLib.chkCheckBox()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel
        '
        Me.slcPanel.Panel2.Controls.Add(Me.chkChkBox)
        Me.slcPanel.Size = New System.Drawing.Size(282, 26)
        '
        'chkChkBox
        '
        Me.chkChkBox.AutoSize = True
        Me.chkChkBox.Location = New System.Drawing.Point(20, 4)
        Me.chkChkBox.Name = "chkChkBox"
        Me.chkChkBox.Size = New System.Drawing.Size(99, 20)
        Me.chkChkBox.TabIndex = 8
        Me.chkChkBox.Text = "CheckBox1"
        Me.chkChkBox.UseVisualStyleBackColor = True
        '
        'uscComChk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComChk"
        Me.Size = New System.Drawing.Size(282, 26)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        Me.slcPanel.Panel2.PerformLayout()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents chkChkBox As chkCheckBox
End Class
