<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditRcy
    Inherits ComCalLib.frmBaseOrgSub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpRcyTo = New System.Windows.Forms.GroupBox()
        Me.lblKara = New ComCalLib.lblLabel()
        Me.uscSakiDate = New ComCalLib.uscComDate()
        Me.uscSakiInf1 = New ComCalLib.uscComText()
        Me.uscSakiInf2 = New ComCalLib.uscComText()
        Me.uscSakiInf3 = New ComCalLib.uscComText()
        Me.uscSakiNo = New ComCalLib.uscComNum()
        Me.grpRcyFrom = New System.Windows.Forms.GroupBox()
        Me.tabMoto = New ComCalLib.tabTabControl()
        Me.tabPage3 = New System.Windows.Forms.TabPage()
        Me.uscMotoGenNo = New ComCalLib.uscComCmb()
        Me.uscMotoGenDate = New ComCalLib.uscComDate()
        Me.uscMotoGenNoFrom = New ComCalLib.uscComNum()
        Me.uscMotoGenNoTo = New ComCalLib.uscComNum()
        Me.uscMotoGenEda = New ComCalLib.uscComCmb()
        Me.tabPage4 = New System.Windows.Forms.TabPage()
        Me.uscKonKind = New ComCalLib.uscComRadioGrp()
        Me.uscMotoYtiSisetu = New ComCalLib.uscComCmb()
        Me.uscMotoYtiDate = New ComCalLib.uscComDateFromTo()
        Me.uscMotoYtiEda = New ComCalLib.uscComCmb()
        Me.grpRcyTo.SuspendLayout()
        Me.grpRcyFrom.SuspendLayout()
        Me.tabMoto.SuspendLayout()
        Me.tabPage3.SuspendLayout()
        Me.tabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(458, 465)
        Me.btnExecute.TabIndex = 2
        Me.btnExecute.Text = "再利用"
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(584, 465)
        Me.btnEnd.TabIndex = 3
        '
        'grpRcyTo
        '
        Me.grpRcyTo.Controls.Add(Me.lblKara)
        Me.grpRcyTo.Controls.Add(Me.uscSakiDate)
        Me.grpRcyTo.Controls.Add(Me.uscSakiInf1)
        Me.grpRcyTo.Controls.Add(Me.uscSakiInf2)
        Me.grpRcyTo.Controls.Add(Me.uscSakiInf3)
        Me.grpRcyTo.Controls.Add(Me.uscSakiNo)
        Me.grpRcyTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpRcyTo.Location = New System.Drawing.Point(9, 302)
        Me.grpRcyTo.Name = "grpRcyTo"
        Me.grpRcyTo.Size = New System.Drawing.Size(714, 157)
        Me.grpRcyTo.TabIndex = 1
        Me.grpRcyTo.TabStop = False
        Me.grpRcyTo.Text = "再利用先指定"
        '
        'lblKara
        '
        Me.lblKara.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKara.Location = New System.Drawing.Point(400, 97)
        Me.lblKara.Name = "lblKara"
        Me.lblKara.Size = New System.Drawing.Size(24, 21)
        Me.lblKara.TabIndex = 123
        Me.lblKara.Text = "～"
        '
        'uscSakiDate
        '
        Me.uscSakiDate.BackColor = System.Drawing.Color.Transparent
        Me.uscSakiDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSakiDate.Location = New System.Drawing.Point(23, 90)
        Me.uscSakiDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSakiDate.Name = "uscSakiDate"
        Me.uscSakiDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.uscSakiDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSakiDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscSakiDate.Prp_LblFontSize = 12.0!
        Me.uscSakiDate.Prp_LblTitle = "日　付"
        Me.uscSakiDate.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscSakiDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscSakiDate.Size = New System.Drawing.Size(387, 60)
        Me.uscSakiDate.TabIndex = 0
        '
        'uscSakiInf1
        '
        Me.uscSakiInf1.BackColor = System.Drawing.Color.Transparent
        Me.uscSakiInf1.Enabled = False
        Me.uscSakiInf1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSakiInf1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSakiInf1.Location = New System.Drawing.Point(23, 22)
        Me.uscSakiInf1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSakiInf1.Name = "uscSakiInf1"
        Me.uscSakiInf1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSakiInf1.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSakiInf1.Prp_LblFontSize = 12.0!
        Me.uscSakiInf1.Prp_LblTitle = "年　月"
        Me.uscSakiInf1.Size = New System.Drawing.Size(269, 26)
        Me.uscSakiInf1.TabIndex = 122
        '
        'uscSakiInf2
        '
        Me.uscSakiInf2.BackColor = System.Drawing.Color.Transparent
        Me.uscSakiInf2.Enabled = False
        Me.uscSakiInf2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSakiInf2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSakiInf2.Location = New System.Drawing.Point(23, 56)
        Me.uscSakiInf2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSakiInf2.Name = "uscSakiInf2"
        Me.uscSakiInf2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSakiInf2.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSakiInf2.Prp_LblFontSize = 12.0!
        Me.uscSakiInf2.Prp_LblTitle = "枝　番"
        Me.uscSakiInf2.Prp_Text = " 9:XXXXXXXXXXXX"
        Me.uscSakiInf2.Size = New System.Drawing.Size(269, 26)
        Me.uscSakiInf2.TabIndex = 121
        '
        'uscSakiInf3
        '
        Me.uscSakiInf3.BackColor = System.Drawing.Color.Transparent
        Me.uscSakiInf3.Enabled = False
        Me.uscSakiInf3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSakiInf3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSakiInf3.Location = New System.Drawing.Point(314, 56)
        Me.uscSakiInf3.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSakiInf3.Name = "uscSakiInf3"
        Me.uscSakiInf3.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSakiInf3.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSakiInf3.Prp_LblFontSize = 12.0!
        Me.uscSakiInf3.Prp_LblTitle = "原案番号"
        Me.uscSakiInf3.Size = New System.Drawing.Size(170, 26)
        Me.uscSakiInf3.TabIndex = 120
        '
        'uscSakiNo
        '
        Me.uscSakiNo.BackColor = System.Drawing.Color.Transparent
        Me.uscSakiNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSakiNo.Location = New System.Drawing.Point(437, 90)
        Me.uscSakiNo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSakiNo.Name = "uscSakiNo"
        Me.uscSakiNo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSakiNo.Prp_LblFontSize = 12.0!
        Me.uscSakiNo.Prp_LblTani = "～"
        Me.uscSakiNo.Prp_LblTitle = "Ｎｏ"
        Me.uscSakiNo.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscSakiNo.Prp_MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscSakiNo.Prp_Text = "1"
        Me.uscSakiNo.Prp_Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscSakiNo.Prp_VisibleSpin = True
        Me.uscSakiNo.Size = New System.Drawing.Size(209, 28)
        Me.uscSakiNo.TabIndex = 0
        '
        'grpRcyFrom
        '
        Me.grpRcyFrom.Controls.Add(Me.tabMoto)
        Me.grpRcyFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpRcyFrom.Location = New System.Drawing.Point(9, 12)
        Me.grpRcyFrom.Name = "grpRcyFrom"
        Me.grpRcyFrom.Size = New System.Drawing.Size(714, 273)
        Me.grpRcyFrom.TabIndex = 0
        Me.grpRcyFrom.TabStop = False
        Me.grpRcyFrom.Text = "再利用元指定"
        '
        'tabMoto
        '
        Me.tabMoto.Controls.Add(Me.tabPage3)
        Me.tabMoto.Controls.Add(Me.tabPage4)
        Me.tabMoto.ItemSize = New System.Drawing.Size(348, 22)
        Me.tabMoto.Location = New System.Drawing.Point(6, 22)
        Me.tabMoto.Name = "tabMoto"
        Me.tabMoto.SelectedIndex = 0
        Me.tabMoto.Size = New System.Drawing.Size(702, 251)
        Me.tabMoto.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabMoto.TabIndex = 4
        '
        'tabPage3
        '
        Me.tabPage3.Controls.Add(Me.uscMotoGenNo)
        Me.tabPage3.Controls.Add(Me.uscMotoGenDate)
        Me.tabPage3.Controls.Add(Me.uscMotoGenNoFrom)
        Me.tabPage3.Controls.Add(Me.uscMotoGenNoTo)
        Me.tabPage3.Controls.Add(Me.uscMotoGenEda)
        Me.tabPage3.Location = New System.Drawing.Point(4, 26)
        Me.tabPage3.Name = "tabPage3"
        Me.tabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage3.Size = New System.Drawing.Size(694, 221)
        Me.tabPage3.TabIndex = 0
        Me.tabPage3.Text = "原案献立"
        Me.tabPage3.UseVisualStyleBackColor = True
        '
        'uscMotoGenNo
        '
        Me.uscMotoGenNo.BackColor = System.Drawing.Color.Transparent
        Me.uscMotoGenNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscMotoGenNo.Location = New System.Drawing.Point(543, 176)
        Me.uscMotoGenNo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMotoGenNo.Name = "uscMotoGenNo"
        Me.uscMotoGenNo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.kon_gen_no
        Me.uscMotoGenNo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMotoGenNo.Prp_LblFontSize = 12.0!
        Me.uscMotoGenNo.Prp_LblTitle = "原案番号"
        Me.uscMotoGenNo.Size = New System.Drawing.Size(168, 27)
        Me.uscMotoGenNo.TabIndex = 4
        Me.uscMotoGenNo.Visible = False
        '
        'uscMotoGenDate
        '
        Me.uscMotoGenDate.BackColor = System.Drawing.Color.Transparent
        Me.uscMotoGenDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscMotoGenDate.Location = New System.Drawing.Point(13, 21)
        Me.uscMotoGenDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMotoGenDate.Name = "uscMotoGenDate"
        Me.uscMotoGenDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymm
        Me.uscMotoGenDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMotoGenDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscMotoGenDate.Prp_Genan = True
        Me.uscMotoGenDate.Prp_LblFontSize = 12.0!
        Me.uscMotoGenDate.Prp_LblTitle = "年　月"
        Me.uscMotoGenDate.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscMotoGenDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscMotoGenDate.Prp_VisibleWeek = False
        Me.uscMotoGenDate.Size = New System.Drawing.Size(389, 55)
        Me.uscMotoGenDate.TabIndex = 0
        '
        'uscMotoGenNoFrom
        '
        Me.uscMotoGenNoFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscMotoGenNoFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscMotoGenNoFrom.Location = New System.Drawing.Point(13, 121)
        Me.uscMotoGenNoFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMotoGenNoFrom.Name = "uscMotoGenNoFrom"
        Me.uscMotoGenNoFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMotoGenNoFrom.Prp_LblFontSize = 12.0!
        Me.uscMotoGenNoFrom.Prp_LblTani = "～"
        Me.uscMotoGenNoFrom.Prp_LblTitle = "Ｎｏ"
        Me.uscMotoGenNoFrom.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscMotoGenNoFrom.Prp_MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscMotoGenNoFrom.Prp_Text = "1"
        Me.uscMotoGenNoFrom.Prp_Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscMotoGenNoFrom.Prp_VisibleSpin = True
        Me.uscMotoGenNoFrom.Size = New System.Drawing.Size(206, 30)
        Me.uscMotoGenNoFrom.TabIndex = 2
        '
        'uscMotoGenNoTo
        '
        Me.uscMotoGenNoTo.BackColor = System.Drawing.Color.Transparent
        Me.uscMotoGenNoTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscMotoGenNoTo.Location = New System.Drawing.Point(215, 121)
        Me.uscMotoGenNoTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMotoGenNoTo.Name = "uscMotoGenNoTo"
        Me.uscMotoGenNoTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMotoGenNoTo.Prp_LblFontSize = 12.0!
        Me.uscMotoGenNoTo.Prp_LblTitle = ""
        Me.uscMotoGenNoTo.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscMotoGenNoTo.Prp_MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscMotoGenNoTo.Prp_Text = "99"
        Me.uscMotoGenNoTo.Prp_Value = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscMotoGenNoTo.Prp_VisibleLabel = False
        Me.uscMotoGenNoTo.Prp_VisibleSpin = True
        Me.uscMotoGenNoTo.Size = New System.Drawing.Size(59, 30)
        Me.uscMotoGenNoTo.TabIndex = 3
        '
        'uscMotoGenEda
        '
        Me.uscMotoGenEda.BackColor = System.Drawing.Color.Transparent
        Me.uscMotoGenEda.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscMotoGenEda.Location = New System.Drawing.Point(13, 80)
        Me.uscMotoGenEda.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMotoGenEda.Name = "uscMotoGenEda"
        Me.uscMotoGenEda.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscMotoGenEda.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMotoGenEda.Prp_LblFontSize = 12.0!
        Me.uscMotoGenEda.Prp_LblTitle = "枝　番"
        Me.uscMotoGenEda.Size = New System.Drawing.Size(290, 31)
        Me.uscMotoGenEda.TabIndex = 1
        '
        'tabPage4
        '
        Me.tabPage4.Controls.Add(Me.uscKonKind)
        Me.tabPage4.Controls.Add(Me.uscMotoYtiSisetu)
        Me.tabPage4.Controls.Add(Me.uscMotoYtiDate)
        Me.tabPage4.Controls.Add(Me.uscMotoYtiEda)
        Me.tabPage4.Location = New System.Drawing.Point(4, 26)
        Me.tabPage4.Name = "tabPage4"
        Me.tabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage4.Size = New System.Drawing.Size(694, 221)
        Me.tabPage4.TabIndex = 1
        Me.tabPage4.Text = "実施献立"
        Me.tabPage4.UseVisualStyleBackColor = True
        '
        'uscKonKind
        '
        Me.uscKonKind.BackColor = System.Drawing.Color.Transparent
        Me.uscKonKind.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKonKind.Location = New System.Drawing.Point(13, 161)
        Me.uscKonKind.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKonKind.Name = "uscKonKind"
        Me.uscKonKind.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKonKind.Prp_LblFontSize = 12.0!
        Me.uscKonKind.Prp_LblTitle = "種　別"
        Me.uscKonKind.Prp_rdoCount = 2
        Me.uscKonKind.Prp_rdoPtn = ComCalLib.clsEnum.e_com_size.midium_large
        Me.uscKonKind.Prp_rdoTitle1 = "予定献立"
        Me.uscKonKind.Prp_rdoTitle2 = "実績献立"
        Me.uscKonKind.Size = New System.Drawing.Size(414, 27)
        Me.uscKonKind.TabIndex = 3
        '
        'uscMotoYtiSisetu
        '
        Me.uscMotoYtiSisetu.BackColor = System.Drawing.Color.Transparent
        Me.uscMotoYtiSisetu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscMotoYtiSisetu.Location = New System.Drawing.Point(13, 21)
        Me.uscMotoYtiSisetu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMotoYtiSisetu.Name = "uscMotoYtiSisetu"
        Me.uscMotoYtiSisetu.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscMotoYtiSisetu.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMotoYtiSisetu.Prp_LblFontSize = 12.0!
        Me.uscMotoYtiSisetu.Prp_LblTitle = "学　校"
        Me.uscMotoYtiSisetu.Size = New System.Drawing.Size(590, 27)
        Me.uscMotoYtiSisetu.TabIndex = 0
        '
        'uscMotoYtiDate
        '
        Me.uscMotoYtiDate.BackColor = System.Drawing.Color.Transparent
        Me.uscMotoYtiDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscMotoYtiDate.Location = New System.Drawing.Point(13, 99)
        Me.uscMotoYtiDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMotoYtiDate.Name = "uscMotoYtiDate"
        Me.uscMotoYtiDate.Prp_DateRange = ComCalLib.clsEnum.e_date_range.none
        Me.uscMotoYtiDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.uscMotoYtiDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMotoYtiDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscMotoYtiDate.Prp_InitDate = ComCalLib.clsEnum.e_init_date.this_m
        Me.uscMotoYtiDate.Prp_LblFontSize = 12.0!
        Me.uscMotoYtiDate.Prp_LblTitle = "日　付"
        Me.uscMotoYtiDate.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscMotoYtiDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscMotoYtiDate.Size = New System.Drawing.Size(678, 54)
        Me.uscMotoYtiDate.TabIndex = 2
        '
        'uscMotoYtiEda
        '
        Me.uscMotoYtiEda.BackColor = System.Drawing.Color.Transparent
        Me.uscMotoYtiEda.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscMotoYtiEda.Location = New System.Drawing.Point(13, 59)
        Me.uscMotoYtiEda.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMotoYtiEda.Name = "uscMotoYtiEda"
        Me.uscMotoYtiEda.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscMotoYtiEda.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMotoYtiEda.Prp_LblFontSize = 12.0!
        Me.uscMotoYtiEda.Prp_LblTitle = "枝　番"
        Me.uscMotoYtiEda.Size = New System.Drawing.Size(290, 31)
        Me.uscMotoYtiEda.TabIndex = 1
        '
        'frmBaseEditRcy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(732, 521)
        Me.Controls.Add(Me.grpRcyFrom)
        Me.Controls.Add(Me.grpRcyTo)
        Me.Name = "frmBaseEditRcy"
        Me.Controls.SetChildIndex(Me.btnExecute, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.grpRcyTo, 0)
        Me.Controls.SetChildIndex(Me.grpRcyFrom, 0)
        Me.grpRcyTo.ResumeLayout(false)
        Me.grpRcyFrom.ResumeLayout(false)
        Me.tabMoto.ResumeLayout(false)
        Me.tabPage3.ResumeLayout(false)
        Me.tabPage4.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Protected WithEvents grpRcyTo As System.Windows.Forms.GroupBox
    Protected WithEvents grpRcyFrom As System.Windows.Forms.GroupBox
    Friend WithEvents uscMotoGenEda As ComCalLib.uscComCmb
    Protected WithEvents uscMotoGenNoFrom As ComCalLib.uscComNum
    Protected WithEvents uscMotoYtiEda As ComCalLib.uscComCmb
    Protected WithEvents uscSakiNo As ComCalLib.uscComNum
    Protected WithEvents uscMotoGenNoTo As ComCalLib.uscComNum
    Protected WithEvents uscMotoGenDate As ComCalLib.uscComDate
    Protected WithEvents uscMotoYtiDate As ComCalLib.uscComDateFromTo
    Friend WithEvents uscSakiDate As ComCalLib.uscComDate
    Protected WithEvents uscMotoYtiSisetu As ComCalLib.uscComCmb
    Protected WithEvents uscMotoGenNo As ComCalLib.uscComCmb
    Protected WithEvents uscKonKind As ComCalLib.uscComRadioGrp
    Friend WithEvents uscSakiInf2 As ComCalLib.uscComText
    Friend WithEvents uscSakiInf3 As ComCalLib.uscComText
    Friend WithEvents uscSakiInf1 As ComCalLib.uscComText
    Friend WithEvents lblKara As ComCalLib.lblLabel
    Friend WithEvents tabMoto As ComCalLib.tabTabControl
    Friend WithEvents tabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents tabPage4 As System.Windows.Forms.TabPage
End Class
