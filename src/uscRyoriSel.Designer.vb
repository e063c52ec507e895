<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscRyoriSel
    Inherits ComCalLib.uscBaseOrgPnl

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscRyoriSel))
        Me.trvTkt = New System.Windows.Forms.TreeView
        Me.spdListRyo = New ComCalLib.uscComList
        Me.picPicture = New ComCalLib.picPictureBox
        Me.spdListShn = New ComCalLib.uscComList
        Me.pnlShn = New ComCalLib.pnlPanel
        Me.uscEiyokaMain = New ComCalLib.uscEiyokaMain
        Me.lblRyoCnt = New ComCalLib.lblLabel
        Me.grpSerch = New ComCalLib.grpGroupBox
        Me.pnlDaigaeSerch = New ComCalLib.pnlPanel
        Me.chkDaigaeNasi = New ComCalLib.chkCheckBox
        Me.chkDaigaeAri = New ComCalLib.chkCheckBox
        Me.LblDaigae = New ComCalLib.lblCornerLabel
        Me.txtSerchText = New ComCalLib.rxtRichTextBox
        Me.uscRdoRyoShn = New ComCalLib.uscComRadioGrp
        Me.chkSerchAll = New ComCalLib.chkCheckBox
        Me.uscRdoZai = New ComCalLib.uscRadioGrpEx
        Me.uscRdoRyoKbn = New ComCalLib.uscRadioGrpEx
        Me.btnListSel = New ComCalLib.btnButton
        Me.grpRyoNameSearch = New ComCalLib.grpGroupBox
        Me.txtRyoNameSearch = New ComCalLib.rxtRichTextBox
        Me.btnRyoNameSearch = New ComCalLib.btnButton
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
        Me.trvTkt.Size = New System.Drawing.Size(181, 653)
        Me.trvTkt.TabIndex = 1
        '
        'spdListRyo
        '
        Me.spdListRyo.BackColor = System.Drawing.Color.Transparent
        Me.spdListRyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdListRyo.Location = New System.Drawing.Point(189, 137)
        Me.spdListRyo.Margin = New System.Windows.Forms.Padding(4)
        Me.spdListRyo.Name = "spdListRyo"
        Me.spdListRyo.Size = New System.Drawing.Size(419, 543)
        Me.spdListRyo.TabIndex = 3
        Me.spdListRyo.TabStop = False
        '
        'picPicture
        '
        Me.picPicture.BackColor = System.Drawing.Color.White
        Me.picPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPicture.Location = New System.Drawing.Point(197, 11)
        Me.picPicture.Name = "picPicture"
        Me.picPicture.Size = New System.Drawing.Size(180, 120)
        Me.picPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPicture.TabIndex = 149
        Me.picPicture.TabStop = False
        '
        'spdListShn
        '
        Me.spdListShn.BackColor = System.Drawing.Color.Transparent
        Me.spdListShn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdListShn.Location = New System.Drawing.Point(2, 152)
        Me.spdListShn.Margin = New System.Windows.Forms.Padding(4)
        Me.spdListShn.Name = "spdListShn"
        Me.spdListShn.Size = New System.Drawing.Size(380, 464)
        Me.spdListShn.TabIndex = 0
        Me.spdListShn.TabStop = False
        '
        'pnlShn
        '
        Me.pnlShn.Controls.Add(Me.uscEiyokaMain)
        Me.pnlShn.Controls.Add(Me.spdListShn)
        Me.pnlShn.Controls.Add(Me.picPicture)
        Me.pnlShn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlShn.Location = New System.Drawing.Point(613, 7)
        Me.pnlShn.Name = "pnlShn"
        Me.pnlShn.Size = New System.Drawing.Size(386, 655)
        Me.pnlShn.TabIndex = 4
        '
        'uscEiyokaMain
        '
        Me.uscEiyokaMain.BackColor = System.Drawing.Color.Transparent
        Me.uscEiyokaMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.uscEiyokaMain.Location = New System.Drawing.Point(13, 11)
        Me.uscEiyokaMain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.uscEiyokaMain.Name = "uscEiyokaMain"
        Me.uscEiyokaMain.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.uscEiyokaMain.Prp_RowHeight = 18
        Me.uscEiyokaMain.Size = New System.Drawing.Size(171, 133)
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
        Me.grpSerch.Size = New System.Drawing.Size(417, 123)
        Me.grpSerch.TabIndex = 2
        Me.grpSerch.TabStop = False
        Me.grpSerch.Text = "検索条件"
        '
        'pnlDaigaeSerch
        '
        Me.pnlDaigaeSerch.Controls.Add(Me.chkDaigaeNasi)
        Me.pnlDaigaeSerch.Controls.Add(Me.chkDaigaeAri)
        Me.pnlDaigaeSerch.Controls.Add(Me.LblDaigae)
        Me.pnlDaigaeSerch.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlDaigaeSerch.Location = New System.Drawing.Point(239, 98)
        Me.pnlDaigaeSerch.Name = "pnlDaigaeSerch"
        Me.pnlDaigaeSerch.Size = New System.Drawing.Size(172, 22)
        Me.pnlDaigaeSerch.TabIndex = 9
        '
        'chkDaigaeNasi
        '
        Me.chkDaigaeNasi.AutoSize = True
        Me.chkDaigaeNasi.Checked = True
        Me.chkDaigaeNasi.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDaigaeNasi.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDaigaeNasi.Location = New System.Drawing.Point(128, 4)
        Me.chkDaigaeNasi.Name = "chkDaigaeNasi"
        Me.chkDaigaeNasi.Prp_Checked = True
        Me.chkDaigaeNasi.Size = New System.Drawing.Size(39, 17)
        Me.chkDaigaeNasi.TabIndex = 16
        Me.chkDaigaeNasi.Text = "未"
        Me.chkDaigaeNasi.UseVisualStyleBackColor = True
        '
        'chkDaigaeAri
        '
        Me.chkDaigaeAri.AutoSize = True
        Me.chkDaigaeAri.Checked = True
        Me.chkDaigaeAri.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDaigaeAri.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDaigaeAri.Location = New System.Drawing.Point(84, 4)
        Me.chkDaigaeAri.Name = "chkDaigaeAri"
        Me.chkDaigaeAri.Prp_Checked = True
        Me.chkDaigaeAri.Size = New System.Drawing.Size(39, 17)
        Me.chkDaigaeAri.TabIndex = 15
        Me.chkDaigaeAri.Text = "済"
        Me.chkDaigaeAri.UseVisualStyleBackColor = True
        '
        'LblDaigae
        '
        Me.LblDaigae.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LblDaigae.ForeColor = System.Drawing.Color.White
        Me.LblDaigae.Location = New System.Drawing.Point(2, 1)
        Me.LblDaigae.Name = "LblDaigae"
        Me.LblDaigae.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.LblDaigae.Size = New System.Drawing.Size(74, 20)
        Me.LblDaigae.TabIndex = 14
        Me.LblDaigae.Text = "代替設定"
        Me.LblDaigae.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSerchText
        '
        Me.txtSerchText.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSerchText.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtSerchText.Location = New System.Drawing.Point(243, 76)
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
        Me.uscRdoRyoShn.Location = New System.Drawing.Point(-13, 74)
        Me.uscRdoRyoShn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoRyoShn.Name = "uscRdoRyoShn"
        Me.uscRdoRyoShn.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.uscRdoRyoShn.Prp_LblFontSize = 10.0!
        Me.uscRdoRyoShn.Prp_rdoCount = 2
        Me.uscRdoRyoShn.Prp_rdoPtn = ComCalLib.clsEnum.e_com_size.midium_large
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
        Me.chkSerchAll.Location = New System.Drawing.Point(11, 101)
        Me.chkSerchAll.Name = "chkSerchAll"
        Me.chkSerchAll.Prp_Checked = True
        Me.chkSerchAll.Size = New System.Drawing.Size(169, 17)
        Me.chkSerchAll.TabIndex = 4
        Me.chkSerchAll.Text = "全ての調理形態から検索"
        Me.chkSerchAll.UseVisualStyleBackColor = True
        '
        'uscRdoZai
        '
        Me.uscRdoZai.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoZai.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uscRdoZai.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoZai.Location = New System.Drawing.Point(3, 47)
        Me.uscRdoZai.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoZai.Name = "uscRdoZai"
        Me.uscRdoZai.Prp_BtnSize = New System.Drawing.Size(58, 25)
        Me.uscRdoZai.Prp_BtnTitle1 = "Rdo111"
        Me.uscRdoZai.Prp_BtnTitle2 = "Rdo222"
        Me.uscRdoZai.Prp_BtnTitle3 = "Rdo333"
        Me.uscRdoZai.Prp_BtnTitle4 = "Rdo444"
        Me.uscRdoZai.Prp_BtnTitle5 = "Rdo555"
        Me.uscRdoZai.Prp_BtnTitle6 = "Rdo666"
        Me.uscRdoZai.Prp_BtnTitle7 = "Rdo777"
        Me.uscRdoZai.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.uscRdoZai.Prp_PaddingLeft = 0
        Me.uscRdoZai.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoZai.Prp_TbnMode = True
        Me.uscRdoZai.Prp_VisibleLabel = False
        Me.uscRdoZai.Size = New System.Drawing.Size(412, 26)
        Me.uscRdoZai.TabIndex = 1
        '
        'uscRdoRyoKbn
        '
        Me.uscRdoRyoKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoRyoKbn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.uscRdoRyoKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoRyoKbn.Location = New System.Drawing.Point(3, 20)
        Me.uscRdoRyoKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoRyoKbn.Name = "uscRdoRyoKbn"
        Me.uscRdoRyoKbn.Prp_BtnSize = New System.Drawing.Size(58, 25)
        Me.uscRdoRyoKbn.Prp_BtnTitle1 = "Rdo111"
        Me.uscRdoRyoKbn.Prp_BtnTitle2 = "Rdo222"
        Me.uscRdoRyoKbn.Prp_BtnTitle3 = "Rdo333"
        Me.uscRdoRyoKbn.Prp_BtnTitle4 = "Rdo444"
        Me.uscRdoRyoKbn.Prp_BtnTitle5 = "Rdo555"
        Me.uscRdoRyoKbn.Prp_BtnTitle6 = "Rdo666"
        Me.uscRdoRyoKbn.Prp_BtnTitle7 = "Rdo777"
        Me.uscRdoRyoKbn.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.uscRdoRyoKbn.Prp_PaddingLeft = 0
        Me.uscRdoRyoKbn.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoRyoKbn.Prp_TbnMode = True
        Me.uscRdoRyoKbn.Prp_VisibleLabel = False
        Me.uscRdoRyoKbn.Size = New System.Drawing.Size(412, 26)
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
        Me.btnListSel.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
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
        Me.grpRyoNameSearch.Location = New System.Drawing.Point(4, 47)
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
        Me.btnRyoNameSearch.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w50h25
        Me.btnRyoNameSearch.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnRyoNameSearch.Size = New System.Drawing.Size(50, 25)
        Me.btnRyoNameSearch.TabIndex = 2
        Me.btnRyoNameSearch.Text = "検索"
        Me.btnRyoNameSearch.UseVisualStyleBackColor = True
        '
        'uscRyoriSel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscRyoriSel"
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
    Friend WithEvents spdListRyo As ComCalLib.uscComList
    Protected WithEvents picPicture As ComCalLib.picPictureBox
    Friend WithEvents spdListShn As ComCalLib.uscComList
    Friend WithEvents pnlShn As ComCalLib.pnlPanel
    Friend WithEvents uscEiyokaMain As ComCalLib.uscEiyokaMain
    Protected WithEvents lblRyoCnt As ComCalLib.lblLabel
    Friend WithEvents grpSerch As ComCalLib.grpGroupBox
    Private WithEvents uscRdoZai As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscRdoRyoKbn As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscRdoRyoShn As ComCalLib.uscComRadioGrp
    Friend WithEvents chkSerchAll As ComCalLib.chkCheckBox
    Protected WithEvents txtSerchText As ComCalLib.rxtRichTextBox
    Friend WithEvents btnListSel As ComCalLib.btnButton
    Friend WithEvents pnlDaigaeSerch As ComCalLib.pnlPanel
    Friend WithEvents chkDaigaeNasi As ComCalLib.chkCheckBox
    Friend WithEvents chkDaigaeAri As ComCalLib.chkCheckBox
    Friend WithEvents LblDaigae As ComCalLib.lblCornerLabel
    Friend WithEvents grpRyoNameSearch As grpGroupBox
    Protected WithEvents txtRyoNameSearch As ComCalLib.rxtRichTextBox
    Friend WithEvents btnRyoNameSearch As ComCalLib.btnButton

End Class
