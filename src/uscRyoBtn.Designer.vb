Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscRyoBtn
    Inherits ComCalLib.uscBaseOrgPnl

    'UserControl はDispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscRyoBtn))
        Me.tbnRyo12 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo11 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo10 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo9 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo8 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo7 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo6 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo5 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo4 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo3 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo2 = New ComCalLib.tbnToggleBtn
        Me.tbnRyo1 = New ComCalLib.tbnToggleBtn
        Me.rdoSesshu12 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu11 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu10 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu9 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu8 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu7 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu6 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu5 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu4 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu3 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu2 = New ComCalLib.uscRadioGrpEx
        Me.rdoSesshu1 = New ComCalLib.uscRadioGrpEx
        Me.pnlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.tbnRyo12)
        Me.pnlPanel.Controls.Add(Me.tbnRyo11)
        Me.pnlPanel.Controls.Add(Me.tbnRyo10)
        Me.pnlPanel.Controls.Add(Me.tbnRyo9)
        Me.pnlPanel.Controls.Add(Me.tbnRyo8)
        Me.pnlPanel.Controls.Add(Me.tbnRyo7)
        Me.pnlPanel.Controls.Add(Me.tbnRyo6)
        Me.pnlPanel.Controls.Add(Me.tbnRyo5)
        Me.pnlPanel.Controls.Add(Me.tbnRyo4)
        Me.pnlPanel.Controls.Add(Me.tbnRyo3)
        Me.pnlPanel.Controls.Add(Me.tbnRyo2)
        Me.pnlPanel.Controls.Add(Me.tbnRyo1)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu12)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu11)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu10)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu9)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu8)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu7)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu6)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu5)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu4)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu3)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu2)
        Me.pnlPanel.Controls.Add(Me.rdoSesshu1)
        Me.pnlPanel.Size = New System.Drawing.Size(430, 552)
        '
        'tbnRyo12
        '
        Me.tbnRyo12.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo12.BackgroundImage = CType(resources.GetObject("tbnRyo12.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo12.Location = New System.Drawing.Point(9, 509)
        Me.tbnRyo12.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo12.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo12.Name = "tbnRyo12"
        Me.tbnRyo12.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo12.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo12.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo12.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo12.TabIndex = 23
        Me.tbnRyo12.Text = "料理１２"
        Me.tbnRyo12.UseVisualStyleBackColor = False
        '
        'tbnRyo11
        '
        Me.tbnRyo11.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo11.BackgroundImage = CType(resources.GetObject("tbnRyo11.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo11.Location = New System.Drawing.Point(9, 463)
        Me.tbnRyo11.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo11.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo11.Name = "tbnRyo11"
        Me.tbnRyo11.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo11.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo11.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo11.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo11.TabIndex = 21
        Me.tbnRyo11.Text = "料理１１"
        Me.tbnRyo11.UseVisualStyleBackColor = False
        '
        'tbnRyo10
        '
        Me.tbnRyo10.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo10.BackgroundImage = CType(resources.GetObject("tbnRyo10.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo10.Location = New System.Drawing.Point(9, 417)
        Me.tbnRyo10.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo10.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo10.Name = "tbnRyo10"
        Me.tbnRyo10.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo10.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo10.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo10.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo10.TabIndex = 19
        Me.tbnRyo10.Text = "料理１０"
        Me.tbnRyo10.UseVisualStyleBackColor = False
        '
        'tbnRyo9
        '
        Me.tbnRyo9.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo9.BackgroundImage = CType(resources.GetObject("tbnRyo9.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo9.Location = New System.Drawing.Point(9, 371)
        Me.tbnRyo9.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo9.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo9.Name = "tbnRyo9"
        Me.tbnRyo9.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo9.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo9.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo9.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo9.TabIndex = 17
        Me.tbnRyo9.Text = "料理９"
        Me.tbnRyo9.UseVisualStyleBackColor = False
        '
        'tbnRyo8
        '
        Me.tbnRyo8.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo8.BackgroundImage = CType(resources.GetObject("tbnRyo8.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo8.Location = New System.Drawing.Point(9, 325)
        Me.tbnRyo8.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo8.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo8.Name = "tbnRyo8"
        Me.tbnRyo8.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo8.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo8.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo8.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo8.TabIndex = 15
        Me.tbnRyo8.Text = "料理８"
        Me.tbnRyo8.UseVisualStyleBackColor = False
        '
        'tbnRyo7
        '
        Me.tbnRyo7.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo7.BackgroundImage = CType(resources.GetObject("tbnRyo7.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo7.Location = New System.Drawing.Point(9, 279)
        Me.tbnRyo7.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo7.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo7.Name = "tbnRyo7"
        Me.tbnRyo7.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo7.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo7.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo7.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo7.TabIndex = 13
        Me.tbnRyo7.Text = "料理７"
        Me.tbnRyo7.UseVisualStyleBackColor = False
        '
        'tbnRyo6
        '
        Me.tbnRyo6.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo6.BackgroundImage = CType(resources.GetObject("tbnRyo6.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo6.Location = New System.Drawing.Point(9, 233)
        Me.tbnRyo6.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo6.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo6.Name = "tbnRyo6"
        Me.tbnRyo6.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo6.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo6.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo6.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo6.TabIndex = 11
        Me.tbnRyo6.Text = "料理６"
        Me.tbnRyo6.UseVisualStyleBackColor = False
        '
        'tbnRyo5
        '
        Me.tbnRyo5.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo5.BackgroundImage = CType(resources.GetObject("tbnRyo5.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo5.Location = New System.Drawing.Point(9, 187)
        Me.tbnRyo5.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo5.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo5.Name = "tbnRyo5"
        Me.tbnRyo5.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo5.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo5.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo5.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo5.TabIndex = 9
        Me.tbnRyo5.Text = "料理５"
        Me.tbnRyo5.UseVisualStyleBackColor = False
        '
        'tbnRyo4
        '
        Me.tbnRyo4.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo4.BackgroundImage = CType(resources.GetObject("tbnRyo4.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo4.Location = New System.Drawing.Point(9, 141)
        Me.tbnRyo4.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo4.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo4.Name = "tbnRyo4"
        Me.tbnRyo4.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo4.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo4.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo4.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo4.TabIndex = 7
        Me.tbnRyo4.Text = "料理４"
        Me.tbnRyo4.UseVisualStyleBackColor = False
        '
        'tbnRyo3
        '
        Me.tbnRyo3.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo3.BackgroundImage = CType(resources.GetObject("tbnRyo3.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo3.Location = New System.Drawing.Point(9, 95)
        Me.tbnRyo3.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo3.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo3.Name = "tbnRyo3"
        Me.tbnRyo3.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo3.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo3.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo3.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo3.TabIndex = 5
        Me.tbnRyo3.Text = "料理３"
        Me.tbnRyo3.UseVisualStyleBackColor = False
        '
        'tbnRyo2
        '
        Me.tbnRyo2.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo2.BackgroundImage = CType(resources.GetObject("tbnRyo2.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo2.Location = New System.Drawing.Point(9, 49)
        Me.tbnRyo2.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo2.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo2.Name = "tbnRyo2"
        Me.tbnRyo2.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo2.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo2.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo2.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo2.TabIndex = 3
        Me.tbnRyo2.Text = "料理２"
        Me.tbnRyo2.UseVisualStyleBackColor = False
        '
        'tbnRyo1
        '
        Me.tbnRyo1.BackColor = System.Drawing.Color.Linen
        Me.tbnRyo1.BackgroundImage = CType(resources.GetObject("tbnRyo1.BackgroundImage"), System.Drawing.Image)
        Me.tbnRyo1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnRyo1.Location = New System.Drawing.Point(9, 3)
        Me.tbnRyo1.MaximumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo1.MinimumSize = New System.Drawing.Size(150, 40)
        Me.tbnRyo1.Name = "tbnRyo1"
        Me.tbnRyo1.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.tbnRyo1.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnRyo1.Prp_SelColor = ComCalLib.clsEnum.e_color.btn_sel
        Me.tbnRyo1.Size = New System.Drawing.Size(150, 40)
        Me.tbnRyo1.TabIndex = 1
        Me.tbnRyo1.Text = "料理１"
        Me.tbnRyo1.UseVisualStyleBackColor = False
        '
        'rdoSesshu12
        '
        Me.rdoSesshu12.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu12.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu12.Location = New System.Drawing.Point(149, 516)
        Me.rdoSesshu12.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu12.Name = "rdoSesshu12"
        Me.rdoSesshu12.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu12.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu12.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu12.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu12.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu12.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu12.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu12.Prp_LblFontSize = 12.0!
        Me.rdoSesshu12.Prp_VisibleLabel = False
        Me.rdoSesshu12.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu12.TabIndex = 24
        '
        'rdoSesshu11
        '
        Me.rdoSesshu11.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu11.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu11.Location = New System.Drawing.Point(149, 470)
        Me.rdoSesshu11.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu11.Name = "rdoSesshu11"
        Me.rdoSesshu11.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu11.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu11.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu11.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu11.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu11.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu11.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu11.Prp_LblFontSize = 12.0!
        Me.rdoSesshu11.Prp_VisibleLabel = False
        Me.rdoSesshu11.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu11.TabIndex = 22
        '
        'rdoSesshu10
        '
        Me.rdoSesshu10.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu10.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu10.Location = New System.Drawing.Point(149, 424)
        Me.rdoSesshu10.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu10.Name = "rdoSesshu10"
        Me.rdoSesshu10.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu10.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu10.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu10.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu10.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu10.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu10.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu10.Prp_LblFontSize = 12.0!
        Me.rdoSesshu10.Prp_VisibleLabel = False
        Me.rdoSesshu10.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu10.TabIndex = 20
        '
        'rdoSesshu9
        '
        Me.rdoSesshu9.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu9.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu9.Location = New System.Drawing.Point(149, 378)
        Me.rdoSesshu9.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu9.Name = "rdoSesshu9"
        Me.rdoSesshu9.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu9.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu9.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu9.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu9.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu9.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu9.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu9.Prp_LblFontSize = 12.0!
        Me.rdoSesshu9.Prp_VisibleLabel = False
        Me.rdoSesshu9.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu9.TabIndex = 18
        '
        'rdoSesshu8
        '
        Me.rdoSesshu8.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu8.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu8.Location = New System.Drawing.Point(149, 332)
        Me.rdoSesshu8.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu8.Name = "rdoSesshu8"
        Me.rdoSesshu8.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu8.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu8.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu8.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu8.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu8.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu8.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu8.Prp_LblFontSize = 12.0!
        Me.rdoSesshu8.Prp_VisibleLabel = False
        Me.rdoSesshu8.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu8.TabIndex = 16
        '
        'rdoSesshu7
        '
        Me.rdoSesshu7.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu7.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu7.Location = New System.Drawing.Point(149, 286)
        Me.rdoSesshu7.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu7.Name = "rdoSesshu7"
        Me.rdoSesshu7.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu7.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu7.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu7.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu7.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu7.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu7.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu7.Prp_LblFontSize = 12.0!
        Me.rdoSesshu7.Prp_VisibleLabel = False
        Me.rdoSesshu7.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu7.TabIndex = 14
        '
        'rdoSesshu6
        '
        Me.rdoSesshu6.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu6.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu6.Location = New System.Drawing.Point(149, 240)
        Me.rdoSesshu6.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu6.Name = "rdoSesshu6"
        Me.rdoSesshu6.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu6.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu6.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu6.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu6.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu6.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu6.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu6.Prp_LblFontSize = 12.0!
        Me.rdoSesshu6.Prp_VisibleLabel = False
        Me.rdoSesshu6.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu6.TabIndex = 12
        '
        'rdoSesshu5
        '
        Me.rdoSesshu5.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu5.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu5.Location = New System.Drawing.Point(149, 194)
        Me.rdoSesshu5.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu5.Name = "rdoSesshu5"
        Me.rdoSesshu5.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu5.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu5.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu5.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu5.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu5.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu5.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu5.Prp_LblFontSize = 12.0!
        Me.rdoSesshu5.Prp_VisibleLabel = False
        Me.rdoSesshu5.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu5.TabIndex = 10
        '
        'rdoSesshu4
        '
        Me.rdoSesshu4.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu4.Location = New System.Drawing.Point(149, 148)
        Me.rdoSesshu4.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu4.Name = "rdoSesshu4"
        Me.rdoSesshu4.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu4.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu4.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu4.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu4.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu4.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu4.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu4.Prp_LblFontSize = 12.0!
        Me.rdoSesshu4.Prp_VisibleLabel = False
        Me.rdoSesshu4.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu4.TabIndex = 8
        '
        'rdoSesshu3
        '
        Me.rdoSesshu3.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu3.Location = New System.Drawing.Point(149, 102)
        Me.rdoSesshu3.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu3.Name = "rdoSesshu3"
        Me.rdoSesshu3.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu3.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu3.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu3.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu3.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu3.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu3.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu3.Prp_LblFontSize = 12.0!
        Me.rdoSesshu3.Prp_VisibleLabel = False
        Me.rdoSesshu3.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu3.TabIndex = 6
        '
        'rdoSesshu2
        '
        Me.rdoSesshu2.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu2.Location = New System.Drawing.Point(149, 56)
        Me.rdoSesshu2.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu2.Name = "rdoSesshu2"
        Me.rdoSesshu2.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu2.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu2.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu2.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu2.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu2.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu2.Prp_LblFontSize = 12.0!
        Me.rdoSesshu2.Prp_VisibleLabel = False
        Me.rdoSesshu2.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu2.TabIndex = 4
        '
        'rdoSesshu1
        '
        Me.rdoSesshu1.BackColor = System.Drawing.Color.Transparent
        Me.rdoSesshu1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSesshu1.Location = New System.Drawing.Point(149, 10)
        Me.rdoSesshu1.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoSesshu1.Name = "rdoSesshu1"
        Me.rdoSesshu1.Prp_BtnSize = New System.Drawing.Size(60, 23)
        Me.rdoSesshu1.Prp_BtnTitle1 = "全部"
        Me.rdoSesshu1.Prp_BtnTitle2 = "1/3"
        Me.rdoSesshu1.Prp_BtnTitle3 = "1/2"
        Me.rdoSesshu1.Prp_BtnTitle4 = "2/3"
        Me.rdoSesshu1.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.rdoSesshu1.Prp_LblFontSize = 12.0!
        Me.rdoSesshu1.Prp_VisibleLabel = False
        Me.rdoSesshu1.Size = New System.Drawing.Size(288, 28)
        Me.rdoSesshu1.TabIndex = 2
        '
        'uscRyoBtn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscRyoBtn"
        Me.Size = New System.Drawing.Size(430, 552)
        Me.pnlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbnRyo12 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo11 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo10 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo9 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo8 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo7 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo6 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo5 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo4 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo3 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo2 As ComCalLib.tbnToggleBtn
    Friend WithEvents tbnRyo1 As ComCalLib.tbnToggleBtn
    Friend WithEvents rdoSesshu12 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu11 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu10 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu9 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu8 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu7 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu6 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu5 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu4 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu3 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu2 As ComCalLib.uscRadioGrpEx
    Friend WithEvents rdoSesshu1 As ComCalLib.uscRadioGrpEx

End Class
