<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscShnCode
    Inherits uscBaseOrg

    'uscShnCode は、Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscShnCode))
        Me.uscGun = New ComCalLib.uscComNum()
        Me.lblHyphen1 = New ComCalLib.lblLabel()
        Me.uscCode = New ComCalLib.uscComNum()
        Me.lblHyphen2 = New ComCalLib.lblLabel()
        Me.txtEda = New ComCalLib.txtLengthTxt()
        Me.btnList = New ComCalLib.btnButton()
        Me.btnListDown = New ComCalLib.btnButton()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel
        '
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.txtEda)
        Me.slcPanel.Panel2.Controls.Add(Me.btnListDown)
        Me.slcPanel.Panel2.Controls.Add(Me.btnList)
        Me.slcPanel.Panel2.Controls.Add(Me.lblHyphen2)
        Me.slcPanel.Panel2.Controls.Add(Me.uscCode)
        Me.slcPanel.Panel2.Controls.Add(Me.lblHyphen1)
        Me.slcPanel.Panel2.Controls.Add(Me.uscGun)
        Me.slcPanel.Size = New System.Drawing.Size(423, 64)
        '
        'uscGun
        '
        Me.uscGun.BackColor = System.Drawing.Color.Transparent
        Me.uscGun.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscGun.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.uscGun.Location = New System.Drawing.Point(-4, 0)
        Me.uscGun.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGun.Name = "uscGun"
        Me.uscGun.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscGun.Prp_LblFontSize = 12.0!
        Me.uscGun.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscGun.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscGun.Prp_Text = "0"
        Me.uscGun.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscGun.Prp_VisibleLabel = False
        Me.uscGun.Size = New System.Drawing.Size(51, 27)
        Me.uscGun.TabIndex = 0
        '
        'lblHyphen1
        '
        Me.lblHyphen1.Location = New System.Drawing.Point(48, 3)
        Me.lblHyphen1.Name = "lblHyphen1"
        Me.lblHyphen1.Size = New System.Drawing.Size(24, 23)
        Me.lblHyphen1.TabIndex = 1
        Me.lblHyphen1.Text = "－"
        Me.lblHyphen1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uscCode
        '
        Me.uscCode.BackColor = System.Drawing.Color.Transparent
        Me.uscCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscCode.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.uscCode.Location = New System.Drawing.Point(70, 0)
        Me.uscCode.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCode.Name = "uscCode"
        Me.uscCode.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscCode.Prp_LblFontSize = 12.0!
        Me.uscCode.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 0})
        Me.uscCode.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscCode.Prp_Text = "0"
        Me.uscCode.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscCode.Prp_VisibleLabel = False
        Me.uscCode.Size = New System.Drawing.Size(51, 27)
        Me.uscCode.TabIndex = 1
        '
        'lblHyphen2
        '
        Me.lblHyphen2.Location = New System.Drawing.Point(122, 2)
        Me.lblHyphen2.Name = "lblHyphen2"
        Me.lblHyphen2.Size = New System.Drawing.Size(24, 23)
        Me.lblHyphen2.TabIndex = 3
        Me.lblHyphen2.Text = "－"
        Me.lblHyphen2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEda
        '
        Me.txtEda.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtEda.Location = New System.Drawing.Point(148, 2)
        Me.txtEda.Name = "txtEda"
        Me.txtEda.Prp_MaxByteLength = 1
        Me.txtEda.Size = New System.Drawing.Size(31, 23)
        Me.txtEda.TabIndex = 2
        Me.txtEda.Text = "A"
        Me.txtEda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnList
        '
        Me.btnList.BackColor = System.Drawing.Color.Linen
        Me.btnList.BackgroundImage = CType(resources.GetObject("btnList.BackgroundImage"), System.Drawing.Image)
        Me.btnList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnList.Location = New System.Drawing.Point(191, -1)
        Me.btnList.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnList.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnList.Name = "btnList"
        Me.btnList.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnList.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnList.Size = New System.Drawing.Size(100, 30)
        Me.btnList.TabIndex = 3
        Me.btnList.Text = "食品検索▼"
        Me.btnList.UseVisualStyleBackColor = False
        '
        'btnListDown
        '
        Me.btnListDown.BackColor = System.Drawing.Color.Linen
        Me.btnListDown.BackgroundImage = CType(resources.GetObject("btnListDown.BackgroundImage"), System.Drawing.Image)
        Me.btnListDown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnListDown.Location = New System.Drawing.Point(79, 28)
        Me.btnListDown.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnListDown.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnListDown.Name = "btnListDown"
        Me.btnListDown.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnListDown.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnListDown.Size = New System.Drawing.Size(100, 30)
        Me.btnListDown.TabIndex = 4
        Me.btnListDown.Text = "食品検索▼"
        Me.btnListDown.UseVisualStyleBackColor = False
        Me.btnListDown.Visible = False
        '
        'uscShnCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscShnCode"
        Me.Size = New System.Drawing.Size(423, 64)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        Me.slcPanel.Panel2.PerformLayout()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblHyphen1 As ComCalLib.lblLabel
    Friend WithEvents lblHyphen2 As ComCalLib.lblLabel
    Friend WithEvents btnList As ComCalLib.btnButton
    Friend WithEvents btnListDown As ComCalLib.btnButton
    Public WithEvents txtEda As ComCalLib.txtLengthTxt
    Public WithEvents uscGun As uscComNum
    Public WithEvents uscCode As uscComNum
End Class
