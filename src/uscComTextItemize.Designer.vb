<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComTextItemize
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
        Me.txtTxt1 = New ComCalLib.txtLengthTxt()
        Me.txtTxt2 = New ComCalLib.txtLengthTxt()
        Me.txtTxt3 = New ComCalLib.txtLengthTxt()
        Me.txtTxt4 = New ComCalLib.txtLengthTxt()
        Me.txtTxt5 = New ComCalLib.txtLengthTxt()
        Me.txtTxt6 = New ComCalLib.txtLengthTxt()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt6)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt5)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt4)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt3)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt2)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt1)
        Me.slcPanel.Size = New System.Drawing.Size(540, 26)
        '
        'txtTxt1
        '
        Me.txtTxt1.Location = New System.Drawing.Point(2, 1)
        Me.txtTxt1.Name = "txtTxt1"
        Me.txtTxt1.Prp_MaxByteLength = 6
        Me.txtTxt1.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt1.TabIndex = 0
        Me.txtTxt1.Text = "①②③"
        Me.txtTxt1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt2
        '
        Me.txtTxt2.Location = New System.Drawing.Point(70, 1)
        Me.txtTxt2.Name = "txtTxt2"
        Me.txtTxt2.Prp_MaxByteLength = 6
        Me.txtTxt2.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt2.TabIndex = 1
        Me.txtTxt2.Text = "①②③"
        Me.txtTxt2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt3
        '
        Me.txtTxt3.Location = New System.Drawing.Point(138, 1)
        Me.txtTxt3.Name = "txtTxt3"
        Me.txtTxt3.Prp_MaxByteLength = 6
        Me.txtTxt3.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt3.TabIndex = 2
        Me.txtTxt3.Text = "①②③"
        Me.txtTxt3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt4
        '
        Me.txtTxt4.Location = New System.Drawing.Point(206, 1)
        Me.txtTxt4.Name = "txtTxt4"
        Me.txtTxt4.Prp_MaxByteLength = 6
        Me.txtTxt4.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt4.TabIndex = 3
        Me.txtTxt4.Text = "①②③"
        Me.txtTxt4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt5
        '
        Me.txtTxt5.Location = New System.Drawing.Point(274, 1)
        Me.txtTxt5.Name = "txtTxt5"
        Me.txtTxt5.Prp_MaxByteLength = 6
        Me.txtTxt5.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt5.TabIndex = 4
        Me.txtTxt5.Text = "①②③"
        Me.txtTxt5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt6
        '
        Me.txtTxt6.Location = New System.Drawing.Point(342, 1)
        Me.txtTxt6.Name = "txtTxt6"
        Me.txtTxt6.Prp_MaxByteLength = 6
        Me.txtTxt6.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt6.TabIndex = 5
        Me.txtTxt6.Text = "ｻﾝﾌﾟﾙ"
        Me.txtTxt6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'uscComTextItemize
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComTextItemize"
        Me.Size = New System.Drawing.Size(540, 26)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        Me.slcPanel.Panel2.PerformLayout()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtTxt1 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt6 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt5 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt4 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt3 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt2 As ComCalLib.txtLengthTxt
End Class
