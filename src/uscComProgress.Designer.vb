<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComProgress
    Inherits ComCalLib.uscBaseOrg

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscComProgress))
        Me.slcProgress = New ComCalLib.slcSplitContainer()
        Me.lblProgress = New ComCalLib.lblLabel()
        Me.prgPrintStatus = New ComCalLib.prgProgressBar()
        Me.btnAbort = New ComCalLib.btnButton()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        CType(Me.slcProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcProgress.Panel1.SuspendLayout()
        Me.slcProgress.Panel2.SuspendLayout()
        Me.slcProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel
        '
        Me.slcPanel.Panel2.Controls.Add(Me.slcProgress)
        Me.slcPanel.Size = New System.Drawing.Size(565, 49)
        '
        'slcProgress
        '
        Me.slcProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.slcProgress.IsSplitterFixed = True
        Me.slcProgress.Location = New System.Drawing.Point(0, 0)
        Me.slcProgress.Name = "slcProgress"
        '
        'slcProgress.Panel1
        '
        Me.slcProgress.Panel1.Controls.Add(Me.lblProgress)
        Me.slcProgress.Panel1.Controls.Add(Me.prgPrintStatus)
        '
        'slcProgress.Panel2
        '
        Me.slcProgress.Panel2.Controls.Add(Me.btnAbort)
        Me.slcProgress.Panel2MinSize = 100
        Me.slcProgress.Size = New System.Drawing.Size(436, 49)
        Me.slcProgress.SplitterDistance = 332
        Me.slcProgress.TabIndex = 0
        Me.slcProgress.TabStop = False
        '
        'lblProgress
        '
        Me.lblProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblProgress.ForeColor = System.Drawing.Color.Blue
        Me.lblProgress.Location = New System.Drawing.Point(0, 29)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(332, 20)
        Me.lblProgress.TabIndex = 125
        Me.lblProgress.Text = "XXXXプレビュー中"
        '
        'prgPrintStatus
        '
        Me.prgPrintStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.prgPrintStatus.Location = New System.Drawing.Point(0, 0)
        Me.prgPrintStatus.Margin = New System.Windows.Forms.Padding(4)
        Me.prgPrintStatus.Name = "prgPrintStatus"
        Me.prgPrintStatus.Size = New System.Drawing.Size(332, 26)
        Me.prgPrintStatus.TabIndex = 124
        '
        'btnAbort
        '
        Me.btnAbort.BackColor = System.Drawing.Color.Linen
        Me.btnAbort.BackgroundImage = CType(resources.GetObject("btnAbort.BackgroundImage"), System.Drawing.Image)
        Me.btnAbort.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAbort.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAbort.Location = New System.Drawing.Point(0, -1)
        Me.btnAbort.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAbort.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnAbort.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnAbort.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnAbort.Size = New System.Drawing.Size(100, 30)
        Me.btnAbort.TabIndex = 123
        Me.btnAbort.Text = "印刷中止"
        Me.btnAbort.UseVisualStyleBackColor = False
        '
        'uscComProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComProgress"
        Me.Size = New System.Drawing.Size(565, 49)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.slcProgress.Panel1.ResumeLayout(False)
        Me.slcProgress.Panel2.ResumeLayout(False)
        CType(Me.slcProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcProgress.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents slcProgress As slcSplitContainer
    Friend WithEvents btnAbort As btnButton
    Friend WithEvents lblProgress As lblLabel
    Friend WithEvents prgPrintStatus As prgProgressBar

End Class
