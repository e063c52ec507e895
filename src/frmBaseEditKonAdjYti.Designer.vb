<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditKonAdjYti
    Inherits ComCalLib.frmBaseEditKonAdjOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditKonAdjYti))
        Me.uscSisetuCmb = New ComCalLib.uscComCmb()
        Me.btnShokusuu = New ComCalLib.btnButton()
        Me.GrpGroupBox1 = New ComCalLib.grpGroupBox()
        Me.btnShnKosei = New ComCalLib.btnButton()
        Me.pnlTtlTanka = New ComCalLib.pnlPanel()
        Me.lblTtlPliceTax = New ComCalLib.lblLabel()
        Me.lblTtl3 = New ComCalLib.lblLabel()
        Me.lblTtl2 = New ComCalLib.lblLabel()
        Me.lblTtlPlice = New ComCalLib.lblLabel()
        Me.lblHitoriTanka = New ComCalLib.lblLabel()
        Me.LblLabel6 = New ComCalLib.lblLabel()
        Me.btnPfc = New ComCalLib.btnButton()
        Me.btnHitoriConv = New ComCalLib.btnButton()
        Me.tabPageTyorisiji = New System.Windows.Forms.TabPage()
        Me.tabPageSsusiji = New System.Windows.Forms.TabPage()
        Me.lblKanNin = New ComCalLib.lblLabel()
        Me.lblJituNin = New ComCalLib.lblLabel()
        Me.LblLabel2 = New ComCalLib.lblLabel()
        Me.LblLabel1 = New ComCalLib.lblLabel()
        Me.LblCornerLabel2 = New ComCalLib.lblCornerLabel()
        Me.LblCornerLabel1 = New ComCalLib.lblCornerLabel()
        Me.spdKonRyo = New ComCalLib.uscComList()
        Me.spdSsuSet = New ComCalLib.uscComList()
        Me.uscGyouji = New ComCalLib.uscComText()
        Me.tabMain.SuspendLayout()
        Me.tabPageKon1.SuspendLayout()
        Me.tabPageEiyoka.SuspendLayout()
        Me.pnlTtlg.SuspendLayout()
        Me.pnlEdit.SuspendLayout()
        Me.GrpGroupBox1.SuspendLayout()
        Me.pnlTtlTanka.SuspendLayout()
        Me.tabPageSsusiji.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.Enabled = False
        Me.uscEdaCmb.Location = New System.Drawing.Point(734, 9)
        Me.uscEdaCmb.Prp_VisibleLabel = False
        Me.uscEdaCmb.Size = New System.Drawing.Size(149, 26)
        '
        'uscDate
        '
        Me.uscDate.Location = New System.Drawing.Point(5, 10)
        Me.uscDate.Prp_LblTitle = "献立日"
        Me.uscDate.Prp_VisibleLabel = False
        Me.uscDate.Prp_VisibleWeek = True
        Me.uscDate.Size = New System.Drawing.Size(262, 28)
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabPageTyorisiji)
        Me.tabMain.Controls.Add(Me.tabPageSsusiji)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageSsusiji, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageTyorisiji, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageEiyoka, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageKon1, 0)
        '
        'tabPageKon1
        '
        Me.tabPageKon1.Controls.Add(Me.pnlTtlTanka)
        Me.tabPageKon1.Controls.SetChildIndex(Me.pnlTtlTanka, 0)
        Me.tabPageKon1.Controls.SetChildIndex(Me.pnlTtlg, 0)
        '
        'pnlTtlg
        '
        Me.pnlTtlg.Location = New System.Drawing.Point(204, 468)
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.btnShnKosei)
        Me.pnlEdit.Controls.Add(Me.btnPfc)
        Me.pnlEdit.Controls.Add(Me.btnHitoriConv)
        Me.pnlEdit.Controls.Add(Me.GrpGroupBox1)
        Me.pnlEdit.Controls.SetChildIndex(Me.spdList, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.GrpGroupBox1, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.tabMain, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.uscEiyokaMain, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.btnHitoriConv, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.btnPfc, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.btnShnKosei, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.lblLine, 0)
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
        Me.uscSisetuCmb.TabIndex = 2
        '
        'btnShokusuu
        '
        Me.btnShokusuu.BackColor = System.Drawing.Color.Linen
        Me.btnShokusuu.BackgroundImage = CType(resources.GetObject("btnShokusuu.BackgroundImage"), System.Drawing.Image)
        Me.btnShokusuu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShokusuu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShokusuu.Location = New System.Drawing.Point(266, 462)
        Me.btnShokusuu.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnShokusuu.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnShokusuu.Name = "btnShokusuu"
        Me.btnShokusuu.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnShokusuu.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnShokusuu.Size = New System.Drawing.Size(120, 30)
        Me.btnShokusuu.TabIndex = 2
        Me.btnShokusuu.Text = "予定食数入力"
        Me.btnShokusuu.UseVisualStyleBackColor = False
        '
        'GrpGroupBox1
        '
        Me.GrpGroupBox1.Controls.Add(Me.uscDate)
        Me.GrpGroupBox1.Controls.Add(Me.uscSisetuCmb)
        Me.GrpGroupBox1.Controls.Add(Me.uscEdaCmb)
        Me.GrpGroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GrpGroupBox1.Name = "GrpGroupBox1"
        Me.GrpGroupBox1.Size = New System.Drawing.Size(1000, 40)
        Me.GrpGroupBox1.TabIndex = 1
        Me.GrpGroupBox1.TabStop = False
        Me.GrpGroupBox1.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.GrpGroupBox1.Controls.SetChildIndex(Me.uscSisetuCmb, 0)
        Me.GrpGroupBox1.Controls.SetChildIndex(Me.uscDate, 0)
        '
        'btnShnKosei
        '
        Me.btnShnKosei.BackColor = System.Drawing.Color.Linen
        Me.btnShnKosei.BackgroundImage = CType(resources.GetObject("btnShnKosei.BackgroundImage"), System.Drawing.Image)
        Me.btnShnKosei.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.btnShnKosei.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShnKosei.Location = New System.Drawing.Point(888, 42)
        Me.btnShnKosei.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnShnKosei.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnShnKosei.Name = "btnShnKosei"
        Me.btnShnKosei.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnShnKosei.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnShnKosei.Size = New System.Drawing.Size(120, 30)
        Me.btnShnKosei.TabIndex = 6
        Me.btnShnKosei.Text = "食品構成"
        Me.btnShnKosei.UseVisualStyleBackColor = False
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
        Me.pnlTtlTanka.Location = New System.Drawing.Point(669, 468)
        Me.pnlTtlTanka.Name = "pnlTtlTanka"
        Me.pnlTtlTanka.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.pnlTtlTanka.Size = New System.Drawing.Size(315, 41)
        Me.pnlTtlTanka.TabIndex = 175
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
        Me.lblTtl3.Location = New System.Drawing.Point(1, 21)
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
        Me.lblTtlPlice.Location = New System.Drawing.Point(111, 21)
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
        'btnPfc
        '
        Me.btnPfc.BackColor = System.Drawing.Color.Linen
        Me.btnPfc.BackgroundImage = CType(resources.GetObject("btnPfc.BackgroundImage"), System.Drawing.Image)
        Me.btnPfc.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.btnPfc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPfc.Location = New System.Drawing.Point(767, 42)
        Me.btnPfc.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnPfc.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnPfc.Name = "btnPfc"
        Me.btnPfc.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnPfc.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnPfc.Size = New System.Drawing.Size(120, 30)
        Me.btnPfc.TabIndex = 4
        Me.btnPfc.Text = "ＰＦＣ"
        Me.btnPfc.UseVisualStyleBackColor = False
        '
        'btnHitoriConv
        '
        Me.btnHitoriConv.BackColor = System.Drawing.Color.Linen
        Me.btnHitoriConv.BackgroundImage = CType(resources.GetObject("btnHitoriConv.BackgroundImage"), System.Drawing.Image)
        Me.btnHitoriConv.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.btnHitoriConv.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHitoriConv.Location = New System.Drawing.Point(646, 42)
        Me.btnHitoriConv.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnHitoriConv.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnHitoriConv.Name = "btnHitoriConv"
        Me.btnHitoriConv.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnHitoriConv.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnHitoriConv.Size = New System.Drawing.Size(120, 30)
        Me.btnHitoriConv.TabIndex = 3
        Me.btnHitoriConv.Text = "一人分量変換"
        Me.btnHitoriConv.UseVisualStyleBackColor = False
        '
        'tabPageTyorisiji
        '
        Me.tabPageTyorisiji.Location = New System.Drawing.Point(4, 31)
        Me.tabPageTyorisiji.Name = "tabPageTyorisiji"
        Me.tabPageTyorisiji.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageTyorisiji.Size = New System.Drawing.Size(994, 508)
        Me.tabPageTyorisiji.TabIndex = 4
        Me.tabPageTyorisiji.Text = "調理指示"
        Me.tabPageTyorisiji.UseVisualStyleBackColor = True
        '
        'tabPageSsusiji
        '
        Me.tabPageSsusiji.Controls.Add(Me.lblKanNin)
        Me.tabPageSsusiji.Controls.Add(Me.btnShokusuu)
        Me.tabPageSsusiji.Controls.Add(Me.lblJituNin)
        Me.tabPageSsusiji.Controls.Add(Me.LblLabel2)
        Me.tabPageSsusiji.Controls.Add(Me.LblLabel1)
        Me.tabPageSsusiji.Controls.Add(Me.LblCornerLabel2)
        Me.tabPageSsusiji.Controls.Add(Me.LblCornerLabel1)
        Me.tabPageSsusiji.Controls.Add(Me.spdKonRyo)
        Me.tabPageSsusiji.Controls.Add(Me.spdSsuSet)
        Me.tabPageSsusiji.Controls.Add(Me.uscGyouji)
        Me.tabPageSsusiji.Location = New System.Drawing.Point(4, 31)
        Me.tabPageSsusiji.Name = "tabPageSsusiji"
        Me.tabPageSsusiji.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageSsusiji.Size = New System.Drawing.Size(994, 508)
        Me.tabPageSsusiji.TabIndex = 5
        Me.tabPageSsusiji.Text = "食数指示"
        Me.tabPageSsusiji.UseVisualStyleBackColor = True
        '
        'lblKanNin
        '
        Me.lblKanNin.Location = New System.Drawing.Point(180, 470)
        Me.lblKanNin.Name = "lblKanNin"
        Me.lblKanNin.Size = New System.Drawing.Size(72, 23)
        Me.lblKanNin.TabIndex = 27
        Me.lblKanNin.Text = "99999.99"
        Me.lblKanNin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJituNin
        '
        Me.lblJituNin.Location = New System.Drawing.Point(180, 447)
        Me.lblJituNin.Name = "lblJituNin"
        Me.lblJituNin.Size = New System.Drawing.Size(72, 23)
        Me.lblJituNin.TabIndex = 26
        Me.lblJituNin.Text = "99999   "
        Me.lblJituNin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblLabel2
        '
        Me.LblLabel2.Location = New System.Drawing.Point(117, 469)
        Me.LblLabel2.Name = "LblLabel2"
        Me.LblLabel2.Size = New System.Drawing.Size(74, 23)
        Me.LblLabel2.TabIndex = 25
        Me.LblLabel2.Text = "換算人："
        Me.LblLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblLabel1
        '
        Me.LblLabel1.Location = New System.Drawing.Point(117, 446)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(73, 23)
        Me.LblLabel1.TabIndex = 24
        Me.LblLabel1.Text = "実人数："
        Me.LblLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCornerLabel2
        '
        Me.LblCornerLabel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel2.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel2.Location = New System.Drawing.Point(387, 56)
        Me.LblCornerLabel2.Name = "LblCornerLabel2"
        Me.LblCornerLabel2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.LblCornerLabel2.Size = New System.Drawing.Size(123, 23)
        Me.LblCornerLabel2.TabIndex = 23
        Me.LblCornerLabel2.Text = "献立内容"
        Me.LblCornerLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblCornerLabel1
        '
        Me.LblCornerLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel1.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel1.Location = New System.Drawing.Point(60, 56)
        Me.LblCornerLabel1.Name = "LblCornerLabel1"
        Me.LblCornerLabel1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.LblCornerLabel1.Size = New System.Drawing.Size(121, 23)
        Me.LblCornerLabel1.TabIndex = 22
        Me.LblCornerLabel1.Text = "食数設定"
        Me.LblCornerLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'spdKonRyo
        '
        Me.spdKonRyo.BackColor = System.Drawing.Color.Transparent
        Me.spdKonRyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdKonRyo.Location = New System.Drawing.Point(390, 83)
        Me.spdKonRyo.Margin = New System.Windows.Forms.Padding(4)
        Me.spdKonRyo.Name = "spdKonRyo"
        Me.spdKonRyo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdKonRyo.Size = New System.Drawing.Size(545, 368)
        Me.spdKonRyo.TabIndex = 21
        Me.spdKonRyo.TabStop = False
        '
        'spdSsuSet
        '
        Me.spdSsuSet.BackColor = System.Drawing.Color.Transparent
        Me.spdSsuSet.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdSsuSet.Location = New System.Drawing.Point(63, 83)
        Me.spdSsuSet.Margin = New System.Windows.Forms.Padding(4)
        Me.spdSsuSet.Name = "spdSsuSet"
        Me.spdSsuSet.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdSsuSet.Size = New System.Drawing.Size(244, 357)
        Me.spdSsuSet.TabIndex = 1
        '
        'uscGyouji
        '
        Me.uscGyouji.BackColor = System.Drawing.Color.Transparent
        Me.uscGyouji.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscGyouji.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscGyouji.Location = New System.Drawing.Point(61, 16)
        Me.uscGyouji.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGyouji.Name = "uscGyouji"
        Me.uscGyouji.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscGyouji.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscGyouji.Prp_LblFontSize = 12.0!
        Me.uscGyouji.Prp_LblTitle = "行事等"
        Me.uscGyouji.Prp_MaxByteLength = 30
        Me.uscGyouji.Prp_Text = "123456789012345678901234567890"
        Me.uscGyouji.Size = New System.Drawing.Size(383, 26)
        Me.uscGyouji.TabIndex = 0
        '
        'frmBaseEditKonAdjYti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmBaseEditKonAdjYti"
        Me.tabMain.ResumeLayout(False)
        Me.tabPageKon1.ResumeLayout(False)
        Me.tabPageEiyoka.ResumeLayout(False)
        Me.pnlTtlg.ResumeLayout(False)
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        Me.GrpGroupBox1.ResumeLayout(False)
        Me.pnlTtlTanka.ResumeLayout(False)
        Me.tabPageSsusiji.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    '施設コンボ
    Protected WithEvents uscSisetuCmb As ComCalLib.uscComCmb
    '予定食数入力
    Protected WithEvents btnShokusuu As ComCalLib.btnButton
    Protected WithEvents GrpGroupBox1 As ComCalLib.grpGroupBox
    Protected WithEvents btnShnKosei As ComCalLib.btnButton
    Protected WithEvents pnlTtlTanka As ComCalLib.pnlPanel
    Protected WithEvents lblTtlPliceTax As ComCalLib.lblLabel
    Protected WithEvents lblTtl3 As ComCalLib.lblLabel
    Protected WithEvents lblTtl2 As ComCalLib.lblLabel
    Protected WithEvents lblTtlPlice As ComCalLib.lblLabel
    Protected WithEvents lblHitoriTanka As ComCalLib.lblLabel
    Protected WithEvents LblLabel6 As ComCalLib.lblLabel
    Protected WithEvents btnHitoriConv As ComCalLib.btnButton
    Protected WithEvents btnPfc As ComCalLib.btnButton
    Friend WithEvents tabPageTyorisiji As System.Windows.Forms.TabPage
    Friend WithEvents tabPageSsusiji As System.Windows.Forms.TabPage
    Friend WithEvents lblKanNin As ComCalLib.lblLabel
    Friend WithEvents lblJituNin As ComCalLib.lblLabel
    Friend WithEvents LblLabel2 As ComCalLib.lblLabel
    Friend WithEvents LblLabel1 As ComCalLib.lblLabel
    Friend WithEvents LblCornerLabel2 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel1 As ComCalLib.lblCornerLabel
    Friend WithEvents spdKonRyo As ComCalLib.uscComList
    Friend WithEvents spdSsuSet As ComCalLib.uscComList
    Friend WithEvents uscGyouji As ComCalLib.uscComText
End Class
