Partial Class frmBaseEditRyoMstCnv
    Inherits ComCalLib.frmBaseEditOrgTl

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditRyoMstCnv))
        Me.grpSerch = New System.Windows.Forms.GroupBox()
        Me.uscCmbChouriSho = New ComCalLib.uscComCmb()
        Me.lblSerch = New ComCalLib.lblLabel()
        Me.lblRyoShnName = New ComCalLib.lblCornerLabel()
        Me.btnSiteiClear = New ComCalLib.btnButton()
        Me.uscSerchText = New ComCalLib.uscComText()
        Me.btnItiran = New ComCalLib.btnButton()
        Me.uscSelectSitei = New ComCalLib.uscRadioGrpEx12()
        Me.uscCmbChouriDai = New ComCalLib.uscComCmb()
        Me.uscAllergyCmb = New ComCalLib.uscComCmb()
        Me.btnCopy = New ComCalLib.btnButton()
        Me.btnPaste = New ComCalLib.btnButton()
        Me.btnClear = New ComCalLib.btnButton()
        Me.btnReadRyoShn = New ComCalLib.btnButton()
        Me.lblKensu = New ComCalLib.lblLabel()
        Me.lblGuide = New ComCalLib.lblLabel()
        Me.spdList = New ComCalLib.uscComList()
        Me.lGuide = New ComCalLib.lblLabel()
        Me.uscSerchChar = New ComCalLib.uscComText()
        Me.spdTani = New ComCalLib.uscComList()
        Me.pnlRename = New ComCalLib.pnlPanel()
        Me.grpRenameAfter = New ComCalLib.grpGroupBox()
        Me.uscRyoKana = New ComCalLib.uscComText()
        Me.uscRyoName = New ComCalLib.uscComText()
        Me.grpRenameBefore = New ComCalLib.grpGroupBox()
        Me.lblRyoriNmBef = New ComCalLib.lblLabel()
        Me.LblCornerLabel3 = New ComCalLib.lblCornerLabel()
        Me.lblRyoKanaBef = New ComCalLib.lblLabel()
        Me.LblCornerLabel1 = New ComCalLib.lblCornerLabel()
        Me.btnSubCancel = New ComCalLib.btnButton()
        Me.btnSubSkip = New ComCalLib.btnButton()
        Me.btnSubExec = New ComCalLib.btnButton()
        Me.lblRyoriCnt = New ComCalLib.lblLabel()
        Me.LblLabel2 = New ComCalLib.lblLabel()
        Me.LblLabel3 = New ComCalLib.lblLabel()
        Me.lblGuide2 = New ComCalLib.lblLabel()
        Me.lblComment = New ComCalLib.lblLabel()
        Me.LblLabel1 = New ComCalLib.lblLabel()
        Me.uscChkRyoNmEdit = New ComCalLib.uscComChk()
        Me.btnChkAllOff = New ComCalLib.btnButton()
        Me.btnChkAllOn = New ComCalLib.btnButton()
        Me.grpRenameBef = New ComCalLib.grpGroupBox()
        Me.UscComText1 = New ComCalLib.uscComText()
        Me.UscComText2 = New ComCalLib.uscComText()
        Me.uscRyoNmKana = New ComCalLib.uscComText()
        Me.pnlEdit.SuspendLayout()
        Me.grpSerch.SuspendLayout()
        Me.pnlRename.SuspendLayout()
        Me.grpRenameAfter.SuspendLayout()
        Me.grpRenameBefore.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.spdTani)
        Me.pnlEdit.Controls.Add(Me.spdList)
        Me.pnlEdit.Controls.Add(Me.lblKensu)
        Me.pnlEdit.Controls.Add(Me.btnReadRyoShn)
        Me.pnlEdit.Controls.Add(Me.btnClear)
        Me.pnlEdit.Controls.Add(Me.btnPaste)
        Me.pnlEdit.Controls.Add(Me.btnCopy)
        Me.pnlEdit.Controls.Add(Me.lblGuide)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 155)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 493)
        Me.pnlEdit.TabIndex = 12
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(602, 650)
        Me.btnUpdate.TabIndex = 21
        Me.btnUpdate.Text = "変　換"
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(850, 76)
        Me.btnRead.TabIndex = 11
        Me.btnRead.Visible = True
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(730, 650)
        Me.btnSelect.TabIndex = 22
        Me.btnSelect.Visible = True
        '
        'lblStsMsg
        '
        Me.lblStsMsg.Location = New System.Drawing.Point(546, 24)
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 23
        '
        'grpSerch
        '
        Me.grpSerch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSerch.Controls.Add(Me.uscCmbChouriSho)
        Me.grpSerch.Controls.Add(Me.lblSerch)
        Me.grpSerch.Controls.Add(Me.lblRyoShnName)
        Me.grpSerch.Controls.Add(Me.btnSiteiClear)
        Me.grpSerch.Controls.Add(Me.uscSerchText)
        Me.grpSerch.Controls.Add(Me.btnItiran)
        Me.grpSerch.Controls.Add(Me.uscSelectSitei)
        Me.grpSerch.Controls.Add(Me.uscCmbChouriDai)
        Me.grpSerch.Controls.Add(Me.uscAllergyCmb)
        Me.grpSerch.Location = New System.Drawing.Point(2, 63)
        Me.grpSerch.Name = "grpSerch"
        Me.grpSerch.Size = New System.Drawing.Size(1003, 87)
        Me.grpSerch.TabIndex = 0
        Me.grpSerch.TabStop = False
        '
        'uscCmbChouriSho
        '
        Me.uscCmbChouriSho.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbChouriSho.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbChouriSho.Location = New System.Drawing.Point(334, 16)
        Me.uscCmbChouriSho.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbChouriSho.Name = "uscCmbChouriSho"
        Me.uscCmbChouriSho.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_sho
        Me.uscCmbChouriSho.Prp_LblFontSize = 10.0!
        Me.uscCmbChouriSho.Prp_LblTitle = "調理形態小分類"
        Me.uscCmbChouriSho.Size = New System.Drawing.Size(300, 27)
        Me.uscCmbChouriSho.TabIndex = 1
        '
        'lblSerch
        '
        Me.lblSerch.BackColor = System.Drawing.Color.White
        Me.lblSerch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSerch.Location = New System.Drawing.Point(265, 54)
        Me.lblSerch.Name = "lblSerch"
        Me.lblSerch.Size = New System.Drawing.Size(299, 24)
        Me.lblSerch.TabIndex = 155
        Me.lblSerch.Text = "123456789012345678901234567890123456"
        Me.lblSerch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRyoShnName
        '
        Me.lblRyoShnName.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblRyoShnName.ForeColor = System.Drawing.Color.White
        Me.lblRyoShnName.Location = New System.Drawing.Point(12, 51)
        Me.lblRyoShnName.Name = "lblRyoShnName"
        Me.lblRyoShnName.Size = New System.Drawing.Size(120, 26)
        Me.lblRyoShnName.TabIndex = 154
        Me.lblRyoShnName.Text = "食品名"
        Me.lblRyoShnName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSiteiClear
        '
        Me.btnSiteiClear.BackColor = System.Drawing.Color.Linen
        Me.btnSiteiClear.BackgroundImage = CType(resources.GetObject("btnSiteiClear.BackgroundImage"), System.Drawing.Image)
        Me.btnSiteiClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSiteiClear.Location = New System.Drawing.Point(616, 53)
        Me.btnSiteiClear.MaximumSize = New System.Drawing.Size(50, 25)
        Me.btnSiteiClear.MinimumSize = New System.Drawing.Size(50, 25)
        Me.btnSiteiClear.Name = "btnSiteiClear"
        Me.btnSiteiClear.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w50h25
        Me.btnSiteiClear.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnSiteiClear.Size = New System.Drawing.Size(50, 25)
        Me.btnSiteiClear.TabIndex = 152
        Me.btnSiteiClear.Text = "ｸﾘｱ"
        Me.btnSiteiClear.UseVisualStyleBackColor = False
        '
        'uscSerchText
        '
        Me.uscSerchText.BackColor = System.Drawing.Color.Transparent
        Me.uscSerchText.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSerchText.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.uscSerchText.Location = New System.Drawing.Point(800, 51)
        Me.uscSerchText.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSerchText.Name = "uscSerchText"
        Me.uscSerchText.Prp_MaxByteLength = 20
        Me.uscSerchText.Prp_Text = "12345678901234567890"
        Me.uscSerchText.Prp_VisibleLabel = False
        Me.uscSerchText.Size = New System.Drawing.Size(176, 29)
        Me.uscSerchText.TabIndex = 153
        '
        'btnItiran
        '
        Me.btnItiran.BackColor = System.Drawing.Color.Linen
        Me.btnItiran.BackgroundImage = CType(resources.GetObject("btnItiran.BackgroundImage"), System.Drawing.Image)
        Me.btnItiran.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnItiran.Location = New System.Drawing.Point(566, 53)
        Me.btnItiran.MaximumSize = New System.Drawing.Size(50, 25)
        Me.btnItiran.MinimumSize = New System.Drawing.Size(50, 25)
        Me.btnItiran.Name = "btnItiran"
        Me.btnItiran.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w50h25
        Me.btnItiran.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnItiran.Size = New System.Drawing.Size(50, 25)
        Me.btnItiran.TabIndex = 151
        Me.btnItiran.Text = "一覧"
        Me.btnItiran.UseVisualStyleBackColor = False
        '
        'uscSelectSitei
        '
        Me.uscSelectSitei.BackColor = System.Drawing.Color.Transparent
        Me.uscSelectSitei.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSelectSitei.Location = New System.Drawing.Point(122, 51)
        Me.uscSelectSitei.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSelectSitei.Name = "uscSelectSitei"
        Me.uscSelectSitei.Prp_BtnSize = New System.Drawing.Size(530, 23)
        Me.uscSelectSitei.Prp_BtnTitle1 = "一覧から指定"
        Me.uscSelectSitei.Prp_BtnTitle2 = "検索文字指定"
        Me.uscSelectSitei.Prp_BtnTitle3 = ""
        Me.uscSelectSitei.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscSelectSitei.Size = New System.Drawing.Size(1120, 29)
        Me.uscSelectSitei.TabIndex = 150
        '
        'uscCmbChouriDai
        '
        Me.uscCmbChouriDai.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbChouriDai.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbChouriDai.Location = New System.Drawing.Point(10, 16)
        Me.uscCmbChouriDai.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbChouriDai.Name = "uscCmbChouriDai"
        Me.uscCmbChouriDai.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_dai
        Me.uscCmbChouriDai.Prp_LblFontSize = 10.0!
        Me.uscCmbChouriDai.Prp_LblTitle = "調理形態大分類"
        Me.uscCmbChouriDai.Size = New System.Drawing.Size(300, 27)
        Me.uscCmbChouriDai.TabIndex = 0
        '
        'uscAllergyCmb
        '
        Me.uscAllergyCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscAllergyCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscAllergyCmb.Location = New System.Drawing.Point(573, 17)
        Me.uscAllergyCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscAllergyCmb.Name = "uscAllergyCmb"
        Me.uscAllergyCmb.Prp_LblTitle = "ｱﾚﾙｷﾞｰ項目"
        Me.uscAllergyCmb.Size = New System.Drawing.Size(282, 26)
        Me.uscAllergyCmb.TabIndex = 5
        Me.uscAllergyCmb.Visible = False
        '
        'btnCopy
        '
        Me.btnCopy.BackColor = System.Drawing.Color.Linen
        Me.btnCopy.BackgroundImage = CType(resources.GetObject("btnCopy.BackgroundImage"), System.Drawing.Image)
        Me.btnCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCopy.Location = New System.Drawing.Point(485, 0)
        Me.btnCopy.MaximumSize = New System.Drawing.Size(100, 25)
        Me.btnCopy.MinimumSize = New System.Drawing.Size(100, 25)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h25
        Me.btnCopy.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnCopy.Size = New System.Drawing.Size(100, 25)
        Me.btnCopy.TabIndex = 13
        Me.btnCopy.Text = "コピー"
        Me.btnCopy.UseVisualStyleBackColor = False
        '
        'btnPaste
        '
        Me.btnPaste.BackColor = System.Drawing.Color.Linen
        Me.btnPaste.BackgroundImage = CType(resources.GetObject("btnPaste.BackgroundImage"), System.Drawing.Image)
        Me.btnPaste.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPaste.Location = New System.Drawing.Point(588, 0)
        Me.btnPaste.MaximumSize = New System.Drawing.Size(100, 25)
        Me.btnPaste.MinimumSize = New System.Drawing.Size(100, 25)
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h25
        Me.btnPaste.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnPaste.Size = New System.Drawing.Size(100, 25)
        Me.btnPaste.TabIndex = 14
        Me.btnPaste.Text = "貼付"
        Me.btnPaste.UseVisualStyleBackColor = False
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Linen
        Me.btnClear.BackgroundImage = CType(resources.GetObject("btnClear.BackgroundImage"), System.Drawing.Image)
        Me.btnClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClear.Location = New System.Drawing.Point(691, 0)
        Me.btnClear.MaximumSize = New System.Drawing.Size(100, 25)
        Me.btnClear.MinimumSize = New System.Drawing.Size(100, 25)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h25
        Me.btnClear.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnClear.Size = New System.Drawing.Size(100, 25)
        Me.btnClear.TabIndex = 15
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = False
        '
        'btnReadRyoShn
        '
        Me.btnReadRyoShn.BackColor = System.Drawing.Color.Linen
        Me.btnReadRyoShn.BackgroundImage = CType(resources.GetObject("btnReadRyoShn.BackgroundImage"), System.Drawing.Image)
        Me.btnReadRyoShn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReadRyoShn.Location = New System.Drawing.Point(794, 0)
        Me.btnReadRyoShn.MaximumSize = New System.Drawing.Size(100, 25)
        Me.btnReadRyoShn.MinimumSize = New System.Drawing.Size(100, 25)
        Me.btnReadRyoShn.Name = "btnReadRyoShn"
        Me.btnReadRyoShn.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h25
        Me.btnReadRyoShn.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnReadRyoShn.Size = New System.Drawing.Size(100, 25)
        Me.btnReadRyoShn.TabIndex = 16
        Me.btnReadRyoShn.Text = "食品読込"
        Me.btnReadRyoShn.UseVisualStyleBackColor = False
        '
        'lblKensu
        '
        Me.lblKensu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKensu.Location = New System.Drawing.Point(917, 2)
        Me.lblKensu.Name = "lblKensu"
        Me.lblKensu.Size = New System.Drawing.Size(92, 23)
        Me.lblKensu.TabIndex = 112
        Me.lblKensu.Text = "999 件"
        Me.lblKensu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGuide
        '
        Me.lblGuide.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGuide.ForeColor = System.Drawing.Color.Blue
        Me.lblGuide.Location = New System.Drawing.Point(7, 3)
        Me.lblGuide.Name = "lblGuide"
        Me.lblGuide.Size = New System.Drawing.Size(324, 25)
        Me.lblGuide.TabIndex = 113
        Me.lblGuide.Text = "変換食品名を設定して下さい"
        Me.lblGuide.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(5, 27)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Size = New System.Drawing.Size(1004, 460)
        Me.spdList.TabIndex = 17
        '
        'lGuide
        '
        Me.lGuide.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lGuide.Location = New System.Drawing.Point(1, 1)
        Me.lGuide.Name = "lGuide"
        Me.lGuide.Size = New System.Drawing.Size(324, 25)
        Me.lGuide.TabIndex = 113
        Me.lGuide.Text = "変換@@名を設定して下さい。"
        Me.lGuide.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uscSerchChar
        '
        Me.uscSerchChar.BackColor = System.Drawing.Color.Transparent
        Me.uscSerchChar.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSerchChar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSerchChar.Location = New System.Drawing.Point(697, 78)
        Me.uscSerchChar.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSerchChar.Name = "uscSerchChar"
        Me.uscSerchChar.Prp_VisibleLabel = False
        Me.uscSerchChar.Size = New System.Drawing.Size(232, 29)
        Me.uscSerchChar.TabIndex = 11
        '
        'spdTani
        '
        Me.spdTani.BackColor = System.Drawing.Color.Transparent
        Me.spdTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdTani.Location = New System.Drawing.Point(6, 26)
        Me.spdTani.Margin = New System.Windows.Forms.Padding(4)
        Me.spdTani.Name = "spdTani"
        Me.spdTani.Size = New System.Drawing.Size(241, 139)
        Me.spdTani.TabIndex = 1
        Me.spdTani.Visible = False
        '
        'pnlRename
        '
        Me.pnlRename.BackColor = System.Drawing.Color.SeaShell
        Me.pnlRename.Controls.Add(Me.grpRenameAfter)
        Me.pnlRename.Controls.Add(Me.grpRenameBefore)
        Me.pnlRename.Controls.Add(Me.btnSubCancel)
        Me.pnlRename.Controls.Add(Me.btnSubSkip)
        Me.pnlRename.Controls.Add(Me.btnSubExec)
        Me.pnlRename.Controls.Add(Me.lblRyoriCnt)
        Me.pnlRename.Controls.Add(Me.LblLabel2)
        Me.pnlRename.Controls.Add(Me.LblLabel3)
        Me.pnlRename.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlRename.Location = New System.Drawing.Point(559, 696)
        Me.pnlRename.Name = "pnlRename"
        Me.pnlRename.Size = New System.Drawing.Size(457, 262)
        Me.pnlRename.TabIndex = 2
        Me.pnlRename.Visible = False
        '
        'grpRenameAfter
        '
        Me.grpRenameAfter.Controls.Add(Me.uscRyoKana)
        Me.grpRenameAfter.Controls.Add(Me.uscRyoName)
        Me.grpRenameAfter.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpRenameAfter.Location = New System.Drawing.Point(10, 135)
        Me.grpRenameAfter.Name = "grpRenameAfter"
        Me.grpRenameAfter.Size = New System.Drawing.Size(441, 82)
        Me.grpRenameAfter.TabIndex = 8
        Me.grpRenameAfter.TabStop = False
        Me.grpRenameAfter.Text = "修正後"
        '
        'uscRyoKana
        '
        Me.uscRyoKana.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoKana.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoKana.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoKana.Location = New System.Drawing.Point(6, 51)
        Me.uscRyoKana.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoKana.Name = "uscRyoKana"
        Me.uscRyoKana.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoKana.Prp_LblTitle = "料理名かな"
        Me.uscRyoKana.Prp_MaxByteLength = 36
        Me.uscRyoKana.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoKana.Size = New System.Drawing.Size(428, 26)
        Me.uscRyoKana.TabIndex = 10
        '
        'uscRyoName
        '
        Me.uscRyoName.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoName.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoName.Location = New System.Drawing.Point(6, 20)
        Me.uscRyoName.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoName.Name = "uscRyoName"
        Me.uscRyoName.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoName.Prp_LblTitle = "料理名"
        Me.uscRyoName.Prp_MaxByteLength = 36
        Me.uscRyoName.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoName.Size = New System.Drawing.Size(428, 26)
        Me.uscRyoName.TabIndex = 9
        '
        'grpRenameBefore
        '
        Me.grpRenameBefore.Controls.Add(Me.lblRyoriNmBef)
        Me.grpRenameBefore.Controls.Add(Me.LblCornerLabel3)
        Me.grpRenameBefore.Controls.Add(Me.lblRyoKanaBef)
        Me.grpRenameBefore.Controls.Add(Me.LblCornerLabel1)
        Me.grpRenameBefore.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpRenameBefore.ForeColor = System.Drawing.Color.Black
        Me.grpRenameBefore.Location = New System.Drawing.Point(10, 33)
        Me.grpRenameBefore.Name = "grpRenameBefore"
        Me.grpRenameBefore.Size = New System.Drawing.Size(439, 82)
        Me.grpRenameBefore.TabIndex = 3
        Me.grpRenameBefore.TabStop = False
        Me.grpRenameBefore.Text = "修正前"
        '
        'lblRyoriNmBef
        '
        Me.lblRyoriNmBef.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblRyoriNmBef.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRyoriNmBef.Location = New System.Drawing.Point(131, 20)
        Me.lblRyoriNmBef.Name = "lblRyoriNmBef"
        Me.lblRyoriNmBef.Size = New System.Drawing.Size(298, 24)
        Me.lblRyoriNmBef.TabIndex = 16
        Me.lblRyoriNmBef.Text = "123456789012345678901234567890123456"
        Me.lblRyoriNmBef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCornerLabel3
        '
        Me.LblCornerLabel3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel3.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel3.Location = New System.Drawing.Point(6, 19)
        Me.LblCornerLabel3.Name = "LblCornerLabel3"
        Me.LblCornerLabel3.Size = New System.Drawing.Size(120, 26)
        Me.LblCornerLabel3.TabIndex = 15
        Me.LblCornerLabel3.Text = "料理名"
        Me.LblCornerLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRyoKanaBef
        '
        Me.lblRyoKanaBef.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblRyoKanaBef.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRyoKanaBef.Location = New System.Drawing.Point(131, 51)
        Me.lblRyoKanaBef.Name = "lblRyoKanaBef"
        Me.lblRyoKanaBef.Size = New System.Drawing.Size(298, 24)
        Me.lblRyoKanaBef.TabIndex = 14
        Me.lblRyoKanaBef.Text = "123456789012345678901234567890123456"
        Me.lblRyoKanaBef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCornerLabel1
        '
        Me.LblCornerLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel1.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel1.Location = New System.Drawing.Point(6, 50)
        Me.LblCornerLabel1.Name = "LblCornerLabel1"
        Me.LblCornerLabel1.Size = New System.Drawing.Size(120, 26)
        Me.LblCornerLabel1.TabIndex = 13
        Me.LblCornerLabel1.Text = "料理名かな"
        Me.LblCornerLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSubCancel
        '
        Me.btnSubCancel.BackColor = System.Drawing.Color.Linen
        Me.btnSubCancel.BackgroundImage = CType(resources.GetObject("btnSubCancel.BackgroundImage"), System.Drawing.Image)
        Me.btnSubCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSubCancel.Location = New System.Drawing.Point(328, 225)
        Me.btnSubCancel.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnSubCancel.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnSubCancel.Name = "btnSubCancel"
        Me.btnSubCancel.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnSubCancel.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnSubCancel.Size = New System.Drawing.Size(120, 30)
        Me.btnSubCancel.TabIndex = 13
        Me.btnSubCancel.Text = "キャンセル"
        Me.btnSubCancel.UseVisualStyleBackColor = False
        '
        'btnSubSkip
        '
        Me.btnSubSkip.BackColor = System.Drawing.Color.Linen
        Me.btnSubSkip.BackgroundImage = CType(resources.GetObject("btnSubSkip.BackgroundImage"), System.Drawing.Image)
        Me.btnSubSkip.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSubSkip.Location = New System.Drawing.Point(202, 225)
        Me.btnSubSkip.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnSubSkip.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnSubSkip.Name = "btnSubSkip"
        Me.btnSubSkip.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnSubSkip.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnSubSkip.Size = New System.Drawing.Size(120, 30)
        Me.btnSubSkip.TabIndex = 12
        Me.btnSubSkip.Text = "スキップ"
        Me.btnSubSkip.UseVisualStyleBackColor = False
        '
        'btnSubExec
        '
        Me.btnSubExec.BackColor = System.Drawing.Color.Linen
        Me.btnSubExec.BackgroundImage = CType(resources.GetObject("btnSubExec.BackgroundImage"), System.Drawing.Image)
        Me.btnSubExec.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSubExec.Location = New System.Drawing.Point(76, 225)
        Me.btnSubExec.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnSubExec.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnSubExec.Name = "btnSubExec"
        Me.btnSubExec.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnSubExec.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnSubExec.Size = New System.Drawing.Size(120, 30)
        Me.btnSubExec.TabIndex = 11
        Me.btnSubExec.Text = "実行"
        Me.btnSubExec.UseVisualStyleBackColor = False
        '
        'lblRyoriCnt
        '
        Me.lblRyoriCnt.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRyoriCnt.ForeColor = System.Drawing.Color.Blue
        Me.lblRyoriCnt.Location = New System.Drawing.Point(347, 7)
        Me.lblRyoriCnt.Name = "lblRyoriCnt"
        Me.lblRyoriCnt.Size = New System.Drawing.Size(90, 22)
        Me.lblRyoriCnt.TabIndex = 1
        Me.lblRyoriCnt.Text = "1/10件"
        Me.lblRyoriCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblLabel2
        '
        Me.LblLabel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel2.ForeColor = System.Drawing.Color.Blue
        Me.LblLabel2.Location = New System.Drawing.Point(10, 8)
        Me.LblLabel2.Name = "LblLabel2"
        Me.LblLabel2.Size = New System.Drawing.Size(117, 21)
        Me.LblLabel2.TabIndex = 0
        Me.LblLabel2.Text = "料理名修正"
        Me.LblLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblLabel3
        '
        Me.LblLabel3.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel3.ForeColor = System.Drawing.Color.Blue
        Me.LblLabel3.Location = New System.Drawing.Point(213, 116)
        Me.LblLabel3.Name = "LblLabel3"
        Me.LblLabel3.Size = New System.Drawing.Size(30, 30)
        Me.LblLabel3.TabIndex = 14
        Me.LblLabel3.Text = "↓"
        '
        'lblGuide2
        '
        Me.lblGuide2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGuide2.ForeColor = System.Drawing.Color.Firebrick
        Me.lblGuide2.Location = New System.Drawing.Point(680, 493)
        Me.lblGuide2.Name = "lblGuide2"
        Me.lblGuide2.Size = New System.Drawing.Size(324, 25)
        Me.lblGuide2.TabIndex = 118
        Me.lblGuide2.Text = "※個付設定した食品は変換対象外です。"
        Me.lblGuide2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblComment
        '
        Me.lblComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment.ForeColor = System.Drawing.Color.Firebrick
        Me.lblComment.Location = New System.Drawing.Point(10, 650)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(314, 18)
        Me.lblComment.TabIndex = 130
        Me.lblComment.Text = "※個付設定した食品は変換対象外です"
        Me.lblComment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblLabel1
        '
        Me.LblLabel1.Location = New System.Drawing.Point(10, 679)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(126, 22)
        Me.LblLabel1.TabIndex = 127
        Me.LblLabel1.Text = "変換対象ﾁｪｯｸ："
        '
        'uscChkRyoNmEdit
        '
        Me.uscChkRyoNmEdit.BackColor = System.Drawing.Color.Transparent
        Me.uscChkRyoNmEdit.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkRyoNmEdit.Location = New System.Drawing.Point(383, 657)
        Me.uscChkRyoNmEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkRyoNmEdit.Name = "uscChkRyoNmEdit"
        Me.uscChkRyoNmEdit.Prp_ChkTitle = "変換時に料理名を修正"
        Me.uscChkRyoNmEdit.Prp_LblTitle = ""
        Me.uscChkRyoNmEdit.Prp_VisibleLabel = False
        Me.uscChkRyoNmEdit.Size = New System.Drawing.Size(214, 27)
        Me.uscChkRyoNmEdit.TabIndex = 20
        '
        'btnChkAllOff
        '
        Me.btnChkAllOff.BackgroundImage = CType(resources.GetObject("btnChkAllOff.BackgroundImage"), System.Drawing.Image)
        Me.btnChkAllOff.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChkAllOff.Location = New System.Drawing.Point(230, 675)
        Me.btnChkAllOff.MaximumSize = New System.Drawing.Size(100, 25)
        Me.btnChkAllOff.MinimumSize = New System.Drawing.Size(100, 25)
        Me.btnChkAllOff.Name = "btnChkAllOff"
        Me.btnChkAllOff.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h25
        Me.btnChkAllOff.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnChkAllOff.Size = New System.Drawing.Size(100, 25)
        Me.btnChkAllOff.TabIndex = 19
        Me.btnChkAllOff.Text = "全ﾁｪｯｸOFF"
        Me.btnChkAllOff.UseVisualStyleBackColor = True
        '
        'btnChkAllOn
        '
        Me.btnChkAllOn.BackgroundImage = CType(resources.GetObject("btnChkAllOn.BackgroundImage"), System.Drawing.Image)
        Me.btnChkAllOn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChkAllOn.Location = New System.Drawing.Point(128, 675)
        Me.btnChkAllOn.MaximumSize = New System.Drawing.Size(100, 25)
        Me.btnChkAllOn.MinimumSize = New System.Drawing.Size(100, 25)
        Me.btnChkAllOn.Name = "btnChkAllOn"
        Me.btnChkAllOn.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h25
        Me.btnChkAllOn.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnChkAllOn.Size = New System.Drawing.Size(100, 25)
        Me.btnChkAllOn.TabIndex = 18
        Me.btnChkAllOn.Text = "全ﾁｪｯｸON"
        Me.btnChkAllOn.UseVisualStyleBackColor = True
        '
        'grpRenameBef
        '
        Me.grpRenameBef.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpRenameBef.Location = New System.Drawing.Point(300, 657)
        Me.grpRenameBef.Name = "grpRenameBef"
        Me.grpRenameBef.Size = New System.Drawing.Size(10, 86)
        Me.grpRenameBef.TabIndex = 114
        Me.grpRenameBef.TabStop = False
        Me.grpRenameBef.Text = "修正前"
        '
        'UscComText1
        '
        Me.UscComText1.BackColor = System.Drawing.Color.Transparent
        Me.UscComText1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.UscComText1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.UscComText1.Location = New System.Drawing.Point(6, 53)
        Me.UscComText1.Margin = New System.Windows.Forms.Padding(4)
        Me.UscComText1.Name = "UscComText1"
        Me.UscComText1.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.UscComText1.Prp_LblTitle = "料理名かな"
        Me.UscComText1.Prp_MaxByteLength = 36
        Me.UscComText1.Prp_Text = "123456789012345678901234567890123456"
        Me.UscComText1.Size = New System.Drawing.Size(428, 26)
        Me.UscComText1.TabIndex = 10
        '
        'UscComText2
        '
        Me.UscComText2.BackColor = System.Drawing.Color.Transparent
        Me.UscComText2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.UscComText2.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.UscComText2.Location = New System.Drawing.Point(6, 53)
        Me.UscComText2.Margin = New System.Windows.Forms.Padding(4)
        Me.UscComText2.Name = "UscComText2"
        Me.UscComText2.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.UscComText2.Prp_LblTitle = "料理名かな"
        Me.UscComText2.Prp_MaxByteLength = 36
        Me.UscComText2.Prp_Text = "123456789012345678901234567890123456"
        Me.UscComText2.Size = New System.Drawing.Size(428, 26)
        Me.UscComText2.TabIndex = 12
        '
        'uscRyoNmKana
        '
        Me.uscRyoNmKana.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoNmKana.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoNmKana.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoNmKana.Location = New System.Drawing.Point(6, 53)
        Me.uscRyoNmKana.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoNmKana.Name = "uscRyoNmKana"
        Me.uscRyoNmKana.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoNmKana.Prp_LblTitle = "料理名かな"
        Me.uscRyoNmKana.Prp_MaxByteLength = 36
        Me.uscRyoNmKana.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoNmKana.Size = New System.Drawing.Size(428, 26)
        Me.uscRyoNmKana.TabIndex = 10
        '
        'frmBaseEditRyoMstCnv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.pnlRename)
        Me.Controls.Add(Me.btnChkAllOff)
        Me.Controls.Add(Me.btnChkAllOn)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.LblLabel1)
        Me.Controls.Add(Me.uscChkRyoNmEdit)
        Me.Controls.Add(Me.grpSerch)
        Me.Name = "frmBaseEditRyoMstCnv"
        Me.Controls.SetChildIndex(Me.grpSerch, 0)
        Me.Controls.SetChildIndex(Me.uscChkRyoNmEdit, 0)
        Me.Controls.SetChildIndex(Me.LblLabel1, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.Controls.SetChildIndex(Me.btnChkAllOn, 0)
        Me.Controls.SetChildIndex(Me.btnChkAllOff, 0)
        Me.Controls.SetChildIndex(Me.lblStsMsg, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.pnlRename, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.grpSerch.ResumeLayout(False)
        Me.pnlRename.ResumeLayout(False)
        Me.grpRenameAfter.ResumeLayout(False)
        Me.grpRenameBefore.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
