<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComDateFromTo
    Inherits ComCalLib.uscBaseOrg

    'Form は Dispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.slcSplitFrom = New ComCalLib.slcSplitContainer
        Me.uscDateFrom = New ComCalLib.uscBaseDate
        Me.slcSplitTo = New ComCalLib.slcSplitContainer
        Me.lblKara = New ComCalLib.lblLabel
        Me.uscDateTo = New ComCalLib.uscBaseDate
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        CType(Me.slcSplitFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcSplitFrom.Panel1.SuspendLayout()
        Me.slcSplitFrom.Panel2.SuspendLayout()
        Me.slcSplitFrom.SuspendLayout()
        CType(Me.slcSplitTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcSplitTo.Panel1.SuspendLayout()
        Me.slcSplitTo.Panel2.SuspendLayout()
        Me.slcSplitTo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Text = "日　付"
        '
        'slcPanel
        '
        Me.slcPanel.Dock = System.Windows.Forms.DockStyle.None
        '
        'slcPanel.Panel1
        '
        Me.slcPanel.Panel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.slcSplitFrom)
        Me.slcPanel.Panel2MinSize = 0
        Me.slcPanel.Size = New System.Drawing.Size(700, 58)
        Me.slcPanel.TabIndex = 0
        '
        'slcSplitFrom
        '
        Me.slcSplitFrom.IsSplitterFixed = True
        Me.slcSplitFrom.Location = New System.Drawing.Point(0, 0)
        Me.slcSplitFrom.Name = "slcSplitFrom"
        '
        'slcSplitFrom.Panel1
        '
        Me.slcSplitFrom.Panel1.Controls.Add(Me.uscDateFrom)
        Me.slcSplitFrom.Panel1MinSize = 255
        '
        'slcSplitFrom.Panel2
        '
        Me.slcSplitFrom.Panel2.Controls.Add(Me.slcSplitTo)
        Me.slcSplitFrom.Panel2MinSize = 5
        Me.slcSplitFrom.Size = New System.Drawing.Size(560, 58)
        Me.slcSplitFrom.SplitterDistance = 255
        Me.slcSplitFrom.SplitterWidth = 2
        Me.slcSplitFrom.TabIndex = 1
        Me.slcSplitFrom.TabStop = False
        '
        'uscDateFrom
        '
        Me.uscDateFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscDateFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDateFrom.Location = New System.Drawing.Point(0, 1)
        Me.uscDateFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDateFrom.Name = "uscDateFrom"
        Me.uscDateFrom.Prp_Date = New Date(2012, 1, 1, 0, 0, 0, 0)
        Me.uscDateFrom.Prp_VisibleWeek = False
        Me.uscDateFrom.Size = New System.Drawing.Size(250, 56)
        Me.uscDateFrom.TabIndex = 0
        '
        'slcSplitTo
        '
        Me.slcSplitTo.IsSplitterFixed = True
        Me.slcSplitTo.Location = New System.Drawing.Point(0, 0)
        Me.slcSplitTo.Name = "slcSplitTo"
        '
        'slcSplitTo.Panel1
        '
        Me.slcSplitTo.Panel1.Controls.Add(Me.lblKara)
        Me.slcSplitTo.Panel1MinSize = 0
        '
        'slcSplitTo.Panel2
        '
        Me.slcSplitTo.Panel2.Controls.Add(Me.uscDateTo)
        Me.slcSplitTo.Panel2MinSize = 0
        Me.slcSplitTo.Size = New System.Drawing.Size(290, 58)
        Me.slcSplitTo.SplitterDistance = 28
        Me.slcSplitTo.SplitterWidth = 2
        Me.slcSplitTo.TabIndex = 1
        Me.slcSplitTo.TabStop = False
        '
        'lblKara
        '
        Me.lblKara.Location = New System.Drawing.Point(0, 2)
        Me.lblKara.Name = "lblKara"
        Me.lblKara.Size = New System.Drawing.Size(30, 25)
        Me.lblKara.TabIndex = 1
        Me.lblKara.Text = "～"
        Me.lblKara.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscDateTo
        '
        Me.uscDateTo.BackColor = System.Drawing.Color.Transparent
        Me.uscDateTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDateTo.Location = New System.Drawing.Point(6, 1)
        Me.uscDateTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDateTo.Name = "uscDateTo"
        Me.uscDateTo.Prp_Date = New Date(2012, 1, 1, 0, 0, 0, 0)
        Me.uscDateTo.Prp_VisibleWeek = False
        Me.uscDateTo.Size = New System.Drawing.Size(250, 56)
        Me.uscDateTo.TabIndex = 0
        '
        'uscComDateFromTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComDateFromTo"
        Me.Size = New System.Drawing.Size(700, 58)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.slcSplitFrom.Panel1.ResumeLayout(False)
        Me.slcSplitFrom.Panel2.ResumeLayout(False)
        CType(Me.slcSplitFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcSplitFrom.ResumeLayout(False)
        Me.slcSplitTo.Panel1.ResumeLayout(False)
        Me.slcSplitTo.Panel2.ResumeLayout(False)
        CType(Me.slcSplitTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcSplitTo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents slcSplitFrom As slcSplitContainer
    Friend WithEvents uscDateFrom As uscBaseDate
    Friend WithEvents slcSplitTo As slcSplitContainer
    Friend WithEvents lblKara As lblLabel
    Friend WithEvents uscDateTo As uscBaseDate

End Class
