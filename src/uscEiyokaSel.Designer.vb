<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscEiyokaSel
    Inherits uscBaseOrgPnl

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscEiyokaSel))
        Me.ucpLabel = New ComCalLib.lblCornerLabel()
        Me.pnlDmy1 = New ComCalLib.pnlPanel()
        Me.lstEiyo = New System.Windows.Forms.ListBox()
        Me.btnEiyoChg = New ComCalLib.btnButton()
        Me.pnlDmy2 = New ComCalLib.pnlPanel()
        Me.pnlPanel.SuspendLayout
        Me.SuspendLayout
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.btnEiyoChg)
        Me.pnlPanel.Controls.Add(Me.pnlDmy2)
        Me.pnlPanel.Controls.Add(Me.lstEiyo)
        Me.pnlPanel.Controls.Add(Me.pnlDmy1)
        Me.pnlPanel.Controls.Add(Me.ucpLabel)
        Me.pnlPanel.Margin = New System.Windows.Forms.Padding(5)
        Me.pnlPanel.Size = New System.Drawing.Size(180, 302)
        '
        'ucpLabel
        '
        Me.ucpLabel.BackColor = System.Drawing.Color.Transparent
        Me.ucpLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucpLabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12!, System.Drawing.FontStyle.Bold)
        Me.ucpLabel.ForeColor = System.Drawing.Color.White
        Me.ucpLabel.Location = New System.Drawing.Point(0, 0)
        Me.ucpLabel.Margin = New System.Windows.Forms.Padding(7, 0, 7, 0)
        Me.ucpLabel.Name = "ucpLabel"
        Me.ucpLabel.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.ucpLabel.Size = New System.Drawing.Size(180, 22)
        Me.ucpLabel.TabIndex = 1
        Me.ucpLabel.Text = "出力栄養価"
        Me.ucpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlDmy1
        '
        Me.pnlDmy1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDmy1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12!)
        Me.pnlDmy1.Location = New System.Drawing.Point(0, 22)
        Me.pnlDmy1.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlDmy1.Name = "pnlDmy1"
        Me.pnlDmy1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlDmy1.Size = New System.Drawing.Size(180, 4)
        Me.pnlDmy1.TabIndex = 0
        '
        'lstEiyo
        '
        Me.lstEiyo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lstEiyo.FormattingEnabled = true
        Me.lstEiyo.ItemHeight = 16
        Me.lstEiyo.Location = New System.Drawing.Point(0, 26)
        Me.lstEiyo.Margin = New System.Windows.Forms.Padding(4)
        Me.lstEiyo.Name = "lstEiyo"
        Me.lstEiyo.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstEiyo.Size = New System.Drawing.Size(180, 244)
        Me.lstEiyo.TabIndex = 2
        Me.lstEiyo.TabStop = false
        '
        'btnEiyoChg
        '
        Me.btnEiyoChg.BackColor = System.Drawing.Color.Linen
        Me.btnEiyoChg.BackgroundImage = CType(resources.GetObject("btnEiyoChg.BackgroundImage"),System.Drawing.Image)
        Me.btnEiyoChg.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnEiyoChg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEiyoChg.Location = New System.Drawing.Point(0, 274)
        Me.btnEiyoChg.Margin = New System.Windows.Forms.Padding(4)
        Me.btnEiyoChg.MaximumSize = New System.Drawing.Size(180, 27)
        Me.btnEiyoChg.MinimumSize = New System.Drawing.Size(180, 27)
        Me.btnEiyoChg.Name = "btnEiyoChg"
        Me.btnEiyoChg.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w180h27
        Me.btnEiyoChg.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnEiyoChg.Size = New System.Drawing.Size(180, 27)
        Me.btnEiyoChg.TabIndex = 4
        Me.btnEiyoChg.Text = "出力栄養価設定"
        Me.btnEiyoChg.UseVisualStyleBackColor = false
        '
        'pnlDmy2
        '
        Me.pnlDmy2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDmy2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12!)
        Me.pnlDmy2.Location = New System.Drawing.Point(0, 270)
        Me.pnlDmy2.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlDmy2.Name = "pnlDmy2"
        Me.pnlDmy2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlDmy2.Size = New System.Drawing.Size(180, 4)
        Me.pnlDmy2.TabIndex = 3
        '
        'uscEiyokaSel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8!, 16!)
        Me.Name = "uscEiyokaSel"
        Me.Size = New System.Drawing.Size(180, 302)
        Me.pnlPanel.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents ucpLabel As ComCalLib.lblCornerLabel
    Friend WithEvents pnlDmy1 As ComCalLib.pnlPanel
    Private WithEvents lstEiyo As System.Windows.Forms.ListBox
    Friend WithEvents pnlDmy2 As ComCalLib.pnlPanel
    Private WithEvents btnEiyoChg As ComCalLib.btnButton
End Class
