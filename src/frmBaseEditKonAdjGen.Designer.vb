<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditKonAdjGen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditKonAdjGen))
        Me.uscCycleNo = New ComCalLib.uscComCmb()
        Me.uscCycleNm = New ComCalLib.uscComText()
        Me.uscKonNo = New ComCalLib.uscComNum()
        Me.GrpGroupBox1 = New ComCalLib.grpGroupBox()
        Me.uscKonGenNo = New ComCalLib.uscComCmb()
        Me.tabPageTyorisiji = New System.Windows.Forms.TabPage()
        Me.btnHitoriConv = New ComCalLib.btnButton()
        Me.btnPfc = New ComCalLib.btnButton()
        Me.btnShnKosei = New ComCalLib.btnButton()
        Me.pnlTtlTanka = New ComCalLib.pnlPanel()
        Me.lblTtl2 = New ComCalLib.lblLabel()
        Me.lblHitoriTanka = New ComCalLib.lblLabel()
        Me.LblLabel6 = New ComCalLib.lblLabel()
        Me.tabMain.SuspendLayout()
        Me.tabPageKon1.SuspendLayout()
        Me.tabPageEiyoka.SuspendLayout()
        Me.pnlTtlg.SuspendLayout()
        Me.pnlEdit.SuspendLayout()
        Me.GrpGroupBox1.SuspendLayout()
        Me.pnlTtlTanka.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.Enabled = False
        Me.uscEdaCmb.Location = New System.Drawing.Point(400, 9)
        '
        'uscDate
        '
        Me.uscDate.Enabled = False
        Me.uscDate.Location = New System.Drawing.Point(14, 10)
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymm
        Me.uscDate.Prp_Genan = True
        Me.uscDate.Prp_LblTitle = "年　月"
        Me.uscDate.Prp_ListMode = ComCalLib.clsEnum.e_list_mode.none
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_right
        Me.uscDate.Size = New System.Drawing.Size(378, 27)
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabPageTyorisiji)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageTyorisiji, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageEiyoka, 0)
        Me.tabMain.Controls.SetChildIndex(Me.tabPageKon1, 0)
        '
        'tabPageKon1
        '
        Me.tabPageKon1.Controls.Add(Me.pnlTtlTanka)
        Me.tabPageKon1.Text = "献立原案作成"
        Me.tabPageKon1.Controls.SetChildIndex(Me.pnlTtlg, 0)
        Me.tabPageKon1.Controls.SetChildIndex(Me.pnlTtlTanka, 0)
        '
        'spdList
        '
        Me.spdList.TabIndex = 0
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.btnShnKosei)
        Me.pnlEdit.Controls.Add(Me.btnHitoriConv)
        Me.pnlEdit.Controls.Add(Me.btnPfc)
        Me.pnlEdit.Controls.Add(Me.uscKonGenNo)
        Me.pnlEdit.Controls.Add(Me.GrpGroupBox1)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 696)
        Me.pnlEdit.Controls.SetChildIndex(Me.spdList, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.GrpGroupBox1, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.uscKonGenNo, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.tabMain, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.lblLine, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.uscEiyokaMain, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.btnPfc, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.btnHitoriConv, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.btnShnKosei, 0)
        Me.pnlEdit.Controls.SetChildIndex(Me.spdTani, 0)
        '
        'uscCycleNo
        '
        Me.uscCycleNo.BackColor = System.Drawing.Color.Transparent
        Me.uscCycleNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscCycleNo.Location = New System.Drawing.Point(652, 12)
        Me.uscCycleNo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCycleNo.Name = "uscCycleNo"
        Me.uscCycleNo.Prp_LblTitle = "献立原案番号"
        Me.uscCycleNo.Size = New System.Drawing.Size(192, 29)
        Me.uscCycleNo.TabIndex = 139
        '
        'uscCycleNm
        '
        Me.uscCycleNm.BackColor = System.Drawing.Color.Transparent
        Me.uscCycleNm.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscCycleNm.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscCycleNm.Location = New System.Drawing.Point(682, 12)
        Me.uscCycleNm.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCycleNm.Name = "uscCycleNm"
        Me.uscCycleNm.Prp_LblTitle = "サイクル名"
        Me.uscCycleNm.Prp_MaxByteLength = 0
        Me.uscCycleNm.Size = New System.Drawing.Size(322, 28)
        Me.uscCycleNm.TabIndex = 140
        '
        'uscKonNo
        '
        Me.uscKonNo.BackColor = System.Drawing.Color.Transparent
        Me.uscKonNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscKonNo.Location = New System.Drawing.Point(747, 10)
        Me.uscKonNo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKonNo.Name = "uscKonNo"
        Me.uscKonNo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKonNo.Prp_LblFontSize = 12.0!
        Me.uscKonNo.Prp_LblTitle = "Ｎｏ"
        Me.uscKonNo.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscKonNo.Prp_MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscKonNo.Prp_Text = "1"
        Me.uscKonNo.Prp_Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscKonNo.Prp_VisibleSpin = True
        Me.uscKonNo.Size = New System.Drawing.Size(181, 28)
        Me.uscKonNo.TabIndex = 2
        '
        'GrpGroupBox1
        '
        Me.GrpGroupBox1.Controls.Add(Me.uscDate)
        Me.GrpGroupBox1.Controls.Add(Me.uscEdaCmb)
        Me.GrpGroupBox1.Controls.Add(Me.uscKonNo)
        Me.GrpGroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GrpGroupBox1.Name = "GrpGroupBox1"
        Me.GrpGroupBox1.Size = New System.Drawing.Size(1000, 40)
        Me.GrpGroupBox1.TabIndex = 0
        Me.GrpGroupBox1.TabStop = False
        Me.GrpGroupBox1.Controls.SetChildIndex(Me.uscKonNo, 0)
        Me.GrpGroupBox1.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.GrpGroupBox1.Controls.SetChildIndex(Me.uscDate, 0)
        '
        'uscKonGenNo
        '
        Me.uscKonGenNo.BackColor = System.Drawing.Color.Transparent
        Me.uscKonGenNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKonGenNo.Location = New System.Drawing.Point(535, 44)
        Me.uscKonGenNo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKonGenNo.Name = "uscKonGenNo"
        Me.uscKonGenNo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.kon_gen_no
        Me.uscKonGenNo.Prp_LblTitle = "原案番号"
        Me.uscKonGenNo.Size = New System.Drawing.Size(168, 27)
        Me.uscKonGenNo.TabIndex = 155
        Me.uscKonGenNo.Visible = False
        '
        'tabPageTyorisiji
        '
        Me.tabPageTyorisiji.Location = New System.Drawing.Point(4, 31)
        Me.tabPageTyorisiji.Name = "tabPageTyorisiji"
        Me.tabPageTyorisiji.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageTyorisiji.Size = New System.Drawing.Size(994, 508)
        Me.tabPageTyorisiji.TabIndex = 2
        Me.tabPageTyorisiji.Text = "調理指示"
        Me.tabPageTyorisiji.UseVisualStyleBackColor = True
        '
        'btnHitoriConv
        '
        Me.btnHitoriConv.BackColor = System.Drawing.Color.Linen
        Me.btnHitoriConv.BackgroundImage = CType(resources.GetObject("btnHitoriConv.BackgroundImage"), System.Drawing.Image)
        Me.btnHitoriConv.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.btnHitoriConv.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHitoriConv.Location = New System.Drawing.Point(647, 42)
        Me.btnHitoriConv.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnHitoriConv.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnHitoriConv.Name = "btnHitoriConv"
        Me.btnHitoriConv.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnHitoriConv.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnHitoriConv.Size = New System.Drawing.Size(120, 30)
        Me.btnHitoriConv.TabIndex = 139
        Me.btnHitoriConv.Text = "一人分量変換"
        Me.btnHitoriConv.UseVisualStyleBackColor = False
        '
        'btnPfc
        '
        Me.btnPfc.BackColor = System.Drawing.Color.Linen
        Me.btnPfc.BackgroundImage = CType(resources.GetObject("btnPfc.BackgroundImage"), System.Drawing.Image)
        Me.btnPfc.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.btnPfc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPfc.Location = New System.Drawing.Point(768, 42)
        Me.btnPfc.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnPfc.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnPfc.Name = "btnPfc"
        Me.btnPfc.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnPfc.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnPfc.Size = New System.Drawing.Size(120, 30)
        Me.btnPfc.TabIndex = 140
        Me.btnPfc.Text = "ＰＦＣ"
        Me.btnPfc.UseVisualStyleBackColor = False
        '
        'btnShnKosei
        '
        Me.btnShnKosei.BackColor = System.Drawing.Color.Linen
        Me.btnShnKosei.BackgroundImage = CType(resources.GetObject("btnShnKosei.BackgroundImage"), System.Drawing.Image)
        Me.btnShnKosei.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.btnShnKosei.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShnKosei.Location = New System.Drawing.Point(889, 42)
        Me.btnShnKosei.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnShnKosei.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnShnKosei.Name = "btnShnKosei"
        Me.btnShnKosei.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnShnKosei.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnShnKosei.Size = New System.Drawing.Size(120, 30)
        Me.btnShnKosei.TabIndex = 141
        Me.btnShnKosei.Text = "食品構成"
        Me.btnShnKosei.UseVisualStyleBackColor = False
        '
        'pnlTtlTanka
        '
        Me.pnlTtlTanka.Controls.Add(Me.lblTtl2)
        Me.pnlTtlTanka.Controls.Add(Me.lblHitoriTanka)
        Me.pnlTtlTanka.Controls.Add(Me.LblLabel6)
        Me.pnlTtlTanka.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.pnlTtlTanka.Location = New System.Drawing.Point(500, 475)
        Me.pnlTtlTanka.Name = "pnlTtlTanka"
        Me.pnlTtlTanka.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.pnlTtlTanka.Size = New System.Drawing.Size(230, 23)
        Me.pnlTtlTanka.TabIndex = 176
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
        'frmBaseEditKonAdjGen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmBaseEditKonAdjGen"
        Me.Prp_KonKind = ComCalLib.clsEnum.e_kon_kind.genan
        Me.tabMain.ResumeLayout(False)
        Me.tabPageKon1.ResumeLayout(False)
        Me.tabPageEiyoka.ResumeLayout(False)
        Me.pnlTtlg.ResumeLayout(False)
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        Me.GrpGroupBox1.ResumeLayout(False)
        Me.pnlTtlTanka.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents uscCycleNo As uscComCmb
    Protected WithEvents uscCycleNm As uscComText
    Protected WithEvents uscKonNo As uscComNum
    Protected WithEvents GrpGroupBox1 As grpGroupBox
    Protected WithEvents uscKonGenNo As uscComCmb
    Friend WithEvents tabPageTyorisiji As System.Windows.Forms.TabPage
    Protected WithEvents btnShnKosei As btnButton
    Protected WithEvents btnHitoriConv As btnButton
    Protected WithEvents btnPfc As btnButton
    Protected WithEvents pnlTtlTanka As pnlPanel
    Protected WithEvents lblTtl2 As lblLabel
    Protected WithEvents lblHitoriTanka As lblLabel
    Protected WithEvents LblLabel6 As lblLabel

End Class
