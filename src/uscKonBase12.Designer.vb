<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscKonBase12
    Inherits ComCalLib.uscComBase12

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscKonBase12))
        Me.PnlPanel1 = New ComCalLib.pnlPanel()
        Me.btnListTo = New ComCalLib.btnButton()
        Me.btnListFrom = New ComCalLib.btnButton()
        Me.nudKonNoTo = New ComCalLib.nudNumericUpDown()
        Me.lblKara = New ComCalLib.lblLabel()
        Me.nudKonNoFrom = New ComCalLib.nudNumericUpDown()
        Me.pnlMain.SuspendLayout()
        Me.PnlPanel1.SuspendLayout()
        CType(Me.nudKonNoTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudKonNoFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Text = "基本番号"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.PnlPanel1)
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.pnlMain.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlMain.Size = New System.Drawing.Size(186, 54)
        Me.pnlMain.TabIndex = 0
        '
        'PnlPanel1
        '
        Me.PnlPanel1.Controls.Add(Me.btnListTo)
        Me.PnlPanel1.Controls.Add(Me.btnListFrom)
        Me.PnlPanel1.Controls.Add(Me.nudKonNoTo)
        Me.PnlPanel1.Controls.Add(Me.lblKara)
        Me.PnlPanel1.Controls.Add(Me.nudKonNoFrom)
        Me.PnlPanel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlPanel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.PnlPanel1.Location = New System.Drawing.Point(0, 1)
        Me.PnlPanel1.Name = "PnlPanel1"
        Me.PnlPanel1.Size = New System.Drawing.Size(169, 53)
        Me.PnlPanel1.TabIndex = 139
        '
        'btnListTo
        '
        Me.btnListTo.BackColor = System.Drawing.Color.Linen
        Me.btnListTo.BackgroundImage = CType(resources.GetObject("btnListTo.BackgroundImage"), System.Drawing.Image)
        Me.btnListTo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnListTo.Location = New System.Drawing.Point(88, 23)
        Me.btnListTo.MaximumSize = New System.Drawing.Size(75, 27)
        Me.btnListTo.MinimumSize = New System.Drawing.Size(75, 27)
        Me.btnListTo.Name = "btnListTo"
        Me.btnListTo.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w75h27
        Me.btnListTo.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnListTo.Size = New System.Drawing.Size(75, 27)
        Me.btnListTo.TabIndex = 8
        Me.btnListTo.Text = "一覧 ▼"
        Me.btnListTo.UseVisualStyleBackColor = False
        '
        'btnListFrom
        '
        Me.btnListFrom.BackColor = System.Drawing.Color.Linen
        Me.btnListFrom.BackgroundImage = CType(resources.GetObject("btnListFrom.BackgroundImage"), System.Drawing.Image)
        Me.btnListFrom.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnListFrom.Location = New System.Drawing.Point(0, 24)
        Me.btnListFrom.MaximumSize = New System.Drawing.Size(75, 27)
        Me.btnListFrom.MinimumSize = New System.Drawing.Size(75, 27)
        Me.btnListFrom.Name = "btnListFrom"
        Me.btnListFrom.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w75h27
        Me.btnListFrom.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnListFrom.Size = New System.Drawing.Size(75, 27)
        Me.btnListFrom.TabIndex = 6
        Me.btnListFrom.Text = "一覧 ▼"
        Me.btnListFrom.UseVisualStyleBackColor = False
        '
        'nudKonNoTo
        '
        Me.nudKonNoTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nudKonNoTo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.nudKonNoTo.InterceptArrowKeys = False
        Me.nudKonNoTo.Location = New System.Drawing.Point(88, 0)
        Me.nudKonNoTo.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudKonNoTo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudKonNoTo.Name = "nudKonNoTo"
        Me.nudKonNoTo.Size = New System.Drawing.Size(54, 23)
        Me.nudKonNoTo.TabIndex = 7
        Me.nudKonNoTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudKonNoTo.Value = New Decimal(New Integer() {99, 0, 0, 0})
        '
        'lblKara
        '
        Me.lblKara.Location = New System.Drawing.Point(58, 1)
        Me.lblKara.Name = "lblKara"
        Me.lblKara.Size = New System.Drawing.Size(34, 25)
        Me.lblKara.TabIndex = 5
        Me.lblKara.Text = "～"
        Me.lblKara.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nudKonNoFrom
        '
        Me.nudKonNoFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nudKonNoFrom.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.nudKonNoFrom.InterceptArrowKeys = False
        Me.nudKonNoFrom.Location = New System.Drawing.Point(0, 0)
        Me.nudKonNoFrom.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudKonNoFrom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudKonNoFrom.Name = "nudKonNoFrom"
        Me.nudKonNoFrom.Size = New System.Drawing.Size(54, 23)
        Me.nudKonNoFrom.TabIndex = 4
        Me.nudKonNoFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudKonNoFrom.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'uscKonBase12
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscKonBase12"
        Me.Size = New System.Drawing.Size(414, 54)
        Me.pnlMain.ResumeLayout(False)
        Me.PnlPanel1.ResumeLayout(False)
        CType(Me.nudKonNoTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudKonNoFrom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlPanel1 As pnlPanel
    Friend WithEvents btnListTo As btnButton
    Friend WithEvents btnListFrom As btnButton
    Private WithEvents nudKonNoTo As nudNumericUpDown
    Friend WithEvents lblKara As lblLabel
    Private WithEvents nudKonNoFrom As nudNumericUpDown
End Class
