<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class uscRyoriSelSisetu
    Inherits uscBaseOrgPnl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'コンポーネント デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャはコンポーネント デザイナーで必要です。
    'コンポーネント デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscRyoriSelSisetu))
        Me.trvTkt = New System.Windows.Forms.TreeView()
        Me.spdListRyo = New uscComList()
        Me.picPicture = New picPictureBox()
        Me.spdListShn = New uscComList()
        Me.pnlShn = New pnlPanel()
        Me.uscRdoShnName = New uscRadioGrpEx12()
        Me.uscEiyokaMain = New uscEiyokaMain()
        Me.lblRyoCnt = New lblLabel()
        Me.grpSerch = New grpGroupBox()
        Me.pnlDaigaeSerch = New pnlPanel()
        Me.chkKanaDisp = New chkCheckBox()
        Me.chkDaigaeNasi = New chkCheckBox()
        Me.chkDaigaeAri = New chkCheckBox()
        Me.LblDaigae = New lblCornerLabel()
        Me.txtSerchText = New rxtRichTextBox()
        Me.uscRdoRyoShn = New uscComRadioGrp()
        Me.chkSerchAll = New chkCheckBox()
        Me.uscRdoZai = New uscRadioGrpEx2()
        Me.uscRdoRyoKbn = New uscRadioGrpEx2()
        Me.btnListSel = New btnButton()
        Me.grpRyoNameSearch = New grpGroupBox()
        Me.txtRyoNameSearch = New rxtRichTextBox()
        Me.btnRyoNameSearch = New btnButton()
        Me.pnlPanel.SuspendLayout()
        CType(Me.picPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlShn.SuspendLayout()
        Me.grpSerch.SuspendLayout()
        Me.pnlDaigaeSerch.SuspendLayout()
        Me.grpRyoNameSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.grpRyoNameSearch)
        Me.pnlPanel.Controls.Add(Me.btnListSel)
        Me.pnlPanel.Controls.Add(Me.grpSerch)
        Me.pnlPanel.Controls.Add(Me.lblRyoCnt)
        Me.pnlPanel.Controls.Add(Me.spdListRyo)
        Me.pnlPanel.Controls.Add(Me.pnlShn)
        Me.pnlPanel.Controls.Add(Me.trvTkt)
        Me.pnlPanel.Size = New System.Drawing.Size(1000, 686)
        '
        'trvTkt
        '
        Me.trvTkt.HideSelection = False
        Me.trvTkt.LineColor = System.Drawing.Color.DarkGreen
        Me.trvTkt.Location = New System.Drawing.Point(3, 27)
        Me.trvTkt.Name = "trvTkt"
        Me.trvTkt.Size = New System.Drawing.Size(181, 654)
        Me.trvTkt.TabIndex = 1
        '
        'spdListRyo
        '
        Me.spdListRyo.BackColor = System.Drawing.Color.Transparent
        Me.spdListRyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdListRyo.Location = New System.Drawing.Point(187, 137)
        Me.spdListRyo.Margin = New System.Windows.Forms.Padding(4)
        Me.spdListRyo.Name = "spdListRyo"
        Me.spdListRyo.Size = New System.Drawing.Size(419, 544)
        Me.spdListRyo.TabIndex = 3
        Me.spdListRyo.TabStop = False
        '
        'picPicture
        '
        Me.picPicture.BackColor = System.Drawing.Color.White
        Me.picPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPicture.Location = New System.Drawing.Point(2, 104)
        Me.picPicture.Name = "picPicture"
        Me.picPicture.Size = New System.Drawing.Size(378, 229)
        Me.picPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPicture.TabIndex = 149
        Me.picPicture.TabStop = False
        Me.picPicture.Visible = False
        '
        'spdListShn
        '
        Me.spdListShn.BackColor = System.Drawing.Color.Transparent
        Me.spdListShn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdListShn.Location = New System.Drawing.Point(3, 104)
        Me.spdListShn.Margin = New System.Windows.Forms.Padding(4)
        Me.spdListShn.Name = "spdListShn"
        Me.spdListShn.Size = New System.Drawing.Size(380, 384)
        Me.spdListShn.TabIndex = 0
        Me.spdListShn.TabStop = False
        '
        'pnlShn
        '
        Me.pnlShn.Controls.Add(Me.uscRdoShnName)
        Me.pnlShn.Controls.Add(Me.uscEiyokaMain)
        Me.pnlShn.Controls.Add(Me.spdListShn)
        Me.pnlShn.Controls.Add(Me.picPicture)
        Me.pnlShn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlShn.Location = New System.Drawing.Point(613, 141)
        Me.pnlShn.Name = "pnlShn"
        Me.pnlShn.Size = New System.Drawing.Size(386, 737)
        Me.pnlShn.TabIndex = 4
        '
        'uscRdoShnName
        '
        Me.uscRdoShnName.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoShnName.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoShnName.Location = New System.Drawing.Point(4, 79)
        Me.uscRdoShnName.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoShnName.Name = "uscRdoShnName"
        Me.uscRdoShnName.Prp_BtnSize = New System.Drawing.Size(187, 24)
        Me.uscRdoShnName.Prp_BtnTitle1 = "食品名"
        Me.uscRdoShnName.Prp_BtnTitle2 = "料理画像"
        Me.uscRdoShnName.Prp_BtnTitle3 = ""
        Me.uscRdoShnName.Prp_PaddingLeft = 0
        Me.uscRdoShnName.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoShnName.Prp_TbnMode = True
        Me.uscRdoShnName.Size = New System.Drawing.Size(377, 23)
        Me.uscRdoShnName.TabIndex = 153
        '
        'uscEiyokaMain
        '
        Me.uscEiyokaMain.BackColor = System.Drawing.Color.Transparent
        Me.uscEiyokaMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.uscEiyokaMain.Location = New System.Drawing.Point(14, 4)
        Me.uscEiyokaMain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.uscEiyokaMain.Name = "uscEiyokaMain"
        Me.uscEiyokaMain.Prp_FontSize = clsEnum.e_font_size.fontsize_10
        Me.uscEiyokaMain.Prp_RowHeight = 18
        Me.uscEiyokaMain.Size = New System.Drawing.Size(362, 63)
        Me.uscEiyokaMain.TabIndex = 152
        Me.uscEiyokaMain.TabStop = False
        '
        'lblRyoCnt
        '
        Me.lblRyoCnt.Location = New System.Drawing.Point(106, 6)
        Me.lblRyoCnt.Name = "lblRyoCnt"
        Me.lblRyoCnt.Size = New System.Drawing.Size(78, 20)
        Me.lblRyoCnt.TabIndex = 0
        Me.lblRyoCnt.Text = "0 件"
        Me.lblRyoCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpSerch
        '
        Me.grpSerch.Controls.Add(Me.pnlDaigaeSerch)
        Me.grpSerch.Controls.Add(Me.txtSerchText)
        Me.grpSerch.Controls.Add(Me.uscRdoRyoShn)
        Me.grpSerch.Controls.Add(Me.chkSerchAll)
        Me.grpSerch.Controls.Add(Me.uscRdoZai)
        Me.grpSerch.Controls.Add(Me.uscRdoRyoKbn)
        Me.grpSerch.Location = New System.Drawing.Point(190, 7)
        Me.grpSerch.Name = "grpSerch"
        Me.grpSerch.Size = New System.Drawing.Size(809, 128)
        Me.grpSerch.TabIndex = 2
        Me.grpSerch.TabStop = False
        Me.grpSerch.Text = "検索条件"
        '
        'pnlDaigaeSerch
        '
        Me.pnlDaigaeSerch.Controls.Add(Me.chkKanaDisp)
        Me.pnlDaigaeSerch.Controls.Add(Me.chkDaigaeNasi)
        Me.pnlDaigaeSerch.Controls.Add(Me.chkDaigaeAri)
        Me.pnlDaigaeSerch.Controls.Add(Me.LblDaigae)
        Me.pnlDaigaeSerch.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlDaigaeSerch.Location = New System.Drawing.Point(197, 102)
        Me.pnlDaigaeSerch.Name = "pnlDaigaeSerch"
        Me.pnlDaigaeSerch.Size = New System.Drawing.Size(219, 23)
        Me.pnlDaigaeSerch.TabIndex = 9
        '
        'chkKanaDisp
        '
        Me.chkKanaDisp.AutoSize = True
        Me.chkKanaDisp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkKanaDisp.Location = New System.Drawing.Point(2, 5)
        Me.chkKanaDisp.Name = "chkKanaDisp"
        Me.chkKanaDisp.Size = New System.Drawing.Size(82, 17)
        Me.chkKanaDisp.TabIndex = 0
        Me.chkKanaDisp.Text = "かな表示"
        '
        'chkDaigaeNasi
        '
        Me.chkDaigaeNasi.AutoSize = True
        Me.chkDaigaeNasi.Checked = True
        Me.chkDaigaeNasi.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDaigaeNasi.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDaigaeNasi.Location = New System.Drawing.Point(176, 5)
        Me.chkDaigaeNasi.Name = "chkDaigaeNasi"
        Me.chkDaigaeNasi.Prp_Checked = True
        Me.chkDaigaeNasi.Size = New System.Drawing.Size(40, 17)
        Me.chkDaigaeNasi.TabIndex = 2
        Me.chkDaigaeNasi.Text = "未"
        Me.chkDaigaeNasi.UseVisualStyleBackColor = True
        '
        'chkDaigaeAri
        '
        Me.chkDaigaeAri.AutoSize = True
        Me.chkDaigaeAri.Checked = True
        Me.chkDaigaeAri.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDaigaeAri.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDaigaeAri.Location = New System.Drawing.Point(132, 5)
        Me.chkDaigaeAri.Name = "chkDaigaeAri"
        Me.chkDaigaeAri.Prp_Checked = True
        Me.chkDaigaeAri.Size = New System.Drawing.Size(40, 17)
        Me.chkDaigaeAri.TabIndex = 1
        Me.chkDaigaeAri.Text = "済"
        Me.chkDaigaeAri.UseVisualStyleBackColor = True
        '
        'LblDaigae
        '
        Me.LblDaigae.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LblDaigae.ForeColor = System.Drawing.Color.White
        Me.LblDaigae.Location = New System.Drawing.Point(83, 2)
        Me.LblDaigae.Name = "LblDaigae"
        Me.LblDaigae.Prp_FontSize = clsEnum.e_font_size.fontsize_10
        Me.LblDaigae.Size = New System.Drawing.Size(45, 20)
        Me.LblDaigae.TabIndex = 14
        Me.LblDaigae.Text = "代替"
        Me.LblDaigae.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSerchText
        '
        Me.txtSerchText.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSerchText.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtSerchText.Location = New System.Drawing.Point(243, 77)
        Me.txtSerchText.MaxLength = 22
        Me.txtSerchText.Multiline = False
        Me.txtSerchText.Name = "txtSerchText"
        Me.txtSerchText.Size = New System.Drawing.Size(168, 21)
        Me.txtSerchText.TabIndex = 3
        Me.txtSerchText.Text = "12345678901234567890"
        '
        'uscRdoRyoShn
        '
        Me.uscRdoRyoShn.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoRyoShn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoRyoShn.Location = New System.Drawing.Point(-13, 76)
        Me.uscRdoRyoShn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoRyoShn.Name = "uscRdoRyoShn"
        Me.uscRdoRyoShn.Prp_FontSize = clsEnum.e_font_size.fontsize_10
        Me.uscRdoRyoShn.Prp_LblFontSize = 10.0!
        Me.uscRdoRyoShn.Prp_rdoCount = 2
        Me.uscRdoRyoShn.Prp_rdoPtn = clsEnum.e_com_size.midium_large
        Me.uscRdoRyoShn.Prp_rdoTitle1 = "料理名検索"
        Me.uscRdoRyoShn.Prp_rdoTitle2 = "食品名検索"
        Me.uscRdoRyoShn.Prp_VisibleLabel = False
        Me.uscRdoRyoShn.Size = New System.Drawing.Size(254, 28)
        Me.uscRdoRyoShn.TabIndex = 2
        '
        'chkSerchAll
        '
        Me.chkSerchAll.AutoSize = True
        Me.chkSerchAll.Checked = True
        Me.chkSerchAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSerchAll.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSerchAll.Location = New System.Drawing.Point(11, 105)
        Me.chkSerchAll.Name = "chkSerchAll"
        Me.chkSerchAll.Prp_Checked = True
        Me.chkSerchAll.Size = New System.Drawing.Size(180, 17)
        Me.chkSerchAll.TabIndex = 4
        Me.chkSerchAll.Text = "全ての調理形態から検索"
        Me.chkSerchAll.UseVisualStyleBackColor = True
        '
        'uscRdoZai
        '
        Me.uscRdoZai.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoZai.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoZai.Location = New System.Drawing.Point(3, 47)
        Me.uscRdoZai.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoZai.Name = "uscRdoZai"
        Me.uscRdoZai.Prp_BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.uscRdoZai.Prp_BtnSize = New System.Drawing.Size(61, 25)
        Me.uscRdoZai.Prp_BtnTitle1 = "Rdo111"
        Me.uscRdoZai.Prp_BtnTitle10 = "Rdo010"
        Me.uscRdoZai.Prp_BtnTitle11 = "Rdo011"
        Me.uscRdoZai.Prp_BtnTitle12 = "Rdo012"
        Me.uscRdoZai.Prp_BtnTitle13 = "Rdo013"
        Me.uscRdoZai.Prp_BtnTitle2 = "Rdo222"
        Me.uscRdoZai.Prp_BtnTitle3 = "Rdo333"
        Me.uscRdoZai.Prp_BtnTitle4 = "Rdo444"
        Me.uscRdoZai.Prp_BtnTitle5 = "Rdo555"
        Me.uscRdoZai.Prp_BtnTitle6 = "Rdo666"
        Me.uscRdoZai.Prp_BtnTitle7 = "Rdo777"
        Me.uscRdoZai.Prp_BtnTitle8 = "Rdo888"
        Me.uscRdoZai.Prp_BtnTitle9 = "Rdo999"
        Me.uscRdoZai.Prp_FlpFontSize = clsEnum.e_font_size.fontsize_10
        Me.uscRdoZai.Prp_PaddingLeft = 0
        Me.uscRdoZai.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoZai.Prp_TbnMode = True
        Me.uscRdoZai.Prp_VisibleLabel = False
        Me.uscRdoZai.Size = New System.Drawing.Size(807, 27)
        Me.uscRdoZai.TabIndex = 1
        '
        'uscRdoRyoKbn
        '
        Me.uscRdoRyoKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoRyoKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoRyoKbn.Location = New System.Drawing.Point(3, 20)
        Me.uscRdoRyoKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoRyoKbn.Name = "uscRdoRyoKbn"
        Me.uscRdoRyoKbn.Prp_BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.uscRdoRyoKbn.Prp_BtnSize = New System.Drawing.Size(61, 25)
        Me.uscRdoRyoKbn.Prp_BtnTitle1 = "Rdo111"
        Me.uscRdoRyoKbn.Prp_BtnTitle10 = "Rdo010"
        Me.uscRdoRyoKbn.Prp_BtnTitle11 = "Rdo011"
        Me.uscRdoRyoKbn.Prp_BtnTitle12 = "Rdo012"
        Me.uscRdoRyoKbn.Prp_BtnTitle13 = "Rdo013"
        Me.uscRdoRyoKbn.Prp_BtnTitle2 = "Rdo222"
        Me.uscRdoRyoKbn.Prp_BtnTitle3 = "Rdo333"
        Me.uscRdoRyoKbn.Prp_BtnTitle4 = "Rdo444"
        Me.uscRdoRyoKbn.Prp_BtnTitle5 = "Rdo555"
        Me.uscRdoRyoKbn.Prp_BtnTitle6 = "Rdo666"
        Me.uscRdoRyoKbn.Prp_BtnTitle7 = "Rdo777"
        Me.uscRdoRyoKbn.Prp_BtnTitle8 = "Rdo888"
        Me.uscRdoRyoKbn.Prp_BtnTitle9 = "Rdo999"
        Me.uscRdoRyoKbn.Prp_FlpFontSize = clsEnum.e_font_size.fontsize_10
        Me.uscRdoRyoKbn.Prp_PaddingLeft = 0
        Me.uscRdoRyoKbn.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoRyoKbn.Prp_TbnMode = True
        Me.uscRdoRyoKbn.Prp_VisibleLabel = False
        Me.uscRdoRyoKbn.Size = New System.Drawing.Size(807, 27)
        Me.uscRdoRyoKbn.TabIndex = 0
        '
        'btnListSel
        '
        Me.btnListSel.BackColor = System.Drawing.Color.Linen
        Me.btnListSel.BackgroundImage = CType(resources.GetObject("btnListSel.BackgroundImage"), System.Drawing.Image)
        Me.btnListSel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnListSel.Location = New System.Drawing.Point(719, 643)
        Me.btnListSel.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnListSel.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnListSel.Name = "btnListSel"
        Me.btnListSel.Prp_ButtonSize = clsEnum.e_btn_size.w120h40
        Me.btnListSel.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnListSel.Size = New System.Drawing.Size(120, 40)
        Me.btnListSel.TabIndex = 153
        Me.btnListSel.Text = "一覧表示"
        Me.btnListSel.UseVisualStyleBackColor = False
        '
        'grpRyoNameSearch
        '
        Me.grpRyoNameSearch.Controls.Add(Me.txtRyoNameSearch)
        Me.grpRyoNameSearch.Controls.Add(Me.btnRyoNameSearch)
        Me.grpRyoNameSearch.Location = New System.Drawing.Point(4, 6)
        Me.grpRyoNameSearch.Name = "grpRyoNameSearch"
        Me.grpRyoNameSearch.Size = New System.Drawing.Size(182, 80)
        Me.grpRyoNameSearch.TabIndex = 0
        Me.grpRyoNameSearch.TabStop = False
        Me.grpRyoNameSearch.Text = "料理名検索"
        Me.grpRyoNameSearch.Visible = False
        '
        'txtRyoNameSearch
        '
        Me.txtRyoNameSearch.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRyoNameSearch.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtRyoNameSearch.Location = New System.Drawing.Point(6, 22)
        Me.txtRyoNameSearch.MaxLength = 36
        Me.txtRyoNameSearch.Multiline = False
        Me.txtRyoNameSearch.Name = "txtRyoNameSearch"
        Me.txtRyoNameSearch.Size = New System.Drawing.Size(168, 21)
        Me.txtRyoNameSearch.TabIndex = 1
        Me.txtRyoNameSearch.Text = "123456789012345678901234567890123456"
        '
        'btnRyoNameSearch
        '
        Me.btnRyoNameSearch.BackgroundImage = CType(resources.GetObject("btnRyoNameSearch.BackgroundImage"), System.Drawing.Image)
        Me.btnRyoNameSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRyoNameSearch.Location = New System.Drawing.Point(130, 49)
        Me.btnRyoNameSearch.MaximumSize = New System.Drawing.Size(50, 25)
        Me.btnRyoNameSearch.MinimumSize = New System.Drawing.Size(50, 25)
        Me.btnRyoNameSearch.Name = "btnRyoNameSearch"
        Me.btnRyoNameSearch.Prp_ButtonSize = clsEnum.e_btn_size.w50h25
        Me.btnRyoNameSearch.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnRyoNameSearch.Size = New System.Drawing.Size(50, 25)
        Me.btnRyoNameSearch.TabIndex = 2
        Me.btnRyoNameSearch.Text = "検索"
        Me.btnRyoNameSearch.UseVisualStyleBackColor = True
        '
        'uscRyoriSelSisetu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscRyoriSelSisetu"
        Me.Size = New System.Drawing.Size(1000, 686)
        Me.pnlPanel.ResumeLayout(False)
        CType(Me.picPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlShn.ResumeLayout(False)
        Me.grpSerch.ResumeLayout(False)
        Me.grpSerch.PerformLayout()
        Me.pnlDaigaeSerch.ResumeLayout(False)
        Me.pnlDaigaeSerch.PerformLayout()
        Me.grpRyoNameSearch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents trvTkt As System.Windows.Forms.TreeView
    Friend WithEvents spdListRyo As uscComList
    Protected WithEvents picPicture As picPictureBox
    Friend WithEvents spdListShn As uscComList
    Friend WithEvents pnlShn As pnlPanel
    Friend WithEvents uscEiyokaMain As uscEiyokaMain
    Protected WithEvents lblRyoCnt As lblLabel
    Friend WithEvents grpSerch As grpGroupBox
    Private WithEvents uscRdoZai As uscRadioGrpEx2
    Protected WithEvents uscRdoRyoKbn As uscRadioGrpEx2
    Protected WithEvents uscRdoRyoShn As uscComRadioGrp
    Friend WithEvents chkSerchAll As chkCheckBox
    Protected WithEvents txtSerchText As rxtRichTextBox
    Friend WithEvents btnListSel As btnButton
    Friend WithEvents pnlDaigaeSerch As pnlPanel
    Friend WithEvents chkDaigaeNasi As chkCheckBox
    Friend WithEvents chkDaigaeAri As chkCheckBox
    Friend WithEvents LblDaigae As lblCornerLabel
    Friend WithEvents grpRyoNameSearch As grpGroupBox
    Protected WithEvents txtRyoNameSearch As rxtRichTextBox
    Friend WithEvents btnRyoNameSearch As btnButton
    Friend WithEvents uscRdoShnName As uscRadioGrpEx12
    Friend WithEvents chkKanaDisp As chkCheckBox

End Class
