<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComTextItemizeEx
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

    'メモ: 以下のプロシージャは、Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtTxt1 = New ComCalLib.txtLengthTxt()
        Me.txtTxt2 = New ComCalLib.txtLengthTxt()
        Me.txtTxt3 = New ComCalLib.txtLengthTxt()
        Me.txtTxt4 = New ComCalLib.txtLengthTxt()
        Me.txtTxt5 = New ComCalLib.txtLengthTxt()
        Me.txtTxt6 = New ComCalLib.txtLengthTxt()
        Me.txtTxt7 = New ComCalLib.txtLengthTxt()
        Me.txtTxt8 = New ComCalLib.txtLengthTxt()
        Me.txtTxt9 = New ComCalLib.txtLengthTxt()
        Me.txtTxt10 = New ComCalLib.txtLengthTxt()
        Me.txtTxt11 = New ComCalLib.txtLengthTxt()
        Me.txtTxt12 = New ComCalLib.txtLengthTxt()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel
        '
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt12)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt11)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt10)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt9)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt8)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt7)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt6)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt5)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt4)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt3)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt2)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTxt1)
        Me.slcPanel.Size = New System.Drawing.Size(950, 26)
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
        'txtTxt7
        '
        Me.txtTxt7.Location = New System.Drawing.Point(410, 1)
        Me.txtTxt7.Name = "txtTxt7"
        Me.txtTxt7.Prp_MaxByteLength = 6
        Me.txtTxt7.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt7.TabIndex = 6
        Me.txtTxt7.Text = "ｻﾝﾌﾟﾙ"
        Me.txtTxt7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt8
        '
        Me.txtTxt8.Location = New System.Drawing.Point(478, 1)
        Me.txtTxt8.Name = "txtTxt8"
        Me.txtTxt8.Prp_MaxByteLength = 6
        Me.txtTxt8.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt8.TabIndex = 7
        Me.txtTxt8.Text = "ｻﾝﾌﾟﾙ"
        Me.txtTxt8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt9
        '
        Me.txtTxt9.Location = New System.Drawing.Point(546, 1)
        Me.txtTxt9.Name = "txtTxt9"
        Me.txtTxt9.Prp_MaxByteLength = 6
        Me.txtTxt9.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt9.TabIndex = 8
        Me.txtTxt9.Text = "ｻﾝﾌﾟﾙ"
        Me.txtTxt9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt10
        '
        Me.txtTxt10.Location = New System.Drawing.Point(613, 1)
        Me.txtTxt10.Name = "txtTxt10"
        Me.txtTxt10.Prp_MaxByteLength = 6
        Me.txtTxt10.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt10.TabIndex = 9
        Me.txtTxt10.Text = "ｻﾝﾌﾟﾙ"
        Me.txtTxt10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt11
        '
        Me.txtTxt11.Location = New System.Drawing.Point(680, 1)
        Me.txtTxt11.Name = "txtTxt11"
        Me.txtTxt11.Prp_MaxByteLength = 6
        Me.txtTxt11.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt11.TabIndex = 10
        Me.txtTxt11.Text = "ｻﾝﾌﾟﾙ"
        Me.txtTxt11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTxt12
        '
        Me.txtTxt12.Location = New System.Drawing.Point(747, 1)
        Me.txtTxt12.Name = "txtTxt12"
        Me.txtTxt12.Prp_MaxByteLength = 6
        Me.txtTxt12.Size = New System.Drawing.Size(62, 23)
        Me.txtTxt12.TabIndex = 11
        Me.txtTxt12.Text = "ｻﾝﾌﾟﾙ"
        Me.txtTxt12.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'uscComTextItemizeEx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComTextItemizeEx"
        Me.Size = New System.Drawing.Size(950, 26)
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
    Friend WithEvents txtTxt7 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt12 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt11 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt10 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt9 As ComCalLib.txtLengthTxt
    Friend WithEvents txtTxt8 As ComCalLib.txtLengthTxt
End Class
