Partial Class frmBaseEditShn
    Inherits frmBaseEditOrg

    '注意: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditShn))
        Me.pnlSerch = New System.Windows.Forms.Panel
        Me.uscShnCode = New ComCalLib.uscShnCode
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.LblCornerLabel2 = New ComCalLib.lblCornerLabel
        Me.LblCornerLabel1 = New ComCalLib.lblCornerLabel
        Me.lblShnksi = New ComCalLib.lblLabel
        Me.lblSyuho = New ComCalLib.lblLabel
        Me.lblShiharai = New ComCalLib.lblLabel
        Me.btnShiharai = New ComCalLib.btnButton
        Me.uscShiharai = New ComCalLib.uscComNum12
        Me.btnShnksi = New ComCalLib.btnButton
        Me.uscShnksi = New ComCalLib.uscComNum12
        Me.btnSyuho = New ComCalLib.btnButton
        Me.uscSyuho = New ComCalLib.uscComNum12
        Me.uscSixshn = New ComCalLib.uscComCmb
        Me.uscHaiki = New ComCalLib.uscComNum12
        Me.uscModoshi = New ComCalLib.uscComNum12
        Me.lblFukugou = New ComCalLib.lblLabel
        Me.btnFukugo = New ComCalLib.btnButton
        Me.UcpCornerLabel6 = New ComCalLib.lblCornerLabel
        Me.lblSanchi = New ComCalLib.lblLabel
        Me.btnSanchi = New ComCalLib.btnButton
        Me.uscSanchi = New ComCalLib.uscComNum12
        Me.chkFlag = New ComCalLib.chkCheckBox
        Me.chkHozonFlag = New ComCalLib.chkCheckBox
        Me.chkKokuFlag = New ComCalLib.chkCheckBox
        Me.chkKomugiFlag = New ComCalLib.chkCheckBox
        Me.uscKanriCode = New ComCalLib.uscComText
        Me.uscKikaku = New ComCalLib.uscComText
        Me.uscShnNameHiragana = New ComCalLib.uscComText
        Me.uscShnNameKondate = New ComCalLib.uscComText
        Me.uscShnNameSyuho = New ComCalLib.uscComText
        Me.uscShnNameYobina = New ComCalLib.uscComText
        Me.pnlShnMove = New System.Windows.Forms.Panel
        Me.btnFront = New ComCalLib.btnButton
        Me.btnNext = New ComCalLib.btnButton
        Me.UcpCornerLabel28 = New ComCalLib.lblCornerLabel
        Me.pnlHatyu = New System.Windows.Forms.Panel
        Me.uscHachu1 = New ComCalLib.uscComCmb
        Me.uscHachu2 = New ComCalLib.uscComCmb
        Me.lblGyosya = New ComCalLib.lblLabel
        Me.uscNouhinShitei = New ComCalLib.uscComCmb
        Me.uscKazeiKbn = New ComCalLib.uscComCmb
        Me.uscHachuKbn = New ComCalLib.uscComCmb
        Me.LblLabel2 = New ComCalLib.lblLabel
        Me.uscHachuTani = New ComCalLib.uscComCmb
        Me.btnGyosya = New ComCalLib.btnButton
        Me.uscGyosya = New ComCalLib.uscComNum12
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlTani = New System.Windows.Forms.Panel
        Me.uscUnit1 = New ComCalLib.uscComUnit
        Me.Label2 = New System.Windows.Forms.Label
        Me.BtnButton1 = New ComCalLib.btnButton
        Me.btnDelete = New ComCalLib.btnButton
        Me.tabMain = New ComCalLib.tabTabControl
        Me.tabPage1 = New System.Windows.Forms.TabPage
        Me.tabPage2 = New System.Windows.Forms.TabPage
        Me.uscEiyokaList = New ComCalLib.uscEiyokaList
        Me.tabPage3 = New System.Windows.Forms.TabPage
        Me.uscAllergyList = New ComCalLib.uscAllergyList
        Me.lblSeibun = New ComCalLib.lblLabel
        Me.lblSeiMsg = New ComCalLib.lblLabel
        Me.pnlAllergyGuide = New ComCalLib.pnlPanel
        Me.lblAllergy2 = New ComCalLib.lblLabel
        Me.lblAllergy1 = New ComCalLib.lblLabel
        Me.uscZeirituKbn = New ComCalLib.uscComCmb
        Me.pnlEdit.SuspendLayout()
        Me.pnlSerch.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlShnMove.SuspendLayout()
        Me.pnlHatyu.SuspendLayout()
        Me.pnlTani.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabPage1.SuspendLayout()
        Me.tabPage2.SuspendLayout()
        Me.tabPage3.SuspendLayout()
        Me.pnlAllergyGuide.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.tabMain)
        Me.pnlEdit.Controls.Add(Me.pnlMain)
        Me.pnlEdit.Location = New System.Drawing.Point(8, 78)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 568)
        Me.pnlEdit.TabIndex = 0
        '
        'btnUpdate
        '
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New System.Drawing.Point(480, 650)
        Me.btnUpdate.TabIndex = 3
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(463, 39)
        Me.btnRead.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnRead.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnRead.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnRead.Size = New System.Drawing.Size(120, 30)
        Me.btnRead.TabIndex = 1
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(607, 650)
        Me.btnSelect.TabIndex = 4
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 6
        '
        'pnlSerch
        '
        Me.pnlSerch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSerch.Controls.Add(Me.uscShnCode)
        Me.pnlSerch.Location = New System.Drawing.Point(12, 32)
        Me.pnlSerch.Name = "pnlSerch"
        Me.pnlSerch.Size = New System.Drawing.Size(584, 41)
        Me.pnlSerch.TabIndex = 0
        '
        'uscShnCode
        '
        Me.uscShnCode.BackColor = System.Drawing.Color.Transparent
        Me.uscShnCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnCode.Location = New System.Drawing.Point(19, 7)
        Me.uscShnCode.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnCode.Name = "uscShnCode"
        Me.uscShnCode.Prp_LblTitle = "食品コード"
        Me.uscShnCode.Prp_uscCodeValue = CType(0, Long)
        Me.uscShnCode.Prp_uscEdaValue = "_"
        Me.uscShnCode.Prp_uscGunValue = 0
        Me.uscShnCode.Size = New System.Drawing.Size(427, 29)
        Me.uscShnCode.TabIndex = 0
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMain.Controls.Add(Me.LblCornerLabel2)
        Me.pnlMain.Controls.Add(Me.LblCornerLabel1)
        Me.pnlMain.Controls.Add(Me.lblShnksi)
        Me.pnlMain.Controls.Add(Me.lblSyuho)
        Me.pnlMain.Controls.Add(Me.lblShiharai)
        Me.pnlMain.Controls.Add(Me.btnShiharai)
        Me.pnlMain.Controls.Add(Me.uscShiharai)
        Me.pnlMain.Controls.Add(Me.btnShnksi)
        Me.pnlMain.Controls.Add(Me.uscShnksi)
        Me.pnlMain.Controls.Add(Me.btnSyuho)
        Me.pnlMain.Controls.Add(Me.uscSyuho)
        Me.pnlMain.Controls.Add(Me.uscSixshn)
        Me.pnlMain.Controls.Add(Me.uscHaiki)
        Me.pnlMain.Controls.Add(Me.uscModoshi)
        Me.pnlMain.Controls.Add(Me.lblFukugou)
        Me.pnlMain.Controls.Add(Me.btnFukugo)
        Me.pnlMain.Controls.Add(Me.UcpCornerLabel6)
        Me.pnlMain.Controls.Add(Me.lblSanchi)
        Me.pnlMain.Controls.Add(Me.btnSanchi)
        Me.pnlMain.Controls.Add(Me.uscSanchi)
        Me.pnlMain.Controls.Add(Me.chkFlag)
        Me.pnlMain.Controls.Add(Me.chkHozonFlag)
        Me.pnlMain.Controls.Add(Me.chkKokuFlag)
        Me.pnlMain.Controls.Add(Me.chkKomugiFlag)
        Me.pnlMain.Controls.Add(Me.uscKanriCode)
        Me.pnlMain.Controls.Add(Me.uscKikaku)
        Me.pnlMain.Controls.Add(Me.uscShnNameHiragana)
        Me.pnlMain.Controls.Add(Me.uscShnNameKondate)
        Me.pnlMain.Controls.Add(Me.uscShnNameSyuho)
        Me.pnlMain.Controls.Add(Me.uscShnNameYobina)
        Me.pnlMain.Location = New System.Drawing.Point(4, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(992, 187)
        Me.pnlMain.TabIndex = 0
        '
        'LblCornerLabel2
        '
        Me.LblCornerLabel2.BackColor = System.Drawing.Color.Transparent
        Me.LblCornerLabel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel2.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel2.Location = New System.Drawing.Point(814, 65)
        Me.LblCornerLabel2.Name = "LblCornerLabel2"
        Me.LblCornerLabel2.Size = New System.Drawing.Size(81, 26)
        Me.LblCornerLabel2.TabIndex = 30
        Me.LblCornerLabel2.Text = "廃棄率"
        Me.LblCornerLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblCornerLabel1
        '
        Me.LblCornerLabel1.BackColor = System.Drawing.Color.Transparent
        Me.LblCornerLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel1.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel1.Location = New System.Drawing.Point(814, 36)
        Me.LblCornerLabel1.Name = "LblCornerLabel1"
        Me.LblCornerLabel1.Size = New System.Drawing.Size(81, 26)
        Me.LblCornerLabel1.TabIndex = 29
        Me.LblCornerLabel1.Text = "戻し率"
        Me.LblCornerLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblShnksi
        '
        Me.lblShnksi.Location = New System.Drawing.Point(671, 68)
        Me.lblShnksi.Name = "lblShnksi"
        Me.lblShnksi.Size = New System.Drawing.Size(125, 21)
        Me.lblShnksi.TabIndex = 28
        Me.lblShnksi.Text = "１２３４５６７"
        '
        'lblSyuho
        '
        Me.lblSyuho.Location = New System.Drawing.Point(671, 39)
        Me.lblSyuho.Name = "lblSyuho"
        Me.lblSyuho.Size = New System.Drawing.Size(125, 21)
        Me.lblSyuho.TabIndex = 27
        Me.lblSyuho.Text = "１２３４５６７"
        '
        'lblShiharai
        '
        Me.lblShiharai.Location = New System.Drawing.Point(671, 160)
        Me.lblShiharai.Name = "lblShiharai"
        Me.lblShiharai.Size = New System.Drawing.Size(90, 21)
        Me.lblShiharai.TabIndex = 26
        Me.lblShiharai.Text = "１２３４５"
        '
        'btnShiharai
        '
        Me.btnShiharai.BackColor = System.Drawing.Color.Linen
        Me.btnShiharai.BackgroundImage = CType(resources.GetObject("btnShiharai.BackgroundImage"), System.Drawing.Image)
        Me.btnShiharai.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShiharai.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShiharai.Location = New System.Drawing.Point(644, 156)
        Me.btnShiharai.MaximumSize = New System.Drawing.Size(25, 25)
        Me.btnShiharai.MinimumSize = New System.Drawing.Size(25, 25)
        Me.btnShiharai.Name = "btnShiharai"
        Me.btnShiharai.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w25h25
        Me.btnShiharai.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnShiharai.Size = New System.Drawing.Size(25, 25)
        Me.btnShiharai.TabIndex = 16
        Me.btnShiharai.Text = "▼"
        Me.btnShiharai.UseVisualStyleBackColor = False
        '
        'uscShiharai
        '
        Me.uscShiharai.BackColor = System.Drawing.Color.Transparent
        Me.uscShiharai.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShiharai.Location = New System.Drawing.Point(477, 155)
        Me.uscShiharai.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShiharai.Name = "uscShiharai"
        Me.uscShiharai.Prp_Increment = 0
        Me.uscShiharai.Prp_LblTitle = "支払分類"
        Me.uscShiharai.Prp_MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.uscShiharai.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscShiharai.Prp_SpaceWidth = 5
        Me.uscShiharai.Prp_Text = "0"
        Me.uscShiharai.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscShiharai.Size = New System.Drawing.Size(183, 26)
        Me.uscShiharai.TabIndex = 15
        '
        'btnShnksi
        '
        Me.btnShnksi.BackColor = System.Drawing.Color.Linen
        Me.btnShnksi.BackgroundImage = CType(resources.GetObject("btnShnksi.BackgroundImage"), System.Drawing.Image)
        Me.btnShnksi.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShnksi.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShnksi.Location = New System.Drawing.Point(644, 65)
        Me.btnShnksi.MaximumSize = New System.Drawing.Size(25, 25)
        Me.btnShnksi.MinimumSize = New System.Drawing.Size(25, 25)
        Me.btnShnksi.Name = "btnShnksi"
        Me.btnShnksi.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w25h25
        Me.btnShnksi.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnShnksi.Size = New System.Drawing.Size(25, 25)
        Me.btnShnksi.TabIndex = 11
        Me.btnShnksi.Text = "▼"
        Me.btnShnksi.UseVisualStyleBackColor = False
        '
        'uscShnksi
        '
        Me.uscShnksi.BackColor = System.Drawing.Color.Transparent
        Me.uscShnksi.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnksi.Location = New System.Drawing.Point(477, 64)
        Me.uscShnksi.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnksi.Name = "uscShnksi"
        Me.uscShnksi.Prp_Increment = 0
        Me.uscShnksi.Prp_LblTitle = "食品構成"
        Me.uscShnksi.Prp_MaxValue = New Decimal(New Integer() {32, 0, 0, 0})
        Me.uscShnksi.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscShnksi.Prp_SpaceWidth = 5
        Me.uscShnksi.Prp_Text = "0"
        Me.uscShnksi.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscShnksi.Size = New System.Drawing.Size(183, 26)
        Me.uscShnksi.TabIndex = 10
        '
        'btnSyuho
        '
        Me.btnSyuho.BackColor = System.Drawing.Color.Linen
        Me.btnSyuho.BackgroundImage = CType(resources.GetObject("btnSyuho.BackgroundImage"), System.Drawing.Image)
        Me.btnSyuho.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSyuho.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSyuho.Location = New System.Drawing.Point(644, 36)
        Me.btnSyuho.MaximumSize = New System.Drawing.Size(25, 25)
        Me.btnSyuho.MinimumSize = New System.Drawing.Size(25, 25)
        Me.btnSyuho.Name = "btnSyuho"
        Me.btnSyuho.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w25h25
        Me.btnSyuho.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnSyuho.Size = New System.Drawing.Size(25, 25)
        Me.btnSyuho.TabIndex = 9
        Me.btnSyuho.Text = "▼"
        Me.btnSyuho.UseVisualStyleBackColor = False
        '
        'uscSyuho
        '
        Me.uscSyuho.BackColor = System.Drawing.Color.Transparent
        Me.uscSyuho.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSyuho.Location = New System.Drawing.Point(477, 35)
        Me.uscSyuho.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSyuho.Name = "uscSyuho"
        Me.uscSyuho.Prp_Increment = 0
        Me.uscSyuho.Prp_LblTitle = "週報分類"
        Me.uscSyuho.Prp_MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.uscSyuho.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscSyuho.Prp_SpaceWidth = 5
        Me.uscSyuho.Prp_Text = "0"
        Me.uscSyuho.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscSyuho.Size = New System.Drawing.Size(183, 26)
        Me.uscSyuho.TabIndex = 8
        '
        'uscSixshn
        '
        Me.uscSixshn.BackColor = System.Drawing.Color.Transparent
        Me.uscSixshn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSixshn.Location = New System.Drawing.Point(477, 93)
        Me.uscSixshn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSixshn.Name = "uscSixshn"
        Me.uscSixshn.Prp_LblFontSize = 10.0!
        Me.uscSixshn.Prp_LblTitle = "６つの基礎食品"
        Me.uscSixshn.Size = New System.Drawing.Size(319, 28)
        Me.uscSixshn.TabIndex = 12
        '
        'uscHaiki
        '
        Me.uscHaiki.BackColor = System.Drawing.Color.Transparent
        Me.uscHaiki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscHaiki.Location = New System.Drawing.Point(902, 65)
        Me.uscHaiki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHaiki.Name = "uscHaiki"
        Me.uscHaiki.Prp_LblTani = "％"
        Me.uscHaiki.Prp_LblTitle = "廃棄率"
        Me.uscHaiki.Prp_MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.uscHaiki.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscHaiki.Prp_SpaceWidth = 5
        Me.uscHaiki.Prp_Text = "0"
        Me.uscHaiki.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscHaiki.Prp_VisibleLabel = False
        Me.uscHaiki.Prp_VisibleSpin = True
        Me.uscHaiki.Size = New System.Drawing.Size(95, 26)
        Me.uscHaiki.TabIndex = 18
        '
        'uscModoshi
        '
        Me.uscModoshi.BackColor = System.Drawing.Color.Transparent
        Me.uscModoshi.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscModoshi.Location = New System.Drawing.Point(902, 36)
        Me.uscModoshi.Margin = New System.Windows.Forms.Padding(4)
        Me.uscModoshi.Name = "uscModoshi"
        Me.uscModoshi.Prp_DecimalPlaces = 1
        Me.uscModoshi.Prp_LblTani = "倍"
        Me.uscModoshi.Prp_LblTitle = "戻し率"
        Me.uscModoshi.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscModoshi.Prp_MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscModoshi.Prp_SpaceWidth = 5
        Me.uscModoshi.Prp_Text = "1.0"
        Me.uscModoshi.Prp_Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscModoshi.Prp_VisibleLabel = False
        Me.uscModoshi.Size = New System.Drawing.Size(88, 26)
        Me.uscModoshi.TabIndex = 17
        '
        'lblFukugou
        '
        Me.lblFukugou.ForeColor = System.Drawing.Color.Black
        Me.lblFukugou.Location = New System.Drawing.Point(607, 10)
        Me.lblFukugou.Name = "lblFukugou"
        Me.lblFukugou.Size = New System.Drawing.Size(56, 16)
        Me.lblFukugou.TabIndex = 9
        Me.lblFukugou.Text = pri_conStrMi
        '
        'btnFukugo
        '
        Me.btnFukugo.BackColor = System.Drawing.Color.Linen
        Me.btnFukugo.BackgroundImage = CType(resources.GetObject("btnFukugo.BackgroundImage"), System.Drawing.Image)
        Me.btnFukugo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFukugo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFukugo.Location = New System.Drawing.Point(676, 3)
        Me.btnFukugo.MaximumSize = New System.Drawing.Size(150, 30)
        Me.btnFukugo.MinimumSize = New System.Drawing.Size(150, 30)
        Me.btnFukugo.Name = "btnFukugo"
        Me.btnFukugo.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h30
        Me.btnFukugo.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnFukugo.Size = New System.Drawing.Size(150, 30)
        Me.btnFukugo.TabIndex = 7
        Me.btnFukugo.Text = "複合食品設定"
        Me.btnFukugo.UseVisualStyleBackColor = False
        '
        'UcpCornerLabel6
        '
        Me.UcpCornerLabel6.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel6.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel6.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel6.Location = New System.Drawing.Point(478, 5)
        Me.UcpCornerLabel6.Name = "UcpCornerLabel6"
        Me.UcpCornerLabel6.Size = New System.Drawing.Size(119, 26)
        Me.UcpCornerLabel6.TabIndex = 0
        Me.UcpCornerLabel6.Text = "複合食品"
        Me.UcpCornerLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSanchi
        '
        Me.lblSanchi.Location = New System.Drawing.Point(670, 130)
        Me.lblSanchi.Name = "lblSanchi"
        Me.lblSanchi.Size = New System.Drawing.Size(146, 21)
        Me.lblSanchi.TabIndex = 8
        Me.lblSanchi.Text = "１２３４５６７８"
        '
        'btnSanchi
        '
        Me.btnSanchi.BackColor = System.Drawing.Color.Linen
        Me.btnSanchi.BackgroundImage = CType(resources.GetObject("btnSanchi.BackgroundImage"), System.Drawing.Image)
        Me.btnSanchi.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSanchi.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSanchi.Location = New System.Drawing.Point(644, 125)
        Me.btnSanchi.MaximumSize = New System.Drawing.Size(25, 25)
        Me.btnSanchi.MinimumSize = New System.Drawing.Size(25, 25)
        Me.btnSanchi.Name = "btnSanchi"
        Me.btnSanchi.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w25h25
        Me.btnSanchi.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnSanchi.Size = New System.Drawing.Size(25, 25)
        Me.btnSanchi.TabIndex = 14
        Me.btnSanchi.Text = "▼"
        Me.btnSanchi.UseVisualStyleBackColor = False
        '
        'uscSanchi
        '
        Me.uscSanchi.BackColor = System.Drawing.Color.Transparent
        Me.uscSanchi.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSanchi.Location = New System.Drawing.Point(477, 124)
        Me.uscSanchi.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSanchi.Name = "uscSanchi"
        Me.uscSanchi.Prp_Increment = 0
        Me.uscSanchi.Prp_LblTitle = "産　地"
        Me.uscSanchi.Prp_MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.uscSanchi.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscSanchi.Prp_SpaceWidth = 5
        Me.uscSanchi.Prp_Text = "0"
        Me.uscSanchi.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscSanchi.Size = New System.Drawing.Size(183, 26)
        Me.uscSanchi.TabIndex = 13
        '
        'chkFlag
        '
        Me.chkFlag.AutoSize = True
        Me.chkFlag.Location = New System.Drawing.Point(267, 157)
        Me.chkFlag.Name = "chkFlag"
        Me.chkFlag.Size = New System.Drawing.Size(107, 20)
        Me.chkFlag.TabIndex = 6
        Me.chkFlag.Text = "お気に入り"
        Me.chkFlag.UseVisualStyleBackColor = True
        '
        'chkHozonFlag
        '
        Me.chkHozonFlag.AutoSize = True
        Me.chkHozonFlag.Location = New System.Drawing.Point(822, 129)
        Me.chkHozonFlag.Name = "chkHozonFlag"
        Me.chkHozonFlag.Size = New System.Drawing.Size(75, 20)
        Me.chkHozonFlag.TabIndex = 20
        Me.chkHozonFlag.Text = "保存食"
        Me.chkHozonFlag.UseVisualStyleBackColor = True
        '
        'chkKokuFlag
        '
        Me.chkKokuFlag.AutoSize = True
        Me.chkKokuFlag.Location = New System.Drawing.Point(822, 103)
        Me.chkKokuFlag.Name = "chkKokuFlag"
        Me.chkKokuFlag.Size = New System.Drawing.Size(59, 20)
        Me.chkKokuFlag.TabIndex = 19
        Me.chkKokuFlag.Text = "穀類"
        Me.chkKokuFlag.UseVisualStyleBackColor = True
        '
        'chkKomugiFlag
        '
        Me.chkKomugiFlag.AutoSize = True
        Me.chkKomugiFlag.Location = New System.Drawing.Point(822, 156)
        Me.chkKomugiFlag.Name = "chkKomugiFlag"
        Me.chkKomugiFlag.Size = New System.Drawing.Size(123, 20)
        Me.chkKomugiFlag.TabIndex = 21
        Me.chkKomugiFlag.Text = "小麦粉フラグ"
        Me.chkKomugiFlag.UseVisualStyleBackColor = True
        '
        'uscKanriCode
        '
        Me.uscKanriCode.BackColor = System.Drawing.Color.Transparent
        Me.uscKanriCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscKanriCode.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.uscKanriCode.Location = New System.Drawing.Point(19, 154)
        Me.uscKanriCode.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKanriCode.Name = "uscKanriCode"
        Me.uscKanriCode.Prp_CharNumOnly = True
        Me.uscKanriCode.Prp_ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.uscKanriCode.Prp_LblTitle = "管理コード"
        Me.uscKanriCode.Prp_MaxByteLength = 8
        Me.uscKanriCode.Prp_Text = "12345678"
        Me.uscKanriCode.Size = New System.Drawing.Size(206, 27)
        Me.uscKanriCode.TabIndex = 5
        '
        'uscKikaku
        '
        Me.uscKikaku.BackColor = System.Drawing.Color.Transparent
        Me.uscKikaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscKikaku.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscKikaku.Location = New System.Drawing.Point(19, 124)
        Me.uscKikaku.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKikaku.Name = "uscKikaku"
        Me.uscKikaku.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscKikaku.Prp_LblTitle = "規　格"
        Me.uscKikaku.Prp_MaxByteLength = 36
        Me.uscKikaku.Prp_Text = "123456789012345678901234567890123456"
        Me.uscKikaku.Size = New System.Drawing.Size(434, 26)
        Me.uscKikaku.TabIndex = 4
        '
        'uscShnNameHiragana
        '
        Me.uscShnNameHiragana.BackColor = System.Drawing.Color.Transparent
        Me.uscShnNameHiragana.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnNameHiragana.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscShnNameHiragana.Location = New System.Drawing.Point(19, 94)
        Me.uscShnNameHiragana.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnNameHiragana.Name = "uscShnNameHiragana"
        Me.uscShnNameHiragana.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscShnNameHiragana.Prp_LblTitle = "ひらがな"
        Me.uscShnNameHiragana.Prp_MaxByteLength = 36
        Me.uscShnNameHiragana.Prp_Text = "123456789012345678901234567890123456"
        Me.uscShnNameHiragana.Size = New System.Drawing.Size(434, 26)
        Me.uscShnNameHiragana.TabIndex = 3
        '
        'uscShnNameKondate
        '
        Me.uscShnNameKondate.BackColor = System.Drawing.Color.Transparent
        Me.uscShnNameKondate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnNameKondate.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscShnNameKondate.Location = New System.Drawing.Point(19, 64)
        Me.uscShnNameKondate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnNameKondate.Name = "uscShnNameKondate"
        Me.uscShnNameKondate.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscShnNameKondate.Prp_LblFontSize = 10.0!
        Me.uscShnNameKondate.Prp_LblTitle = "食品名(献立表)"
        Me.uscShnNameKondate.Prp_MaxByteLength = 36
        Me.uscShnNameKondate.Prp_Text = "123456789012345678901234567890123456"
        Me.uscShnNameKondate.Size = New System.Drawing.Size(434, 26)
        Me.uscShnNameKondate.TabIndex = 2
        '
        'uscShnNameSyuho
        '
        Me.uscShnNameSyuho.BackColor = System.Drawing.Color.Transparent
        Me.uscShnNameSyuho.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnNameSyuho.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscShnNameSyuho.Location = New System.Drawing.Point(19, 4)
        Me.uscShnNameSyuho.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnNameSyuho.Name = "uscShnNameSyuho"
        Me.uscShnNameSyuho.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscShnNameSyuho.Prp_LblFontSize = 10.0!
        Me.uscShnNameSyuho.Prp_LblTitle = "食品名(週報用)"
        Me.uscShnNameSyuho.Prp_MaxByteLength = 36
        Me.uscShnNameSyuho.Prp_Text = "123456789012345678901234567890123456"
        Me.uscShnNameSyuho.Size = New System.Drawing.Size(434, 26)
        Me.uscShnNameSyuho.TabIndex = 0
        '
        'uscShnNameYobina
        '
        Me.uscShnNameYobina.BackColor = System.Drawing.Color.Transparent
        Me.uscShnNameYobina.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnNameYobina.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscShnNameYobina.Location = New System.Drawing.Point(19, 34)
        Me.uscShnNameYobina.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnNameYobina.Name = "uscShnNameYobina"
        Me.uscShnNameYobina.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscShnNameYobina.Prp_LblFontSize = 10.0!
        Me.uscShnNameYobina.Prp_LblTitle = "食品名(呼び名)"
        Me.uscShnNameYobina.Prp_MaxByteLength = 36
        Me.uscShnNameYobina.Prp_Text = "123456789012345678901234567890123456"
        Me.uscShnNameYobina.Size = New System.Drawing.Size(434, 26)
        Me.uscShnNameYobina.TabIndex = 1
        '
        'pnlShnMove
        '
        Me.pnlShnMove.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlShnMove.Controls.Add(Me.btnFront)
        Me.pnlShnMove.Controls.Add(Me.btnNext)
        Me.pnlShnMove.Controls.Add(Me.UcpCornerLabel28)
        Me.pnlShnMove.Location = New System.Drawing.Point(651, 32)
        Me.pnlShnMove.Name = "pnlShnMove"
        Me.pnlShnMove.Size = New System.Drawing.Size(353, 41)
        Me.pnlShnMove.TabIndex = 2
        '
        'btnFront
        '
        Me.btnFront.BackColor = System.Drawing.Color.Linen
        Me.btnFront.BackgroundImage = CType(resources.GetObject("btnFront.BackgroundImage"), System.Drawing.Image)
        Me.btnFront.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFront.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFront.Location = New System.Drawing.Point(12, 5)
        Me.btnFront.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnFront.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnFront.Name = "btnFront"
        Me.btnFront.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnFront.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnFront.Size = New System.Drawing.Size(100, 30)
        Me.btnFront.TabIndex = 4
        Me.btnFront.Text = "＜＜前へ"
        Me.btnFront.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.Linen
        Me.btnNext.BackgroundImage = CType(resources.GetObject("btnNext.BackgroundImage"), System.Drawing.Image)
        Me.btnNext.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNext.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNext.Location = New System.Drawing.Point(243, 5)
        Me.btnNext.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnNext.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnNext.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnNext.Size = New System.Drawing.Size(100, 30)
        Me.btnNext.TabIndex = 5
        Me.btnNext.Text = "次へ＞＞"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'UcpCornerLabel28
        '
        Me.UcpCornerLabel28.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel28.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel28.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel28.Location = New System.Drawing.Point(118, 7)
        Me.UcpCornerLabel28.Name = "UcpCornerLabel28"
        Me.UcpCornerLabel28.Size = New System.Drawing.Size(119, 26)
        Me.UcpCornerLabel28.TabIndex = 2
        Me.UcpCornerLabel28.Text = "食品の移動"
        Me.UcpCornerLabel28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlHatyu
        '
        Me.pnlHatyu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHatyu.Controls.Add(Me.uscZeirituKbn)
        Me.pnlHatyu.Controls.Add(Me.uscHachu1)
        Me.pnlHatyu.Controls.Add(Me.uscHachu2)
        Me.pnlHatyu.Controls.Add(Me.lblGyosya)
        Me.pnlHatyu.Controls.Add(Me.uscNouhinShitei)
        Me.pnlHatyu.Controls.Add(Me.uscKazeiKbn)
        Me.pnlHatyu.Controls.Add(Me.uscHachuKbn)
        Me.pnlHatyu.Controls.Add(Me.LblLabel2)
        Me.pnlHatyu.Controls.Add(Me.uscHachuTani)
        Me.pnlHatyu.Controls.Add(Me.btnGyosya)
        Me.pnlHatyu.Controls.Add(Me.uscGyosya)
        Me.pnlHatyu.Controls.Add(Me.Label8)
        Me.pnlHatyu.Controls.Add(Me.Label7)
        Me.pnlHatyu.Controls.Add(Me.Label3)
        Me.pnlHatyu.Location = New System.Drawing.Point(478, 10)
        Me.pnlHatyu.Name = "pnlHatyu"
        Me.pnlHatyu.Size = New System.Drawing.Size(504, 329)
        Me.pnlHatyu.TabIndex = 1
        '
        'uscHachu1
        '
        Me.uscHachu1.BackColor = System.Drawing.Color.Transparent
        Me.uscHachu1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscHachu1.Location = New System.Drawing.Point(31, 97)
        Me.uscHachu1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHachu1.Name = "uscHachu1"
        Me.uscHachu1.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.nouhin_shitei
        Me.uscHachu1.Prp_LblTitle = "発注まるめ"
        Me.uscHachu1.Size = New System.Drawing.Size(256, 28)
        Me.uscHachu1.TabIndex = 3
        '
        'uscHachu2
        '
        Me.uscHachu2.BackColor = System.Drawing.Color.Transparent
        Me.uscHachu2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscHachu2.Location = New System.Drawing.Point(318, 97)
        Me.uscHachu2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHachu2.Name = "uscHachu2"
        Me.uscHachu2.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.hachu_kbn
        Me.uscHachu2.Prp_LblTitle = "発注区分"
        Me.uscHachu2.Prp_VisibleLabel = False
        Me.uscHachu2.Size = New System.Drawing.Size(99, 28)
        Me.uscHachu2.TabIndex = 4
        '
        'lblGyosya
        '
        Me.lblGyosya.Location = New System.Drawing.Point(228, 35)
        Me.lblGyosya.Name = "lblGyosya"
        Me.lblGyosya.Size = New System.Drawing.Size(170, 22)
        Me.lblGyosya.TabIndex = 142
        Me.lblGyosya.Text = "１２３４５６７８９０"
        '
        'uscNouhinShitei
        '
        Me.uscNouhinShitei.BackColor = System.Drawing.Color.Transparent
        Me.uscNouhinShitei.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscNouhinShitei.Location = New System.Drawing.Point(31, 237)
        Me.uscNouhinShitei.Margin = New System.Windows.Forms.Padding(4)
        Me.uscNouhinShitei.Name = "uscNouhinShitei"
        Me.uscNouhinShitei.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.nouhin_shitei
        Me.uscNouhinShitei.Prp_LblTitle = "納品日指定"
        Me.uscNouhinShitei.Size = New System.Drawing.Size(256, 28)
        Me.uscNouhinShitei.TabIndex = 8
        '
        'uscKazeiKbn
        '
        Me.uscKazeiKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscKazeiKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKazeiKbn.Location = New System.Drawing.Point(31, 167)
        Me.uscKazeiKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKazeiKbn.Name = "uscKazeiKbn"
        Me.uscKazeiKbn.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.kazei_kbn
        Me.uscKazeiKbn.Prp_LblTitle = "課税区分"
        Me.uscKazeiKbn.Size = New System.Drawing.Size(256, 28)
        Me.uscKazeiKbn.TabIndex = 6
        '
        'uscHachuKbn
        '
        Me.uscHachuKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscHachuKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscHachuKbn.Location = New System.Drawing.Point(31, 132)
        Me.uscHachuKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHachuKbn.Name = "uscHachuKbn"
        Me.uscHachuKbn.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.hachu_kbn
        Me.uscHachuKbn.Prp_LblTitle = "発注区分"
        Me.uscHachuKbn.Size = New System.Drawing.Size(256, 28)
        Me.uscHachuKbn.TabIndex = 5
        '
        'LblLabel2
        '
        Me.LblLabel2.Location = New System.Drawing.Point(292, 103)
        Me.LblLabel2.Name = "LblLabel2"
        Me.LblLabel2.Size = New System.Drawing.Size(24, 16)
        Me.LblLabel2.TabIndex = 26
        Me.LblLabel2.Text = "を"
        '
        'uscHachuTani
        '
        Me.uscHachuTani.BackColor = System.Drawing.Color.Transparent
        Me.uscHachuTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscHachuTani.Location = New System.Drawing.Point(31, 63)
        Me.uscHachuTani.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHachuTani.Name = "uscHachuTani"
        Me.uscHachuTani.Prp_LblTitle = "発注単位"
        Me.uscHachuTani.Size = New System.Drawing.Size(256, 28)
        Me.uscHachuTani.TabIndex = 2
        '
        'btnGyosya
        '
        Me.btnGyosya.BackColor = System.Drawing.Color.Linen
        Me.btnGyosya.BackgroundImage = CType(resources.GetObject("btnGyosya.BackgroundImage"), System.Drawing.Image)
        Me.btnGyosya.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGyosya.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGyosya.Location = New System.Drawing.Point(198, 31)
        Me.btnGyosya.MaximumSize = New System.Drawing.Size(25, 25)
        Me.btnGyosya.MinimumSize = New System.Drawing.Size(25, 25)
        Me.btnGyosya.Name = "btnGyosya"
        Me.btnGyosya.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w25h25
        Me.btnGyosya.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnGyosya.Size = New System.Drawing.Size(25, 25)
        Me.btnGyosya.TabIndex = 1
        Me.btnGyosya.Text = "▼"
        Me.btnGyosya.UseVisualStyleBackColor = False
        '
        'uscGyosya
        '
        Me.uscGyosya.BackColor = System.Drawing.Color.Transparent
        Me.uscGyosya.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscGyosya.Location = New System.Drawing.Point(31, 30)
        Me.uscGyosya.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGyosya.Name = "uscGyosya"
        Me.uscGyosya.Prp_Increment = 0
        Me.uscGyosya.Prp_LblTitle = "発注業者"
        Me.uscGyosya.Prp_MaxValue = New Decimal(New Integer() {200, 0, 0, 0})
        Me.uscGyosya.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscGyosya.Prp_SpaceWidth = 6
        Me.uscGyosya.Prp_Text = "123"
        Me.uscGyosya.Prp_Value = New Decimal(New Integer() {123, 0, 0, 0})
        Me.uscGyosya.Size = New System.Drawing.Size(182, 27)
        Me.uscGyosya.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(48, 297)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(232, 16)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "小数点第３位を四捨五入します"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Blue
        Me.Label7.Location = New System.Drawing.Point(31, 276)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(344, 16)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "※発注まるめに「処理無し」を指定した場合は"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 19)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "発注設定"
        '
        'pnlTani
        '
        Me.pnlTani.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTani.Controls.Add(Me.uscUnit1)
        Me.pnlTani.Controls.Add(Me.Label2)
        Me.pnlTani.Location = New System.Drawing.Point(6, 10)
        Me.pnlTani.Name = "pnlTani"
        Me.pnlTani.Size = New System.Drawing.Size(464, 179)
        Me.pnlTani.TabIndex = 0
        '
        'uscUnit1
        '
        Me.uscUnit1.BackColor = System.Drawing.Color.Transparent
        Me.uscUnit1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscUnit1.Location = New System.Drawing.Point(64, 30)
        Me.uscUnit1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscUnit1.Name = "uscUnit1"
        Me.uscUnit1.Size = New System.Drawing.Size(336, 135)
        Me.uscUnit1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 19)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "単位設定"
        '
        'BtnButton1
        '
        Me.BtnButton1.BackgroundImage = CType(resources.GetObject("BtnButton1.BackgroundImage"), System.Drawing.Image)
        Me.BtnButton1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnButton1.Location = New System.Drawing.Point(422, 5)
        Me.BtnButton1.MaximumSize = New System.Drawing.Size(100, 30)
        Me.BtnButton1.MinimumSize = New System.Drawing.Size(100, 30)
        Me.BtnButton1.Name = "BtnButton1"
        Me.BtnButton1.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.BtnButton1.Prp_GrdEndColor = System.Drawing.Color.White
        Me.BtnButton1.Size = New System.Drawing.Size(100, 30)
        Me.BtnButton1.TabIndex = 112
        Me.BtnButton1.Text = "材料検索"
        Me.BtnButton1.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.LightBlue
        Me.btnDelete.BackgroundImage = CType(resources.GetObject("btnDelete.BackgroundImage"), System.Drawing.Image)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(732, 650)
        Me.btnDelete.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnDelete.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnDelete.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnDelete.Size = New System.Drawing.Size(120, 40)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "削　除"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabPage1)
        Me.tabMain.Controls.Add(Me.tabPage2)
        Me.tabMain.Controls.Add(Me.tabPage3)
        Me.tabMain.ItemSize = New System.Drawing.Size(332, 21)
        Me.tabMain.Location = New System.Drawing.Point(0, 194)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(999, 374)
        Me.tabMain.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabMain.TabIndex = 1
        '
        'tabPage1
        '
        Me.tabPage1.Controls.Add(Me.pnlTani)
        Me.tabPage1.Controls.Add(Me.pnlHatyu)
        Me.tabPage1.Location = New System.Drawing.Point(4, 25)
        Me.tabPage1.Name = "tabPage1"
        Me.tabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage1.Size = New System.Drawing.Size(991, 345)
        Me.tabPage1.TabIndex = 0
        Me.tabPage1.Text = "単位／発注設定"
        Me.tabPage1.UseVisualStyleBackColor = True
        '
        'tabPage2
        '
        Me.tabPage2.Controls.Add(Me.uscEiyokaList)
        Me.tabPage2.Location = New System.Drawing.Point(4, 25)
        Me.tabPage2.Name = "tabPage2"
        Me.tabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage2.Size = New System.Drawing.Size(991, 345)
        Me.tabPage2.TabIndex = 1
        Me.tabPage2.Text = "栄　養　価"
        Me.tabPage2.UseVisualStyleBackColor = True
        '
        'uscEiyokaList
        '
        Me.uscEiyokaList.BackColor = System.Drawing.Color.Transparent
        Me.uscEiyokaList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEiyokaList.Location = New System.Drawing.Point(7, 7)
        Me.uscEiyokaList.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEiyokaList.Name = "uscEiyokaList"
        Me.uscEiyokaList.Prp_ColWidth2 = 155
        Me.uscEiyokaList.Prp_LblFontSize = 11.0!
        Me.uscEiyokaList.Prp_LstPtn = ComCalLib.clsEnum.e_eiyoka_sel_kind.shokuhin
        Me.uscEiyokaList.Prp_RowCnt = 15
        Me.uscEiyokaList.Prp_VisibleLabel = False
        Me.uscEiyokaList.Size = New System.Drawing.Size(970, 334)
        Me.uscEiyokaList.TabIndex = 1
        '
        'tabPage3
        '
        Me.tabPage3.Controls.Add(Me.uscAllergyList)
        Me.tabPage3.Location = New System.Drawing.Point(4, 25)
        Me.tabPage3.Name = "tabPage3"
        Me.tabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage3.Size = New System.Drawing.Size(991, 345)
        Me.tabPage3.TabIndex = 2
        Me.tabPage3.Text = "アレルギー食品設定"
        Me.tabPage3.UseVisualStyleBackColor = True
        '
        'uscAllergyList
        '
        Me.uscAllergyList.BackColor = System.Drawing.Color.Transparent
        Me.uscAllergyList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscAllergyList.Location = New System.Drawing.Point(8, 3)
        Me.uscAllergyList.Margin = New System.Windows.Forms.Padding(4)
        Me.uscAllergyList.Name = "uscAllergyList"
        Me.uscAllergyList.Prp_ColWidth2 = 185
        Me.uscAllergyList.Prp_RowCnt = 13
        Me.uscAllergyList.Prp_VisibleLabel = False
        Me.uscAllergyList.Size = New System.Drawing.Size(972, 342)
        Me.uscAllergyList.TabIndex = 17
        '
        'lblSeibun
        '
        Me.lblSeibun.Location = New System.Drawing.Point(477, 683)
        Me.lblSeibun.Name = "lblSeibun"
        Me.lblSeibun.Size = New System.Drawing.Size(233, 23)
        Me.lblSeibun.TabIndex = 105
        Me.lblSeibun.Text = "食品成分コード（非表示）"
        Me.lblSeibun.Visible = False
        '
        'lblSeiMsg
        '
        Me.lblSeiMsg.ForeColor = System.Drawing.Color.Blue
        Me.lblSeiMsg.Location = New System.Drawing.Point(16, 650)
        Me.lblSeiMsg.Name = "lblSeiMsg"
        Me.lblSeiMsg.Size = New System.Drawing.Size(385, 19)
        Me.lblSeiMsg.TabIndex = 121
        Me.lblSeiMsg.Text = "※成分表の栄養価は変更できません。"
        '
        'pnlAllergyGuide
        '
        Me.pnlAllergyGuide.Controls.Add(Me.lblAllergy2)
        Me.pnlAllergyGuide.Controls.Add(Me.lblAllergy1)
        Me.pnlAllergyGuide.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.pnlAllergyGuide.Location = New System.Drawing.Point(8, 646)
        Me.pnlAllergyGuide.Name = "pnlAllergyGuide"
        Me.pnlAllergyGuide.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.pnlAllergyGuide.Size = New System.Drawing.Size(464, 48)
        Me.pnlAllergyGuide.TabIndex = 122
        Me.pnlAllergyGuide.Visible = False
        '
        'lblAllergy2
        '
        Me.lblAllergy2.ForeColor = System.Drawing.Color.Blue
        Me.lblAllergy2.Location = New System.Drawing.Point(8, 24)
        Me.lblAllergy2.Name = "lblAllergy2"
        Me.lblAllergy2.Size = New System.Drawing.Size(456, 19)
        Me.lblAllergy2.TabIndex = 1
        Me.lblAllergy2.Text = "○：アレルギー食品 → △：コンタミネーション（微量混入） → 削除"
        '
        'lblAllergy1
        '
        Me.lblAllergy1.ForeColor = System.Drawing.Color.Blue
        Me.lblAllergy1.Location = New System.Drawing.Point(8, 5)
        Me.lblAllergy1.Name = "lblAllergy1"
        Me.lblAllergy1.Size = New System.Drawing.Size(316, 19)
        Me.lblAllergy1.TabIndex = 0
        Me.lblAllergy1.Text = "マウスの左クリックで切り替わります"
        '
        'uscZeirituKbn
        '
        Me.uscZeirituKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscZeirituKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscZeirituKbn.Location = New System.Drawing.Point(31, 202)
        Me.uscZeirituKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscZeirituKbn.Name = "uscZeirituKbn"
        Me.uscZeirituKbn.Prp_LblTitle = "消費税率"
        Me.uscZeirituKbn.Size = New System.Drawing.Size(192, 27)
        Me.uscZeirituKbn.TabIndex = 7
        '
        'frmBaseEditShn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.pnlAllergyGuide)
        Me.Controls.Add(Me.lblSeiMsg)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.pnlSerch)
        Me.Controls.Add(Me.pnlShnMove)
        Me.Controls.Add(Me.lblSeibun)
        Me.Name = "frmBaseEditShn"
        Me.Prp_UpdReload = True
        Me.Prp_VisibleBtnRead = True
        Me.Prp_VisibleBtnSelect = True
        Me.Controls.SetChildIndex(Me.lblStsMsg, 0)
        Me.Controls.SetChildIndex(Me.lblSeibun, 0)
        Me.Controls.SetChildIndex(Me.pnlShnMove, 0)
        Me.Controls.SetChildIndex(Me.pnlSerch, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.lblSeiMsg, 0)
        Me.Controls.SetChildIndex(Me.pnlAllergyGuide, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlSerch.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlShnMove.ResumeLayout(False)
        Me.pnlHatyu.ResumeLayout(False)
        Me.pnlHatyu.PerformLayout()
        Me.pnlTani.ResumeLayout(False)
        Me.pnlTani.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.tabPage1.ResumeLayout(False)
        Me.tabPage2.ResumeLayout(False)
        Me.tabPage3.ResumeLayout(False)
        Me.pnlAllergyGuide.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
