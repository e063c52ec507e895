<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditRyoKanri
    Inherits frmBaseEditOrg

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
        Dim resources As Global.System.ComponentModel.ComponentResourceManager = New Global.System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditRyoKanri))
        Me.uscRyoriSel = New ComCalLib.uscRyoriSel()
        Me.btnRyoNmChg = New ComCalLib.btnButton()
        Me.btnRyoMove = New ComCalLib.btnButton()
        Me.btnPicSet = New ComCalLib.btnButton()
        Me.btnRyoDel = New ComCalLib.btnButton()
        Me.LblLabel1 = New ComCalLib.lblLabel()
        Me.grpRyoNmChg = New ComCalLib.grpGroupBox()
        Me.lblComment2 = New ComCalLib.lblLabel()
        Me.btnChange = New ComCalLib.btnButton()
        Me.LblLabel2 = New ComCalLib.lblLabel()
        Me.grpAfter = New ComCalLib.grpGroupBox()
        Me.uscRyoKbnA = New ComCalLib.uscComCmb()
        Me.uscRyoMemoA = New ComCalLib.uscComText()
        Me.uscRyoKanaA = New ComCalLib.uscComText()
        Me.LblCornerLabel5 = New ComCalLib.lblCornerLabel()
        Me.LblCornerLabel6 = New ComCalLib.lblCornerLabel()
        Me.LblCornerLabel7 = New ComCalLib.lblCornerLabel()
        Me.LblCornerLabel8 = New ComCalLib.lblCornerLabel()
        Me.uscRyoNmA = New ComCalLib.uscComText()
        Me.grpBefore = New ComCalLib.grpGroupBox()
        Me.LblCornerLabel4 = New ComCalLib.lblCornerLabel()
        Me.uscRyoKbnB = New ComCalLib.uscComCmb()
        Me.LblCornerLabel3 = New ComCalLib.lblCornerLabel()
        Me.LblCornerLabel2 = New ComCalLib.lblCornerLabel()
        Me.uscRyoMemoB = New ComCalLib.uscComText()
        Me.uscRyoKanaB = New ComCalLib.uscComText()
        Me.LblCornerLabel1 = New ComCalLib.lblCornerLabel()
        Me.uscRyoNmB = New ComCalLib.uscComText()
        Me.lblRyoNmChg = New ComCalLib.lblCornerLabel()
        Me.btnBack = New ComCalLib.btnButton()
        Me.pnlMove = New ComCalLib.pnlPanel()
        Me.spdListRyoMoveA = New ComCalLib.uscComList()
        Me.lblMove = New ComCalLib.lblLabel()
        Me.trvTktMoveA = New System.Windows.Forms.TreeView()
        Me.lblComment1 = New ComCalLib.lblLabel()
        Me.pnlEdit.SuspendLayout()
        Me.grpRyoNmChg.SuspendLayout()
        Me.grpAfter.SuspendLayout()
        Me.grpBefore.SuspendLayout()
        Me.pnlMove.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.grpRyoNmChg)
        Me.pnlEdit.Controls.Add(Me.lblComment1)
        Me.pnlEdit.Controls.Add(Me.pnlMove)
        Me.pnlEdit.Controls.Add(Me.btnBack)
        Me.pnlEdit.Controls.Add(Me.LblLabel1)
        Me.pnlEdit.Controls.Add(Me.btnPicSet)
        Me.pnlEdit.Controls.Add(Me.btnRyoDel)
        Me.pnlEdit.Controls.Add(Me.btnRyoMove)
        Me.pnlEdit.Controls.Add(Me.btnRyoNmChg)
        Me.pnlEdit.Controls.Add(Me.uscRyoriSel)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 27)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 682)
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(859, 690)
        Me.btnUpdate.Visible = False
        '
        'uscRyoriSel
        '
        Me.uscRyoriSel.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoriSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.uscRyoriSel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoriSel.Location = New System.Drawing.Point(4, -7)
        Me.uscRyoriSel.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoriSel.Name = "uscRyoriSel"
        Me.uscRyoriSel.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoriSel.Prp_RyoriSelMode = ComCalLib.clsEnum.e_ryo_sel_mode.kanri
        Me.uscRyoriSel.Size = New System.Drawing.Size(1000, 688)
        Me.uscRyoriSel.TabIndex = 0
        '
        'btnRyoNmChg
        '
        Me.btnRyoNmChg.BackColor = System.Drawing.Color.Linen
        Me.btnRyoNmChg.BackgroundImage = CType(resources.GetObject("btnRyoNmChg.BackgroundImage"), System.Drawing.Image)
        Me.btnRyoNmChg.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.btnRyoNmChg.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRyoNmChg.Location = New System.Drawing.Point(618, 7)
        Me.btnRyoNmChg.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnRyoNmChg.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnRyoNmChg.Name = "btnRyoNmChg"
        Me.btnRyoNmChg.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnRyoNmChg.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnRyoNmChg.Size = New System.Drawing.Size(100, 30)
        Me.btnRyoNmChg.TabIndex = 1
        Me.btnRyoNmChg.Text = "料理情報変更"
        Me.btnRyoNmChg.UseVisualStyleBackColor = False
        '
        'btnRyoMove
        '
        Me.btnRyoMove.BackColor = System.Drawing.Color.Linen
        Me.btnRyoMove.BackgroundImage = CType(resources.GetObject("btnRyoMove.BackgroundImage"), System.Drawing.Image)
        Me.btnRyoMove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRyoMove.Location = New System.Drawing.Point(717, 7)
        Me.btnRyoMove.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnRyoMove.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnRyoMove.Name = "btnRyoMove"
        Me.btnRyoMove.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnRyoMove.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnRyoMove.Size = New System.Drawing.Size(100, 30)
        Me.btnRyoMove.TabIndex = 2
        Me.btnRyoMove.Text = "料理移動"
        Me.btnRyoMove.UseVisualStyleBackColor = False
        '
        'btnPicSet
        '
        Me.btnPicSet.BackColor = System.Drawing.Color.Linen
        Me.btnPicSet.BackgroundImage = CType(resources.GetObject("btnPicSet.BackgroundImage"), System.Drawing.Image)
        Me.btnPicSet.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPicSet.Location = New System.Drawing.Point(915, 7)
        Me.btnPicSet.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnPicSet.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnPicSet.Name = "btnPicSet"
        Me.btnPicSet.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnPicSet.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnPicSet.Size = New System.Drawing.Size(100, 30)
        Me.btnPicSet.TabIndex = 4
        Me.btnPicSet.Text = "画像設定"
        Me.btnPicSet.UseVisualStyleBackColor = False
        '
        'btnRyoDel
        '
        Me.btnRyoDel.BackColor = System.Drawing.Color.Linen
        Me.btnRyoDel.BackgroundImage = CType(resources.GetObject("btnRyoDel.BackgroundImage"), System.Drawing.Image)
        Me.btnRyoDel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRyoDel.Location = New System.Drawing.Point(816, 7)
        Me.btnRyoDel.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnRyoDel.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnRyoDel.Name = "btnRyoDel"
        Me.btnRyoDel.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnRyoDel.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnRyoDel.Size = New System.Drawing.Size(100, 30)
        Me.btnRyoDel.TabIndex = 3
        Me.btnRyoDel.Text = "料理削除"
        Me.btnRyoDel.UseVisualStyleBackColor = False
        '
        'LblLabel1
        '
        Me.LblLabel1.BackColor = System.Drawing.Color.HotPink
        Me.LblLabel1.Location = New System.Drawing.Point(660, 658)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(150, 20)
        Me.LblLabel1.TabIndex = 104
        Me.LblLabel1.Text = "非表示にしとこう"
        Me.LblLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblLabel1.Visible = False
        '
        'grpRyoNmChg
        '
        Me.grpRyoNmChg.Controls.Add(Me.lblComment2)
        Me.grpRyoNmChg.Controls.Add(Me.btnChange)
        Me.grpRyoNmChg.Controls.Add(Me.LblLabel2)
        Me.grpRyoNmChg.Controls.Add(Me.grpAfter)
        Me.grpRyoNmChg.Controls.Add(Me.grpBefore)
        Me.grpRyoNmChg.Controls.Add(Me.lblRyoNmChg)
        Me.grpRyoNmChg.Location = New System.Drawing.Point(618, 43)
        Me.grpRyoNmChg.Name = "grpRyoNmChg"
        Me.grpRyoNmChg.Size = New System.Drawing.Size(393, 519)
        Me.grpRyoNmChg.TabIndex = 105
        Me.grpRyoNmChg.TabStop = False
        '
        'lblComment2
        '
        Me.lblComment2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment2.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblComment2.Location = New System.Drawing.Point(16, 454)
        Me.lblComment2.Name = "lblComment2"
        Me.lblComment2.Size = New System.Drawing.Size(221, 50)
        Me.lblComment2.TabIndex = 118
        Me.lblComment2.Text = "複数料理が選択されている場合は、料理区分の変更のみ可能です。"
        '
        'btnChange
        '
        Me.btnChange.BackgroundImage = CType(resources.GetObject("btnChange.BackgroundImage"), System.Drawing.Image)
        Me.btnChange.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChange.Location = New System.Drawing.Point(257, 454)
        Me.btnChange.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnChange.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnChange.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnChange.Size = New System.Drawing.Size(120, 40)
        Me.btnChange.TabIndex = 5
        Me.btnChange.Text = "変　更"
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'LblLabel2
        '
        Me.LblLabel2.BackColor = System.Drawing.Color.Blue
        Me.LblLabel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel2.ForeColor = System.Drawing.Color.White
        Me.LblLabel2.Location = New System.Drawing.Point(171, 227)
        Me.LblLabel2.Name = "LblLabel2"
        Me.LblLabel2.Size = New System.Drawing.Size(36, 26)
        Me.LblLabel2.TabIndex = 3
        Me.LblLabel2.Text = "↓"
        Me.LblLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpAfter
        '
        Me.grpAfter.Controls.Add(Me.uscRyoKbnA)
        Me.grpAfter.Controls.Add(Me.uscRyoMemoA)
        Me.grpAfter.Controls.Add(Me.uscRyoKanaA)
        Me.grpAfter.Controls.Add(Me.LblCornerLabel5)
        Me.grpAfter.Controls.Add(Me.LblCornerLabel6)
        Me.grpAfter.Controls.Add(Me.LblCornerLabel7)
        Me.grpAfter.Controls.Add(Me.LblCornerLabel8)
        Me.grpAfter.Controls.Add(Me.uscRyoNmA)
        Me.grpAfter.Location = New System.Drawing.Point(6, 256)
        Me.grpAfter.Name = "grpAfter"
        Me.grpAfter.Size = New System.Drawing.Size(382, 173)
        Me.grpAfter.TabIndex = 2
        Me.grpAfter.TabStop = False
        Me.grpAfter.Text = "変 更 後"
        '
        'uscRyoKbnA
        '
        Me.uscRyoKbnA.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoKbnA.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRyoKbnA.Location = New System.Drawing.Point(74, 122)
        Me.uscRyoKbnA.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoKbnA.Name = "uscRyoKbnA"
        Me.uscRyoKbnA.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.ryo_kbn
        Me.uscRyoKbnA.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoKbnA.Prp_LblFontSize = 12.0!
        Me.uscRyoKbnA.Prp_LblTitle = "料理区分"
        Me.uscRyoKbnA.Prp_VisibleLabel = False
        Me.uscRyoKbnA.Size = New System.Drawing.Size(89, 27)
        Me.uscRyoKbnA.TabIndex = 13
        '
        'uscRyoMemoA
        '
        Me.uscRyoMemoA.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoMemoA.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoMemoA.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoMemoA.Location = New System.Drawing.Point(74, 88)
        Me.uscRyoMemoA.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoMemoA.Name = "uscRyoMemoA"
        Me.uscRyoMemoA.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoMemoA.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoMemoA.Prp_LblFontSize = 12.0!
        Me.uscRyoMemoA.Prp_MaxByteLength = 14
        Me.uscRyoMemoA.Prp_Text = "12345678901234"
        Me.uscRyoMemoA.Prp_VisibleLabel = False
        Me.uscRyoMemoA.Size = New System.Drawing.Size(128, 26)
        Me.uscRyoMemoA.TabIndex = 12
        '
        'uscRyoKanaA
        '
        Me.uscRyoKanaA.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoKanaA.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoKanaA.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoKanaA.Location = New System.Drawing.Point(74, 56)
        Me.uscRyoKanaA.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoKanaA.Name = "uscRyoKanaA"
        Me.uscRyoKanaA.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoKanaA.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoKanaA.Prp_LblFontSize = 12.0!
        Me.uscRyoKanaA.Prp_MaxByteLength = 36
        Me.uscRyoKanaA.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoKanaA.Prp_VisibleLabel = False
        Me.uscRyoKanaA.Size = New System.Drawing.Size(302, 26)
        Me.uscRyoKanaA.TabIndex = 11
        '
        'LblCornerLabel5
        '
        Me.LblCornerLabel5.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel5.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel5.Location = New System.Drawing.Point(5, 124)
        Me.LblCornerLabel5.Name = "LblCornerLabel5"
        Me.LblCornerLabel5.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.LblCornerLabel5.Size = New System.Drawing.Size(70, 23)
        Me.LblCornerLabel5.TabIndex = 9
        Me.LblCornerLabel5.Text = "料理区分"
        Me.LblCornerLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblCornerLabel6
        '
        Me.LblCornerLabel6.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel6.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel6.Location = New System.Drawing.Point(5, 90)
        Me.LblCornerLabel6.Name = "LblCornerLabel6"
        Me.LblCornerLabel6.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.LblCornerLabel6.Size = New System.Drawing.Size(70, 23)
        Me.LblCornerLabel6.TabIndex = 10
        Me.LblCornerLabel6.Text = "メモ"
        Me.LblCornerLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblCornerLabel7
        '
        Me.LblCornerLabel7.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel7.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel7.Location = New System.Drawing.Point(5, 57)
        Me.LblCornerLabel7.Name = "LblCornerLabel7"
        Me.LblCornerLabel7.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.LblCornerLabel7.Size = New System.Drawing.Size(70, 23)
        Me.LblCornerLabel7.TabIndex = 8
        Me.LblCornerLabel7.Text = "かな"
        Me.LblCornerLabel7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblCornerLabel8
        '
        Me.LblCornerLabel8.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel8.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel8.Location = New System.Drawing.Point(5, 23)
        Me.LblCornerLabel8.Name = "LblCornerLabel8"
        Me.LblCornerLabel8.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.LblCornerLabel8.Size = New System.Drawing.Size(70, 23)
        Me.LblCornerLabel8.TabIndex = 7
        Me.LblCornerLabel8.Text = "料理名"
        Me.LblCornerLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscRyoNmA
        '
        Me.uscRyoNmA.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoNmA.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoNmA.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoNmA.Location = New System.Drawing.Point(74, 21)
        Me.uscRyoNmA.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoNmA.Name = "uscRyoNmA"
        Me.uscRyoNmA.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoNmA.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoNmA.Prp_LblFontSize = 12.0!
        Me.uscRyoNmA.Prp_MaxByteLength = 36
        Me.uscRyoNmA.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoNmA.Prp_VisibleLabel = False
        Me.uscRyoNmA.Size = New System.Drawing.Size(302, 27)
        Me.uscRyoNmA.TabIndex = 2
        '
        'grpBefore
        '
        Me.grpBefore.Controls.Add(Me.LblCornerLabel4)
        Me.grpBefore.Controls.Add(Me.uscRyoKbnB)
        Me.grpBefore.Controls.Add(Me.LblCornerLabel3)
        Me.grpBefore.Controls.Add(Me.LblCornerLabel2)
        Me.grpBefore.Controls.Add(Me.uscRyoMemoB)
        Me.grpBefore.Controls.Add(Me.uscRyoKanaB)
        Me.grpBefore.Controls.Add(Me.LblCornerLabel1)
        Me.grpBefore.Controls.Add(Me.uscRyoNmB)
        Me.grpBefore.Location = New System.Drawing.Point(5, 47)
        Me.grpBefore.Name = "grpBefore"
        Me.grpBefore.Size = New System.Drawing.Size(382, 173)
        Me.grpBefore.TabIndex = 1
        Me.grpBefore.TabStop = False
        Me.grpBefore.Text = "変 更 前"
        '
        'LblCornerLabel4
        '
        Me.LblCornerLabel4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel4.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel4.Location = New System.Drawing.Point(5, 128)
        Me.LblCornerLabel4.Name = "LblCornerLabel4"
        Me.LblCornerLabel4.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.LblCornerLabel4.Size = New System.Drawing.Size(70, 23)
        Me.LblCornerLabel4.TabIndex = 5
        Me.LblCornerLabel4.Text = "料理区分"
        Me.LblCornerLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscRyoKbnB
        '
        Me.uscRyoKbnB.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoKbnB.Enabled = False
        Me.uscRyoKbnB.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRyoKbnB.Location = New System.Drawing.Point(74, 126)
        Me.uscRyoKbnB.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoKbnB.Name = "uscRyoKbnB"
        Me.uscRyoKbnB.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.ryo_kbn
        Me.uscRyoKbnB.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoKbnB.Prp_LblFontSize = 12.0!
        Me.uscRyoKbnB.Prp_LblTitle = "料理区分"
        Me.uscRyoKbnB.Prp_VisibleLabel = False
        Me.uscRyoKbnB.Size = New System.Drawing.Size(90, 27)
        Me.uscRyoKbnB.TabIndex = 7
        '
        'LblCornerLabel3
        '
        Me.LblCornerLabel3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel3.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel3.Location = New System.Drawing.Point(5, 94)
        Me.LblCornerLabel3.Name = "LblCornerLabel3"
        Me.LblCornerLabel3.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.LblCornerLabel3.Size = New System.Drawing.Size(70, 23)
        Me.LblCornerLabel3.TabIndex = 6
        Me.LblCornerLabel3.Text = "メモ"
        Me.LblCornerLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblCornerLabel2
        '
        Me.LblCornerLabel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel2.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel2.Location = New System.Drawing.Point(5, 61)
        Me.LblCornerLabel2.Name = "LblCornerLabel2"
        Me.LblCornerLabel2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.LblCornerLabel2.Size = New System.Drawing.Size(70, 23)
        Me.LblCornerLabel2.TabIndex = 2
        Me.LblCornerLabel2.Text = "かな"
        Me.LblCornerLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscRyoMemoB
        '
        Me.uscRyoMemoB.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoMemoB.Enabled = False
        Me.uscRyoMemoB.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoMemoB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoMemoB.Location = New System.Drawing.Point(74, 92)
        Me.uscRyoMemoB.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoMemoB.Name = "uscRyoMemoB"
        Me.uscRyoMemoB.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoMemoB.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoMemoB.Prp_LblFontSize = 12.0!
        Me.uscRyoMemoB.Prp_MaxByteLength = 14
        Me.uscRyoMemoB.Prp_Text = "12345678901234"
        Me.uscRyoMemoB.Prp_VisibleLabel = False
        Me.uscRyoMemoB.Size = New System.Drawing.Size(128, 26)
        Me.uscRyoMemoB.TabIndex = 4
        '
        'uscRyoKanaB
        '
        Me.uscRyoKanaB.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoKanaB.Enabled = False
        Me.uscRyoKanaB.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoKanaB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoKanaB.Location = New System.Drawing.Point(74, 60)
        Me.uscRyoKanaB.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoKanaB.Name = "uscRyoKanaB"
        Me.uscRyoKanaB.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoKanaB.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoKanaB.Prp_LblFontSize = 12.0!
        Me.uscRyoKanaB.Prp_MaxByteLength = 36
        Me.uscRyoKanaB.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoKanaB.Prp_VisibleLabel = False
        Me.uscRyoKanaB.Size = New System.Drawing.Size(302, 26)
        Me.uscRyoKanaB.TabIndex = 3
        '
        'LblCornerLabel1
        '
        Me.LblCornerLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel1.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel1.Location = New System.Drawing.Point(5, 27)
        Me.LblCornerLabel1.Name = "LblCornerLabel1"
        Me.LblCornerLabel1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.LblCornerLabel1.Size = New System.Drawing.Size(70, 23)
        Me.LblCornerLabel1.TabIndex = 1
        Me.LblCornerLabel1.Text = "料理名"
        Me.LblCornerLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscRyoNmB
        '
        Me.uscRyoNmB.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoNmB.Enabled = False
        Me.uscRyoNmB.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoNmB.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoNmB.Location = New System.Drawing.Point(74, 25)
        Me.uscRyoNmB.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoNmB.Name = "uscRyoNmB"
        Me.uscRyoNmB.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoNmB.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoNmB.Prp_LblFontSize = 12.0!
        Me.uscRyoNmB.Prp_MaxByteLength = 36
        Me.uscRyoNmB.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoNmB.Prp_VisibleLabel = False
        Me.uscRyoNmB.Size = New System.Drawing.Size(302, 26)
        Me.uscRyoNmB.TabIndex = 0
        '
        'lblRyoNmChg
        '
        Me.lblRyoNmChg.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblRyoNmChg.ForeColor = System.Drawing.Color.White
        Me.lblRyoNmChg.Location = New System.Drawing.Point(8, 15)
        Me.lblRyoNmChg.Name = "lblRyoNmChg"
        Me.lblRyoNmChg.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.lblRyoNmChg.Size = New System.Drawing.Size(378, 23)
        Me.lblRyoNmChg.TabIndex = 0
        Me.lblRyoNmChg.Text = "料 理 情 報 変 更"
        Me.lblRyoNmChg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnBack
        '
        Me.btnBack.BackgroundImage = CType(resources.GetObject("btnBack.BackgroundImage"), System.Drawing.Image)
        Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBack.Location = New System.Drawing.Point(730, 623)
        Me.btnBack.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnBack.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnBack.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnBack.Size = New System.Drawing.Size(120, 40)
        Me.btnBack.TabIndex = 106
        Me.btnBack.Text = "戻　る"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'pnlMove
        '
        Me.pnlMove.Controls.Add(Me.spdListRyoMoveA)
        Me.pnlMove.Controls.Add(Me.lblMove)
        Me.pnlMove.Controls.Add(Me.trvTktMoveA)
        Me.pnlMove.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlMove.Location = New System.Drawing.Point(501, 104)
        Me.pnlMove.Name = "pnlMove"
        Me.pnlMove.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlMove.Size = New System.Drawing.Size(510, 518)
        Me.pnlMove.TabIndex = 107
        '
        'spdListRyoMoveA
        '
        Me.spdListRyoMoveA.BackColor = System.Drawing.Color.Transparent
        Me.spdListRyoMoveA.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdListRyoMoveA.Location = New System.Drawing.Point(218, 3)
        Me.spdListRyoMoveA.Margin = New System.Windows.Forms.Padding(4)
        Me.spdListRyoMoveA.Name = "spdListRyoMoveA"
        Me.spdListRyoMoveA.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdListRyoMoveA.Size = New System.Drawing.Size(288, 504)
        Me.spdListRyoMoveA.TabIndex = 131
        '
        'lblMove
        '
        Me.lblMove.BackColor = System.Drawing.Color.Blue
        Me.lblMove.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMove.ForeColor = System.Drawing.Color.White
        Me.lblMove.Location = New System.Drawing.Point(3, 156)
        Me.lblMove.Name = "lblMove"
        Me.lblMove.Size = New System.Drawing.Size(28, 24)
        Me.lblMove.TabIndex = 128
        Me.lblMove.Text = "⇒"
        Me.lblMove.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trvTktMoveA
        '
        Me.trvTktMoveA.HideSelection = False
        Me.trvTktMoveA.Location = New System.Drawing.Point(34, 3)
        Me.trvTktMoveA.Name = "trvTktMoveA"
        Me.trvTktMoveA.Size = New System.Drawing.Size(179, 504)
        Me.trvTktMoveA.TabIndex = 127
        '
        'lblComment1
        '
        Me.lblComment1.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblComment1.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblComment1.Location = New System.Drawing.Point(625, 624)
        Me.lblComment1.Name = "lblComment1"
        Me.lblComment1.Size = New System.Drawing.Size(215, 52)
        Me.lblComment1.TabIndex = 117
        Me.lblComment1.Text = "マウスでドラッグすることにより、複数料理の選択が可能です"
        '
        'frmBaseEditRyoKanri
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Name = "frmBaseEditRyoKanri"
        Me.pnlEdit.ResumeLayout(False)
        Me.grpRyoNmChg.ResumeLayout(False)
        Me.grpAfter.ResumeLayout(False)
        Me.grpBefore.ResumeLayout(False)
        Me.pnlMove.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents uscRyoriSel As ComCalLib.uscRyoriSel
    Friend WithEvents btnPicSet As ComCalLib.btnButton
    Friend WithEvents btnRyoDel As ComCalLib.btnButton
    Friend WithEvents btnRyoMove As ComCalLib.btnButton
    Friend WithEvents btnRyoNmChg As ComCalLib.btnButton
    Friend WithEvents LblLabel1 As ComCalLib.lblLabel
    Friend WithEvents grpRyoNmChg As ComCalLib.grpGroupBox
    Friend WithEvents grpAfter As ComCalLib.grpGroupBox
    Friend WithEvents grpBefore As ComCalLib.grpGroupBox
    Friend WithEvents lblRyoNmChg As ComCalLib.lblCornerLabel
    Friend WithEvents LblLabel2 As ComCalLib.lblLabel
    Friend WithEvents uscRyoNmA As ComCalLib.uscComText
    Friend WithEvents uscRyoNmB As ComCalLib.uscComText
    Friend WithEvents btnBack As ComCalLib.btnButton
    Friend WithEvents btnChange As ComCalLib.btnButton
    Friend WithEvents pnlMove As ComCalLib.pnlPanel
    Protected WithEvents trvTktMoveA As System.Windows.Forms.TreeView
    Friend WithEvents lblMove As ComCalLib.lblLabel
    Friend WithEvents spdListRyoMoveA As ComCalLib.uscComList
    Protected WithEvents lblComment1 As ComCalLib.lblLabel
    Friend WithEvents uscRyoKanaB As ComCalLib.uscComText
    Friend WithEvents LblCornerLabel2 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel1 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel4 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel3 As ComCalLib.lblCornerLabel
    Friend WithEvents uscRyoMemoB As ComCalLib.uscComText
    Friend WithEvents uscRyoKbnB As ComCalLib.uscComCmb
    Friend WithEvents uscRyoKbnA As ComCalLib.uscComCmb
    Friend WithEvents uscRyoMemoA As ComCalLib.uscComText
    Friend WithEvents uscRyoKanaA As ComCalLib.uscComText
    Friend WithEvents LblCornerLabel5 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel6 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel7 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel8 As ComCalLib.lblCornerLabel
    Protected WithEvents lblComment2 As ComCalLib.lblLabel
End Class
