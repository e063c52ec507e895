Partial Class frmBaseEditKonAdjJsk
    Inherits ComCalLib.frmBaseEditKonAdjOrg

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditKonAdjJsk))
        Me.GrpGroupBox1 = New ComCalLib.grpGroupBox
        Me.uscSisetuCmb = New ComCalLib.uscComCmb
        Me.uscKonKbn = New ComCalLib.uscComCmb
        Me.btnShokusuu = New ComCalLib.btnButton
        Me.btnPicSet = New ComCalLib.btnButton
        Me.pnlTtlTanka = New ComCalLib.pnlPanel
        Me.lblTtlPliceTax = New ComCalLib.lblLabel
        Me.lblTtl3 = New ComCalLib.lblLabel
        Me.lblTtl2 = New ComCalLib.lblLabel
        Me.lblTtlPlice = New ComCalLib.lblLabel
        Me.lblHitoriTanka = New ComCalLib.lblLabel
        Me.LblLabel6 = New ComCalLib.lblLabel
        Me.grpKankyo = New ComCalLib.grpGroupBox
        Me.LblLabel3 = New ComCalLib.lblLabel
        Me.uscEnvSagyoPM2 = New ComCalLib.uscComNum
        Me.uscEnvSagyoPM1 = New ComCalLib.uscComNum
        Me.uscEnvSagyoAM2 = New ComCalLib.uscComNum
        Me.uscEnvSagyoAM1 = New ComCalLib.uscComNum
        Me.uscEnvHknShokuHokan2 = New ComCalLib.uscComNum
        Me.uscEnvHknGyunyuHokan2 = New ComCalLib.uscComNum
        Me.uscEnvHknHorei2 = New ComCalLib.uscComNum
        Me.uscEnvHknEnso2 = New ComCalLib.uscComNum
        Me.uscEnvHknEnso1 = New ComCalLib.uscComNum
        Me.uscEnvHknShokuHokan1 = New ComCalLib.uscComNum
        Me.uscEnvHknGyunyuHokan1 = New ComCalLib.uscComNum
        Me.uscEnvHknHorei1 = New ComCalLib.uscComNum
        Me.uscEnvHknReitou2 = New ComCalLib.uscComNum
        Me.uscEnvHknReizou2 = New ComCalLib.uscComNum
        Me.LblLabel4 = New ComCalLib.lblLabel
        Me.uscEnvZanFukusyoku = New ComCalLib.uscComNum
        Me.uscEnvZanGyunyu = New ComCalLib.uscComNum
        Me.uscEnvZanShusyoku = New ComCalLib.uscComNum
        Me.LblLabel2 = New ComCalLib.lblLabel
        Me.uscEnvTenShitudo2 = New ComCalLib.uscComNum
        Me.uscEnvTenShitudo1 = New ComCalLib.uscComNum
        Me.uscEnvTenKion2 = New ComCalLib.uscComNum
        Me.uscEnvHknReitou1 = New ComCalLib.uscComNum
        Me.uscEnvHknReizou1 = New ComCalLib.uscComNum
        Me.uscEnvTenKion1 = New ComCalLib.uscComNum
        Me.uscEnvTenTenki = New ComCalLib.uscComText
        Me.lblLabel1 = New ComCalLib.lblLabel
        Me.tabPageJsk = New System.Windows.Forms.TabPage
        Me.tabPageZan = New System.Windows.Forms.TabPage
        Me.tabPageEnv = New System.Windows.Forms.TabPage
        Me.tabMain.SuspendLayout()
        Me.tabPageKon1.SuspendLayout()
        Me.tabPageEiyoka.SuspendLayout()
        Me.pnlTtlg.SuspendLayout()
        Me.pnlEdit.SuspendLayout()
        Me.GrpGroupBox1.SuspendLayout()
        Me.pnlTtlTanka.SuspendLayout()
        Me.grpKankyo.SuspendLayout()
        Me.tabPageJsk.SuspendLayout()
        Me.tabPageEnv.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.Enabled = False
        Me.uscEdaCmb.Location = New System.Drawing.Point(740, 9)
        Me.uscEdaCmb.Prp_VisibleLabel = False
        Me.uscEdaCmb.Size = New System.Drawing.Size(149, 26)
        Me.uscEdaCmb.TabIndex = 2
        '
        'uscDate
        '
        Me.uscDate.Location = New System.Drawing.Point(13, 10)
        Me.uscDate.Prp_VisibleLabel = False
        Me.uscDate.Prp_VisibleWeek = True
        Me.uscDate.Size = New System.Drawing.Size(259, 28)
        Me.uscDate.TabIndex = 1
        Me.uscDate.TabStop = False
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabPageJsk)
        Me.tabMain.Controls.Add(Me.tabPageZan)
        Me.tabMain.Controls.Add(Me.tabPageEnv)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageEnv, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageZan, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageEiyoka, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageKon1, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageJsk, 0)
        '
        'tabPageKon1
        '
        Me.tabPageKon1.Text = "実績使用量入力"
        '
        'pnlTtlg
        '
        Me.pnlTtlg.Location = New System.Drawing.Point(420, 468)
        '
        'spdList
        '
        Me.spdList.TabIndex = 0
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.btnPicSet)
        Me.pnlEdit.Controls.Add(Me.uscKonKbn)
        Me.pnlEdit.Controls.Add(Me.GrpGroupBox1)
        Me.pnlEdit.Controls.Add(Me.btnShokusuu)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 683)
        Me.pnlEdit.Controls.SetChildIndex(Me.spdList, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.tabMain, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.lblLine, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.btnShokusuu, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.GrpGroupBox1, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.uscKonKbn, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.uscEiyokaMain, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.uscDate, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.btnPicSet, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.spdTani, 0)
        '
        'btnUpdate
        '
        Me.btnUpdate.TabIndex = 1
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 2
        '
        'GrpGroupBox1
        '
        Me.GrpGroupBox1.Controls.Add(Me.uscSisetuCmb)
        Me.GrpGroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GrpGroupBox1.Name = "GrpGroupBox1"
        Me.GrpGroupBox1.Size = New System.Drawing.Size(1000, 40)
        Me.GrpGroupBox1.TabIndex = 0
        Me.GrpGroupBox1.TabStop = False
        '
        'uscSisetuCmb
        '
        Me.uscSisetuCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuCmb.Enabled = False
        Me.uscSisetuCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuCmb.Location = New System.Drawing.Point(270, 9)
        Me.uscSisetuCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuCmb.Name = "uscSisetuCmb"
        Me.uscSisetuCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSisetuCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSisetuCmb.Prp_LblFontSize = 12.0!
        Me.uscSisetuCmb.Prp_LblTitle = "学　校"
        Me.uscSisetuCmb.Prp_VisibleLabel = False
        Me.uscSisetuCmb.Size = New System.Drawing.Size(460, 28)
        Me.uscSisetuCmb.TabIndex = 0
        '
        'uscKonKbn
        '
        Me.uscKonKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscKonKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKonKbn.Location = New System.Drawing.Point(676, 43)
        Me.uscKonKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKonKbn.Name = "uscKonKbn"
        Me.uscKonKbn.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.kon_kbn
        Me.uscKonKbn.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKonKbn.Prp_LblFontSize = 12.0!
        Me.uscKonKbn.Prp_LblTitle = "献立区分"
        Me.uscKonKbn.Size = New System.Drawing.Size(203, 27)
        Me.uscKonKbn.TabIndex = 4
        '
        'btnShokusuu
        '
        Me.btnShokusuu.BackColor = System.Drawing.Color.Linen
        Me.btnShokusuu.BackgroundImage = CType(resources.GetObject("btnShokusuu.BackgroundImage"), System.Drawing.Image)
        Me.btnShokusuu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShokusuu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShokusuu.Location = New System.Drawing.Point(886, 42)
        Me.btnShokusuu.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnShokusuu.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnShokusuu.Name = "btnShokusuu"
        Me.btnShokusuu.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnShokusuu.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnShokusuu.Size = New System.Drawing.Size(120, 30)
        Me.btnShokusuu.TabIndex = 5
        Me.btnShokusuu.Text = "実績食数入力"
        Me.btnShokusuu.UseVisualStyleBackColor = False
        '
        'btnPicSet
        '
        Me.btnPicSet.BackColor = System.Drawing.Color.Linen
        Me.btnPicSet.BackgroundImage = CType(resources.GetObject("btnPicSet.BackgroundImage"), System.Drawing.Image)
        Me.btnPicSet.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPicSet.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPicSet.Location = New System.Drawing.Point(602, 590)
        Me.btnPicSet.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnPicSet.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnPicSet.Name = "btnPicSet"
        Me.btnPicSet.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnPicSet.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnPicSet.Size = New System.Drawing.Size(120, 40)
        Me.btnPicSet.TabIndex = 8
        Me.btnPicSet.Text = "画像設定"
        Me.btnPicSet.UseVisualStyleBackColor = False
        '
        'pnlTtlTanka
        '
        Me.pnlTtlTanka.Controls.Add(Me.lblTtlPliceTax)
        Me.pnlTtlTanka.Controls.Add(Me.lblTtl3)
        Me.pnlTtlTanka.Controls.Add(Me.lblTtl2)
        Me.pnlTtlTanka.Controls.Add(Me.lblTtlPlice)
        Me.pnlTtlTanka.Controls.Add(Me.lblHitoriTanka)
        Me.pnlTtlTanka.Controls.Add(Me.LblLabel6)
        Me.pnlTtlTanka.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.pnlTtlTanka.Location = New System.Drawing.Point(629, 468)
        Me.pnlTtlTanka.Name = "pnlTtlTanka"
        Me.pnlTtlTanka.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.pnlTtlTanka.Size = New System.Drawing.Size(315, 42)
        Me.pnlTtlTanka.TabIndex = 177
        '
        'lblTtlPliceTax
        '
        Me.lblTtlPliceTax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTtlPliceTax.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!)
        Me.lblTtlPliceTax.Location = New System.Drawing.Point(226, 21)
        Me.lblTtlPliceTax.Name = "lblTtlPliceTax"
        Me.lblTtlPliceTax.Size = New System.Drawing.Size(89, 19)
        Me.lblTtlPliceTax.TabIndex = 170
        Me.lblTtlPliceTax.Text = "999,999.99"
        Me.lblTtlPliceTax.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTtl3
        '
        Me.lblTtl3.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!)
        Me.lblTtl3.Location = New System.Drawing.Point(1, 22)
        Me.lblTtl3.Name = "lblTtl3"
        Me.lblTtl3.Size = New System.Drawing.Size(110, 19)
        Me.lblTtl3.TabIndex = 169
        Me.lblTtl3.Text = "合計金額税込"
        Me.lblTtl3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTtl2
        '
        Me.lblTtl2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!)
        Me.lblTtl2.Location = New System.Drawing.Point(1, 1)
        Me.lblTtl2.Name = "lblTtl2"
        Me.lblTtl2.Size = New System.Drawing.Size(110, 19)
        Me.lblTtl2.TabIndex = 168
        Me.lblTtl2.Text = "一人単価税込"
        Me.lblTtl2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTtlPlice
        '
        Me.lblTtlPlice.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTtlPlice.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!)
        Me.lblTtlPlice.Location = New System.Drawing.Point(111, 22)
        Me.lblTtlPlice.Name = "lblTtlPlice"
        Me.lblTtlPlice.Size = New System.Drawing.Size(114, 19)
        Me.lblTtlPlice.TabIndex = 167
        Me.lblTtlPlice.Text = "9,999,999.99"
        Me.lblTtlPlice.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblHitoriTanka
        '
        Me.lblHitoriTanka.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHitoriTanka.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!)
        Me.lblHitoriTanka.Location = New System.Drawing.Point(111, 1)
        Me.lblHitoriTanka.Name = "lblHitoriTanka"
        Me.lblHitoriTanka.Size = New System.Drawing.Size(114, 19)
        Me.lblHitoriTanka.TabIndex = 166
        Me.lblHitoriTanka.Text = "9,999,999.99"
        Me.lblHitoriTanka.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblLabel6
        '
        Me.LblLabel6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblLabel6.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!)
        Me.LblLabel6.Location = New System.Drawing.Point(361, 1)
        Me.LblLabel6.Name = "LblLabel6"
        Me.LblLabel6.Size = New System.Drawing.Size(96, 19)
        Me.LblLabel6.TabIndex = 161
        Me.LblLabel6.Text = "0.00"
        Me.LblLabel6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpKankyo
        '
        Me.grpKankyo.Controls.Add(Me.LblLabel3)
        Me.grpKankyo.Controls.Add(Me.uscEnvSagyoPM2)
        Me.grpKankyo.Controls.Add(Me.uscEnvSagyoPM1)
        Me.grpKankyo.Controls.Add(Me.uscEnvSagyoAM2)
        Me.grpKankyo.Controls.Add(Me.uscEnvSagyoAM1)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknShokuHokan2)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknGyunyuHokan2)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknHorei2)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknEnso2)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknEnso1)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknShokuHokan1)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknGyunyuHokan1)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknHorei1)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknReitou2)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknReizou2)
        Me.grpKankyo.Controls.Add(Me.LblLabel4)
        Me.grpKankyo.Controls.Add(Me.uscEnvZanFukusyoku)
        Me.grpKankyo.Controls.Add(Me.uscEnvZanGyunyu)
        Me.grpKankyo.Controls.Add(Me.uscEnvZanShusyoku)
        Me.grpKankyo.Controls.Add(Me.LblLabel2)
        Me.grpKankyo.Controls.Add(Me.uscEnvTenShitudo2)
        Me.grpKankyo.Controls.Add(Me.uscEnvTenShitudo1)
        Me.grpKankyo.Controls.Add(Me.uscEnvTenKion2)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknReitou1)
        Me.grpKankyo.Controls.Add(Me.uscEnvHknReizou1)
        Me.grpKankyo.Controls.Add(Me.uscEnvTenKion1)
        Me.grpKankyo.Controls.Add(Me.uscEnvTenTenki)
        Me.grpKankyo.Controls.Add(Me.lblLabel1)
        Me.grpKankyo.Location = New System.Drawing.Point(59, 24)
        Me.grpKankyo.Name = "grpKankyo"
        Me.grpKankyo.Size = New System.Drawing.Size(861, 424)
        Me.grpKankyo.TabIndex = 3
        Me.grpKankyo.TabStop = False
        '
        'LblLabel3
        '
        Me.LblLabel3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel3.Location = New System.Drawing.Point(440, 26)
        Me.LblLabel3.Name = "LblLabel3"
        Me.LblLabel3.Size = New System.Drawing.Size(181, 22)
        Me.LblLabel3.TabIndex = 38
        Me.LblLabel3.Text = "保　管　記　録"
        '
        'uscEnvSagyoPM2
        '
        Me.uscEnvSagyoPM2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvSagyoPM2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvSagyoPM2.Location = New System.Drawing.Point(687, 373)
        Me.uscEnvSagyoPM2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvSagyoPM2.Name = "uscEnvSagyoPM2"
        Me.uscEnvSagyoPM2.Prp_DelSetMin = False
        Me.uscEnvSagyoPM2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvSagyoPM2.Prp_LblFontSize = 12.0!
        Me.uscEnvSagyoPM2.Prp_LblTani = "分"
        Me.uscEnvSagyoPM2.Prp_MaxValue = New Decimal(New Integer() {59, 0, 0, 0})
        Me.uscEnvSagyoPM2.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvSagyoPM2.Prp_Text = "59"
        Me.uscEnvSagyoPM2.Prp_Value = New Decimal(New Integer() {59, 0, 0, 0})
        Me.uscEnvSagyoPM2.Prp_VisibleLabel = False
        Me.uscEnvSagyoPM2.Prp_VisibleSpin = True
        Me.uscEnvSagyoPM2.Size = New System.Drawing.Size(82, 25)
        Me.uscEnvSagyoPM2.TabIndex = 52
        '
        'uscEnvSagyoPM1
        '
        Me.uscEnvSagyoPM1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvSagyoPM1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvSagyoPM1.Location = New System.Drawing.Point(476, 373)
        Me.uscEnvSagyoPM1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvSagyoPM1.Name = "uscEnvSagyoPM1"
        Me.uscEnvSagyoPM1.Prp_DelSetMin = False
        Me.uscEnvSagyoPM1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvSagyoPM1.Prp_LblFontSize = 12.0!
        Me.uscEnvSagyoPM1.Prp_LblTani = "時"
        Me.uscEnvSagyoPM1.Prp_LblTitle = "午後作業終了"
        Me.uscEnvSagyoPM1.Prp_MaxValue = New Decimal(New Integer() {23, 0, 0, 0})
        Me.uscEnvSagyoPM1.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvSagyoPM1.Prp_Text = "23"
        Me.uscEnvSagyoPM1.Prp_Value = New Decimal(New Integer() {23, 0, 0, 0})
        Me.uscEnvSagyoPM1.Prp_VisibleSpin = True
        Me.uscEnvSagyoPM1.Size = New System.Drawing.Size(213, 26)
        Me.uscEnvSagyoPM1.TabIndex = 51
        '
        'uscEnvSagyoAM2
        '
        Me.uscEnvSagyoAM2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvSagyoAM2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvSagyoAM2.Location = New System.Drawing.Point(687, 338)
        Me.uscEnvSagyoAM2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvSagyoAM2.Name = "uscEnvSagyoAM2"
        Me.uscEnvSagyoAM2.Prp_DelSetMin = False
        Me.uscEnvSagyoAM2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvSagyoAM2.Prp_LblFontSize = 12.0!
        Me.uscEnvSagyoAM2.Prp_LblTani = "分"
        Me.uscEnvSagyoAM2.Prp_MaxValue = New Decimal(New Integer() {59, 0, 0, 0})
        Me.uscEnvSagyoAM2.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvSagyoAM2.Prp_Text = "0"
        Me.uscEnvSagyoAM2.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvSagyoAM2.Prp_VisibleLabel = False
        Me.uscEnvSagyoAM2.Prp_VisibleSpin = True
        Me.uscEnvSagyoAM2.Size = New System.Drawing.Size(82, 25)
        Me.uscEnvSagyoAM2.TabIndex = 50
        '
        'uscEnvSagyoAM1
        '
        Me.uscEnvSagyoAM1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvSagyoAM1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvSagyoAM1.Location = New System.Drawing.Point(476, 338)
        Me.uscEnvSagyoAM1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvSagyoAM1.Name = "uscEnvSagyoAM1"
        Me.uscEnvSagyoAM1.Prp_DelSetMin = False
        Me.uscEnvSagyoAM1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvSagyoAM1.Prp_LblFontSize = 12.0!
        Me.uscEnvSagyoAM1.Prp_LblTani = "時"
        Me.uscEnvSagyoAM1.Prp_LblTitle = "午前作業終了"
        Me.uscEnvSagyoAM1.Prp_MaxValue = New Decimal(New Integer() {23, 0, 0, 0})
        Me.uscEnvSagyoAM1.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvSagyoAM1.Prp_Text = "0"
        Me.uscEnvSagyoAM1.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvSagyoAM1.Prp_VisibleSpin = True
        Me.uscEnvSagyoAM1.Size = New System.Drawing.Size(213, 26)
        Me.uscEnvSagyoAM1.TabIndex = 49
        '
        'uscEnvHknShokuHokan2
        '
        Me.uscEnvHknShokuHokan2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknShokuHokan2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknShokuHokan2.Location = New System.Drawing.Point(713, 213)
        Me.uscEnvHknShokuHokan2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknShokuHokan2.Name = "uscEnvHknShokuHokan2"
        Me.uscEnvHknShokuHokan2.Prp_DecimalPlaces = 1
        Me.uscEnvHknShokuHokan2.Prp_DelSetMin = False
        Me.uscEnvHknShokuHokan2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknShokuHokan2.Prp_LblFontSize = 12.0!
        Me.uscEnvHknShokuHokan2.Prp_LblTani = "℃"
        Me.uscEnvHknShokuHokan2.Prp_LblTitle = "冷凍庫温度"
        Me.uscEnvHknShokuHokan2.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknShokuHokan2.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknShokuHokan2.Prp_Text = "99.9"
        Me.uscEnvHknShokuHokan2.Prp_Value = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknShokuHokan2.Prp_VisibleLabel = False
        Me.uscEnvHknShokuHokan2.Size = New System.Drawing.Size(80, 25)
        Me.uscEnvHknShokuHokan2.TabIndex = 46
        '
        'uscEnvHknGyunyuHokan2
        '
        Me.uscEnvHknGyunyuHokan2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknGyunyuHokan2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknGyunyuHokan2.Location = New System.Drawing.Point(713, 173)
        Me.uscEnvHknGyunyuHokan2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknGyunyuHokan2.Name = "uscEnvHknGyunyuHokan2"
        Me.uscEnvHknGyunyuHokan2.Prp_DecimalPlaces = 1
        Me.uscEnvHknGyunyuHokan2.Prp_DelSetMin = False
        Me.uscEnvHknGyunyuHokan2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknGyunyuHokan2.Prp_LblFontSize = 12.0!
        Me.uscEnvHknGyunyuHokan2.Prp_LblTani = "℃"
        Me.uscEnvHknGyunyuHokan2.Prp_LblTitle = "冷凍庫温度"
        Me.uscEnvHknGyunyuHokan2.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknGyunyuHokan2.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknGyunyuHokan2.Prp_Text = "99.9"
        Me.uscEnvHknGyunyuHokan2.Prp_Value = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknGyunyuHokan2.Prp_VisibleLabel = False
        Me.uscEnvHknGyunyuHokan2.Size = New System.Drawing.Size(80, 25)
        Me.uscEnvHknGyunyuHokan2.TabIndex = 44
        '
        'uscEnvHknHorei2
        '
        Me.uscEnvHknHorei2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknHorei2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknHorei2.Location = New System.Drawing.Point(713, 133)
        Me.uscEnvHknHorei2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknHorei2.Name = "uscEnvHknHorei2"
        Me.uscEnvHknHorei2.Prp_DecimalPlaces = 1
        Me.uscEnvHknHorei2.Prp_DelSetMin = False
        Me.uscEnvHknHorei2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknHorei2.Prp_LblFontSize = 12.0!
        Me.uscEnvHknHorei2.Prp_LblTani = "℃"
        Me.uscEnvHknHorei2.Prp_LblTitle = "冷凍庫温度"
        Me.uscEnvHknHorei2.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknHorei2.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknHorei2.Prp_Text = "99.9"
        Me.uscEnvHknHorei2.Prp_Value = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknHorei2.Prp_VisibleLabel = False
        Me.uscEnvHknHorei2.Size = New System.Drawing.Size(80, 25)
        Me.uscEnvHknHorei2.TabIndex = 42
        '
        'uscEnvHknEnso2
        '
        Me.uscEnvHknEnso2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknEnso2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknEnso2.Location = New System.Drawing.Point(713, 253)
        Me.uscEnvHknEnso2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknEnso2.Name = "uscEnvHknEnso2"
        Me.uscEnvHknEnso2.Prp_DecimalPlaces = 1
        Me.uscEnvHknEnso2.Prp_DelSetMin = False
        Me.uscEnvHknEnso2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknEnso2.Prp_LblFontSize = 12.0!
        Me.uscEnvHknEnso2.Prp_LblTani = "mg/l"
        Me.uscEnvHknEnso2.Prp_LblTitle = "残留塩素"
        Me.uscEnvHknEnso2.Prp_MaxValue = New Decimal(New Integer() {99999, 0, 0, 65536})
        Me.uscEnvHknEnso2.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvHknEnso2.Prp_Text = "9999.9"
        Me.uscEnvHknEnso2.Prp_Value = New Decimal(New Integer() {99999, 0, 0, 65536})
        Me.uscEnvHknEnso2.Prp_VisibleLabel = False
        Me.uscEnvHknEnso2.Size = New System.Drawing.Size(104, 25)
        Me.uscEnvHknEnso2.TabIndex = 48
        '
        'uscEnvHknEnso1
        '
        Me.uscEnvHknEnso1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknEnso1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknEnso1.Location = New System.Drawing.Point(474, 253)
        Me.uscEnvHknEnso1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknEnso1.Name = "uscEnvHknEnso1"
        Me.uscEnvHknEnso1.Prp_DecimalPlaces = 1
        Me.uscEnvHknEnso1.Prp_DelSetMin = False
        Me.uscEnvHknEnso1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknEnso1.Prp_LblFontSize = 12.0!
        Me.uscEnvHknEnso1.Prp_LblTani = "mg/l"
        Me.uscEnvHknEnso1.Prp_LblTitle = "残留塩素"
        Me.uscEnvHknEnso1.Prp_MaxValue = New Decimal(New Integer() {99999, 0, 0, 65536})
        Me.uscEnvHknEnso1.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvHknEnso1.Prp_Text = "9999.9"
        Me.uscEnvHknEnso1.Prp_Value = New Decimal(New Integer() {99999, 0, 0, 65536})
        Me.uscEnvHknEnso1.Size = New System.Drawing.Size(231, 27)
        Me.uscEnvHknEnso1.TabIndex = 47
        '
        'uscEnvHknShokuHokan1
        '
        Me.uscEnvHknShokuHokan1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknShokuHokan1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknShokuHokan1.Location = New System.Drawing.Point(474, 213)
        Me.uscEnvHknShokuHokan1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknShokuHokan1.Name = "uscEnvHknShokuHokan1"
        Me.uscEnvHknShokuHokan1.Prp_DecimalPlaces = 1
        Me.uscEnvHknShokuHokan1.Prp_DelSetMin = False
        Me.uscEnvHknShokuHokan1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknShokuHokan1.Prp_LblFontSize = 10.0!
        Me.uscEnvHknShokuHokan1.Prp_LblTani = "℃"
        Me.uscEnvHknShokuHokan1.Prp_LblTitle = "食材保管庫温度"
        Me.uscEnvHknShokuHokan1.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknShokuHokan1.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknShokuHokan1.Prp_Text = "-99.9"
        Me.uscEnvHknShokuHokan1.Prp_Value = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknShokuHokan1.Size = New System.Drawing.Size(231, 27)
        Me.uscEnvHknShokuHokan1.TabIndex = 45
        '
        'uscEnvHknGyunyuHokan1
        '
        Me.uscEnvHknGyunyuHokan1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknGyunyuHokan1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknGyunyuHokan1.Location = New System.Drawing.Point(474, 173)
        Me.uscEnvHknGyunyuHokan1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknGyunyuHokan1.Name = "uscEnvHknGyunyuHokan1"
        Me.uscEnvHknGyunyuHokan1.Prp_DecimalPlaces = 1
        Me.uscEnvHknGyunyuHokan1.Prp_DelSetMin = False
        Me.uscEnvHknGyunyuHokan1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknGyunyuHokan1.Prp_LblFontSize = 10.0!
        Me.uscEnvHknGyunyuHokan1.Prp_LblTani = "℃"
        Me.uscEnvHknGyunyuHokan1.Prp_LblTitle = "牛乳保管庫温度"
        Me.uscEnvHknGyunyuHokan1.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknGyunyuHokan1.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknGyunyuHokan1.Prp_Text = "-99.9"
        Me.uscEnvHknGyunyuHokan1.Prp_Value = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknGyunyuHokan1.Size = New System.Drawing.Size(231, 26)
        Me.uscEnvHknGyunyuHokan1.TabIndex = 43
        '
        'uscEnvHknHorei1
        '
        Me.uscEnvHknHorei1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknHorei1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknHorei1.Location = New System.Drawing.Point(474, 133)
        Me.uscEnvHknHorei1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknHorei1.Name = "uscEnvHknHorei1"
        Me.uscEnvHknHorei1.Prp_DecimalPlaces = 1
        Me.uscEnvHknHorei1.Prp_DelSetMin = False
        Me.uscEnvHknHorei1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknHorei1.Prp_LblFontSize = 12.0!
        Me.uscEnvHknHorei1.Prp_LblTani = "℃"
        Me.uscEnvHknHorei1.Prp_LblTitle = "保冷庫温度"
        Me.uscEnvHknHorei1.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknHorei1.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknHorei1.Prp_Text = "-99.9"
        Me.uscEnvHknHorei1.Prp_Value = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknHorei1.Size = New System.Drawing.Size(213, 28)
        Me.uscEnvHknHorei1.TabIndex = 41
        '
        'uscEnvHknReitou2
        '
        Me.uscEnvHknReitou2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknReitou2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknReitou2.Location = New System.Drawing.Point(713, 93)
        Me.uscEnvHknReitou2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknReitou2.Name = "uscEnvHknReitou2"
        Me.uscEnvHknReitou2.Prp_DecimalPlaces = 1
        Me.uscEnvHknReitou2.Prp_DelSetMin = False
        Me.uscEnvHknReitou2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknReitou2.Prp_LblFontSize = 12.0!
        Me.uscEnvHknReitou2.Prp_LblTani = "℃"
        Me.uscEnvHknReitou2.Prp_LblTitle = "冷凍庫温度"
        Me.uscEnvHknReitou2.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknReitou2.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknReitou2.Prp_Text = "99.9"
        Me.uscEnvHknReitou2.Prp_Value = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknReitou2.Prp_VisibleLabel = False
        Me.uscEnvHknReitou2.Size = New System.Drawing.Size(80, 25)
        Me.uscEnvHknReitou2.TabIndex = 40
        '
        'uscEnvHknReizou2
        '
        Me.uscEnvHknReizou2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknReizou2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknReizou2.Location = New System.Drawing.Point(713, 53)
        Me.uscEnvHknReizou2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknReizou2.Name = "uscEnvHknReizou2"
        Me.uscEnvHknReizou2.Prp_DecimalPlaces = 1
        Me.uscEnvHknReizou2.Prp_DelSetMin = False
        Me.uscEnvHknReizou2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknReizou2.Prp_LblFontSize = 12.0!
        Me.uscEnvHknReizou2.Prp_LblTani = "℃"
        Me.uscEnvHknReizou2.Prp_LblTitle = "冷凍庫温度"
        Me.uscEnvHknReizou2.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknReizou2.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknReizou2.Prp_Text = "99.9"
        Me.uscEnvHknReizou2.Prp_Value = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknReizou2.Prp_VisibleLabel = False
        Me.uscEnvHknReizou2.Size = New System.Drawing.Size(80, 25)
        Me.uscEnvHknReizou2.TabIndex = 36
        '
        'LblLabel4
        '
        Me.LblLabel4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel4.Location = New System.Drawing.Point(440, 306)
        Me.LblLabel4.Name = "LblLabel4"
        Me.LblLabel4.Size = New System.Drawing.Size(200, 22)
        Me.LblLabel4.TabIndex = 37
        Me.LblLabel4.Text = "作　業　終　了　時　間"
        '
        'uscEnvZanFukusyoku
        '
        Me.uscEnvZanFukusyoku.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvZanFukusyoku.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvZanFukusyoku.Location = New System.Drawing.Point(83, 356)
        Me.uscEnvZanFukusyoku.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvZanFukusyoku.Name = "uscEnvZanFukusyoku"
        Me.uscEnvZanFukusyoku.Prp_DecimalPlaces = 2
        Me.uscEnvZanFukusyoku.Prp_DelSetMin = False
        Me.uscEnvZanFukusyoku.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvZanFukusyoku.Prp_Kanma = True
        Me.uscEnvZanFukusyoku.Prp_LblFontSize = 12.0!
        Me.uscEnvZanFukusyoku.Prp_LblTani = "Kg"
        Me.uscEnvZanFukusyoku.Prp_LblTitle = "副　食"
        Me.uscEnvZanFukusyoku.Prp_MaxValue = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me.uscEnvZanFukusyoku.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvZanFukusyoku.Prp_Text = "999.99"
        Me.uscEnvZanFukusyoku.Prp_Value = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me.uscEnvZanFukusyoku.Size = New System.Drawing.Size(250, 26)
        Me.uscEnvZanFukusyoku.TabIndex = 34
        '
        'uscEnvZanGyunyu
        '
        Me.uscEnvZanGyunyu.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvZanGyunyu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvZanGyunyu.Location = New System.Drawing.Point(83, 311)
        Me.uscEnvZanGyunyu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvZanGyunyu.Name = "uscEnvZanGyunyu"
        Me.uscEnvZanGyunyu.Prp_DecimalPlaces = 2
        Me.uscEnvZanGyunyu.Prp_DelSetMin = False
        Me.uscEnvZanGyunyu.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvZanGyunyu.Prp_Kanma = True
        Me.uscEnvZanGyunyu.Prp_LblFontSize = 12.0!
        Me.uscEnvZanGyunyu.Prp_LblTani = "本"
        Me.uscEnvZanGyunyu.Prp_LblTitle = "牛　乳"
        Me.uscEnvZanGyunyu.Prp_MaxValue = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me.uscEnvZanGyunyu.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvZanGyunyu.Prp_Text = "999.99"
        Me.uscEnvZanGyunyu.Prp_Value = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me.uscEnvZanGyunyu.Size = New System.Drawing.Size(250, 26)
        Me.uscEnvZanGyunyu.TabIndex = 33
        '
        'uscEnvZanShusyoku
        '
        Me.uscEnvZanShusyoku.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvZanShusyoku.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvZanShusyoku.Location = New System.Drawing.Point(83, 267)
        Me.uscEnvZanShusyoku.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvZanShusyoku.Name = "uscEnvZanShusyoku"
        Me.uscEnvZanShusyoku.Prp_DecimalPlaces = 2
        Me.uscEnvZanShusyoku.Prp_DelSetMin = False
        Me.uscEnvZanShusyoku.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvZanShusyoku.Prp_Kanma = True
        Me.uscEnvZanShusyoku.Prp_LblFontSize = 12.0!
        Me.uscEnvZanShusyoku.Prp_LblTani = "Kg"
        Me.uscEnvZanShusyoku.Prp_LblTitle = "主　食"
        Me.uscEnvZanShusyoku.Prp_MaxValue = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me.uscEnvZanShusyoku.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvZanShusyoku.Prp_Text = "999.99"
        Me.uscEnvZanShusyoku.Prp_Value = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me.uscEnvZanShusyoku.Size = New System.Drawing.Size(250, 26)
        Me.uscEnvZanShusyoku.TabIndex = 32
        '
        'LblLabel2
        '
        Me.LblLabel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel2.Location = New System.Drawing.Point(43, 229)
        Me.LblLabel2.Name = "LblLabel2"
        Me.LblLabel2.Size = New System.Drawing.Size(125, 22)
        Me.LblLabel2.TabIndex = 31
        Me.LblLabel2.Text = "残　菜　量"
        '
        'uscEnvTenShitudo2
        '
        Me.uscEnvTenShitudo2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvTenShitudo2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvTenShitudo2.Location = New System.Drawing.Point(295, 153)
        Me.uscEnvTenShitudo2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvTenShitudo2.Name = "uscEnvTenShitudo2"
        Me.uscEnvTenShitudo2.Prp_DelSetMin = False
        Me.uscEnvTenShitudo2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvTenShitudo2.Prp_LblFontSize = 12.0!
        Me.uscEnvTenShitudo2.Prp_LblTani = "％"
        Me.uscEnvTenShitudo2.Prp_LblTitle = "気　温"
        Me.uscEnvTenShitudo2.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscEnvTenShitudo2.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvTenShitudo2.Prp_Text = "99"
        Me.uscEnvTenShitudo2.Prp_Value = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscEnvTenShitudo2.Prp_VisibleLabel = False
        Me.uscEnvTenShitudo2.Size = New System.Drawing.Size(83, 25)
        Me.uscEnvTenShitudo2.TabIndex = 30
        '
        'uscEnvTenShitudo1
        '
        Me.uscEnvTenShitudo1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvTenShitudo1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvTenShitudo1.Location = New System.Drawing.Point(83, 153)
        Me.uscEnvTenShitudo1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvTenShitudo1.Name = "uscEnvTenShitudo1"
        Me.uscEnvTenShitudo1.Prp_DelSetMin = False
        Me.uscEnvTenShitudo1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvTenShitudo1.Prp_LblFontSize = 12.0!
        Me.uscEnvTenShitudo1.Prp_LblTani = "％"
        Me.uscEnvTenShitudo1.Prp_LblTitle = "湿　度"
        Me.uscEnvTenShitudo1.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscEnvTenShitudo1.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvTenShitudo1.Prp_Text = "0"
        Me.uscEnvTenShitudo1.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEnvTenShitudo1.Size = New System.Drawing.Size(204, 29)
        Me.uscEnvTenShitudo1.TabIndex = 29
        '
        'uscEnvTenKion2
        '
        Me.uscEnvTenKion2.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvTenKion2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvTenKion2.Location = New System.Drawing.Point(295, 105)
        Me.uscEnvTenKion2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvTenKion2.Name = "uscEnvTenKion2"
        Me.uscEnvTenKion2.Prp_DecimalPlaces = 1
        Me.uscEnvTenKion2.Prp_DelSetMin = False
        Me.uscEnvTenKion2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvTenKion2.Prp_LblFontSize = 12.0!
        Me.uscEnvTenKion2.Prp_LblTani = "℃"
        Me.uscEnvTenKion2.Prp_LblTitle = "気　温"
        Me.uscEnvTenKion2.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvTenKion2.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvTenKion2.Prp_Text = "99.9"
        Me.uscEnvTenKion2.Prp_Value = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvTenKion2.Prp_VisibleLabel = False
        Me.uscEnvTenKion2.Size = New System.Drawing.Size(83, 25)
        Me.uscEnvTenKion2.TabIndex = 28
        '
        'uscEnvHknReitou1
        '
        Me.uscEnvHknReitou1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknReitou1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknReitou1.Location = New System.Drawing.Point(474, 93)
        Me.uscEnvHknReitou1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknReitou1.Name = "uscEnvHknReitou1"
        Me.uscEnvHknReitou1.Prp_DecimalPlaces = 1
        Me.uscEnvHknReitou1.Prp_DelSetMin = False
        Me.uscEnvHknReitou1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknReitou1.Prp_LblFontSize = 12.0!
        Me.uscEnvHknReitou1.Prp_LblTani = "℃"
        Me.uscEnvHknReitou1.Prp_LblTitle = "冷凍庫温度"
        Me.uscEnvHknReitou1.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknReitou1.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknReitou1.Prp_Text = "-99.9"
        Me.uscEnvHknReitou1.Prp_Value = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknReitou1.Size = New System.Drawing.Size(213, 26)
        Me.uscEnvHknReitou1.TabIndex = 39
        '
        'uscEnvHknReizou1
        '
        Me.uscEnvHknReizou1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvHknReizou1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvHknReizou1.Location = New System.Drawing.Point(474, 53)
        Me.uscEnvHknReizou1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvHknReizou1.Name = "uscEnvHknReizou1"
        Me.uscEnvHknReizou1.Prp_DecimalPlaces = 1
        Me.uscEnvHknReizou1.Prp_DelSetMin = False
        Me.uscEnvHknReizou1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvHknReizou1.Prp_LblFontSize = 12.0!
        Me.uscEnvHknReizou1.Prp_LblTani = "℃"
        Me.uscEnvHknReizou1.Prp_LblTitle = "冷蔵庫温度"
        Me.uscEnvHknReizou1.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvHknReizou1.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknReizou1.Prp_Text = "-99.9"
        Me.uscEnvHknReizou1.Prp_Value = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvHknReizou1.Size = New System.Drawing.Size(213, 27)
        Me.uscEnvHknReizou1.TabIndex = 35
        '
        'uscEnvTenKion1
        '
        Me.uscEnvTenKion1.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvTenKion1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvTenKion1.Location = New System.Drawing.Point(83, 105)
        Me.uscEnvTenKion1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvTenKion1.Name = "uscEnvTenKion1"
        Me.uscEnvTenKion1.Prp_DecimalPlaces = 1
        Me.uscEnvTenKion1.Prp_DelSetMin = False
        Me.uscEnvTenKion1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvTenKion1.Prp_LblFontSize = 12.0!
        Me.uscEnvTenKion1.Prp_LblTani = "℃"
        Me.uscEnvTenKion1.Prp_LblTitle = "気　温"
        Me.uscEnvTenKion1.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 65536})
        Me.uscEnvTenKion1.Prp_MinValue = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvTenKion1.Prp_Text = "-99.9"
        Me.uscEnvTenKion1.Prp_Value = New Decimal(New Integer() {999, 0, 0, -2147418112})
        Me.uscEnvTenKion1.Size = New System.Drawing.Size(204, 27)
        Me.uscEnvTenKion1.TabIndex = 27
        '
        'uscEnvTenTenki
        '
        Me.uscEnvTenTenki.BackColor = System.Drawing.Color.Transparent
        Me.uscEnvTenTenki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEnvTenTenki.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.uscEnvTenTenki.Location = New System.Drawing.Point(83, 57)
        Me.uscEnvTenTenki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEnvTenTenki.Name = "uscEnvTenTenki"
        Me.uscEnvTenTenki.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEnvTenTenki.Prp_ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.uscEnvTenTenki.Prp_LblFontSize = 12.0!
        Me.uscEnvTenTenki.Prp_LblTitle = "天　気"
        Me.uscEnvTenTenki.Prp_MaxByteLength = 20
        Me.uscEnvTenTenki.Prp_Text = "12345678901234567890"
        Me.uscEnvTenTenki.Size = New System.Drawing.Size(299, 26)
        Me.uscEnvTenTenki.TabIndex = 25
        '
        'lblLabel1
        '
        Me.lblLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLabel1.Location = New System.Drawing.Point(43, 26)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(74, 22)
        Me.lblLabel1.TabIndex = 26
        Me.lblLabel1.Text = "天　候"
        '
        'tabPageJsk
        '
        Me.tabPageJsk.Controls.Add(Me.pnlTtlTanka)
        Me.tabPageJsk.Location = New System.Drawing.Point(4, 31)
        Me.tabPageJsk.Name = "tabPageJsk"
        Me.tabPageJsk.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageJsk.Size = New System.Drawing.Size(994, 508)
        Me.tabPageJsk.TabIndex = 0
        Me.tabPageJsk.Text = "納品実績入力"
        Me.tabPageJsk.UseVisualStyleBackColor = True
        '
        'tabPageZan
        '
        Me.tabPageZan.Location = New System.Drawing.Point(4, 31)
        Me.tabPageZan.Name = "tabPageZan"
        Me.tabPageZan.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageZan.Size = New System.Drawing.Size(994, 508)
        Me.tabPageZan.TabIndex = 3
        Me.tabPageZan.Text = "残食入力"
        Me.tabPageZan.UseVisualStyleBackColor = True
        '
        'tabPageEnv
        '
        Me.tabPageEnv.Controls.Add(Me.grpKankyo)
        Me.tabPageEnv.Location = New System.Drawing.Point(4, 31)
        Me.tabPageEnv.Name = "tabPageEnv"
        Me.tabPageEnv.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageEnv.Size = New System.Drawing.Size(994, 508)
        Me.tabPageEnv.TabIndex = 4
        Me.tabPageEnv.Text = "環境入力"
        Me.tabPageEnv.UseVisualStyleBackColor = True
        '
        'frmBaseEditKonAdjJsk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmBaseEditKonAdjJsk"
        Me.tabMain.ResumeLayout(False)
        Me.tabPageKon1.ResumeLayout(False)
        Me.tabPageEiyoka.ResumeLayout(False)
        Me.pnlTtlg.ResumeLayout(False)
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        Me.GrpGroupBox1.ResumeLayout(False)
        Me.pnlTtlTanka.ResumeLayout(False)
        Me.grpKankyo.ResumeLayout(False)
        Me.tabPageJsk.ResumeLayout(False)
        Me.tabPageEnv.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
