<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComNum
    Inherits uscBaseOrg

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナに必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナに必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.nudNum = New ComCalLib.nudNumericUpDown()
        Me.pnlTani = New System.Windows.Forms.Panel()
        Me.lblTaniFrom = New System.Windows.Forms.Label()
        Me.lblLine = New System.Windows.Forms.Label()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        CType(Me.nudNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTani.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel
        '
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.pnlTani)
        Me.slcPanel.Panel2.Controls.Add(Me.nudNum)
        Me.slcPanel.Panel2.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.slcPanel.Size = New System.Drawing.Size(248, 27)
        '
        'nudNum
        '
        Me.nudNum.Dock = System.Windows.Forms.DockStyle.Left
        Me.nudNum.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.nudNum.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.nudNum.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudNum.InterceptArrowKeys = False
        Me.nudNum.Location = New System.Drawing.Point(0, 2)
        Me.nudNum.Name = "nudNum"
        Me.nudNum.Prp_Increment = 0!
        Me.nudNum.Prp_Kanma = True
        Me.nudNum.Size = New System.Drawing.Size(71, 23)
        Me.nudNum.TabIndex = 134
        Me.nudNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudNum.ThousandsSeparator = True
        '
        'pnlTani
        '
        Me.pnlTani.Controls.Add(Me.lblTaniFrom)
        Me.pnlTani.Controls.Add(Me.lblLine)
        Me.pnlTani.Location = New System.Drawing.Point(55, 2)
        Me.pnlTani.Name = "pnlTani"
        Me.pnlTani.Size = New System.Drawing.Size(66, 23)
        Me.pnlTani.TabIndex = 135
        '
        'lblTaniFrom
        '
        Me.lblTaniFrom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTaniFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTaniFrom.Location = New System.Drawing.Point(1, 0)
        Me.lblTaniFrom.Name = "lblTaniFrom"
        Me.lblTaniFrom.Size = New System.Drawing.Size(65, 23)
        Me.lblTaniFrom.TabIndex = 139
        Me.lblTaniFrom.Text = "単位"
        Me.lblTaniFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLine
        '
        Me.lblLine.BackColor = System.Drawing.Color.DarkGray
        Me.lblLine.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLine.Location = New System.Drawing.Point(0, 0)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(1, 23)
        Me.lblLine.TabIndex = 7
        '
        'uscComNum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComNum"
        Me.Size = New System.Drawing.Size(248, 27)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        CType(Me.nudNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTani.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents nudNum As ComCalLib.nudNumericUpDown
    Friend WithEvents pnlTani As System.Windows.Forms.Panel
    Private WithEvents lblTaniFrom As System.Windows.Forms.Label
    Friend WithEvents lblLine As System.Windows.Forms.Label
End Class
