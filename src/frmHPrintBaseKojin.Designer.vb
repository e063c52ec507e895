<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHPrintBaseKojin
    Inherits frmBasePrintItem

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHPrintBaseKojin))
        Me.pnlCtrl1 = New ComCalLib.pnlPanel()
        Me.grpKojinJoken = New ComCalLib.grpGroupBox()
        Me.uscCmbNyuusho = New ComCalLib.uscComCmb()
        Me.pnlKojinCd = New ComCalLib.pnlPanel()
        Me.LblCornerLabel1 = New ComCalLib.lblCornerLabel()
        Me.lblKojinName = New ComCalLib.lblLabel()
        Me.btnClear = New ComCalLib.btnButton()
        Me.btnList = New ComCalLib.btnButton()
        Me.pnlTou = New ComCalLib.pnlPanel()
        Me.uscCmbRoom = New ComCalLib.uscComCmb()
        Me.uscCmbTou = New ComCalLib.uscComCmb()
        Me.uscCmbSel = New ComCalLib.uscComCmb()
        Me.uscCmbShokushu = New ComCalLib.uscComCmb()
        Me.uscRdoTime = New ComCalLib.uscRadioGrpEx()
        Me.uscCmbTime = New ComCalLib.uscComCmb()
        Me.uscChkTime = New ComCalLib.uscCheckGrpEx()
        Me.uscDate = New ComCalLib.uscComDateFromToSet()
        Me.uscCmbShisetsu = New ComCalLib.uscComCmb()
        Me.uscSchoolCmbFromTo = New ComCalLib.uscComCmbFromTo()
        Me.pnlCtrl1.SuspendLayout()
        Me.grpKojinJoken.SuspendLayout()
        Me.pnlKojinCd.SuspendLayout()
        Me.pnlTou.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExcelOut
        '
        Me.btnExcelOut.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'btnPreview
        '
        Me.btnPreview.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'btnPrint
        '
        Me.btnPrint.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'btnCsvOut
        '
        Me.btnCsvOut.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'chkPrintDate
        '
        Me.chkPrintDate.Prp_ChkKind = ComCalLib.clsEnum.e_chk_kind.any
        '
        'btnEnd
        '
        Me.btnEnd.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'pnlCtrl1
        '
        Me.pnlCtrl1.BackColor = System.Drawing.Color.Transparent
        Me.pnlCtrl1.Controls.Add(Me.grpKojinJoken)
        Me.pnlCtrl1.Controls.Add(Me.uscRdoTime)
        Me.pnlCtrl1.Controls.Add(Me.uscCmbTime)
        Me.pnlCtrl1.Controls.Add(Me.uscChkTime)
        Me.pnlCtrl1.Controls.Add(Me.uscDate)
        Me.pnlCtrl1.Controls.Add(Me.uscCmbShisetsu)
        Me.pnlCtrl1.Controls.Add(Me.uscSchoolCmbFromTo)
        Me.pnlCtrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlCtrl1.Location = New System.Drawing.Point(12, 20)
        Me.pnlCtrl1.Name = "pnlCtrl1"
        Me.pnlCtrl1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.pnlCtrl1.Size = New System.Drawing.Size(758, 485)
        Me.pnlCtrl1.TabIndex = 1
        '
        'grpKojinJoken
        '
        Me.grpKojinJoken.Controls.Add(Me.uscCmbNyuusho)
        Me.grpKojinJoken.Controls.Add(Me.pnlKojinCd)
        Me.grpKojinJoken.Controls.Add(Me.pnlTou)
        Me.grpKojinJoken.Controls.Add(Me.uscCmbSel)
        Me.grpKojinJoken.Controls.Add(Me.uscCmbShokushu)
        Me.grpKojinJoken.Location = New System.Drawing.Point(3, 118)
        Me.grpKojinJoken.Name = "grpKojinJoken"
        Me.grpKojinJoken.Size = New System.Drawing.Size(749, 248)
        Me.grpKojinJoken.TabIndex = 244
        Me.grpKojinJoken.TabStop = False
        Me.grpKojinJoken.Text = "対象者抽出条件"
        '
        'uscCmbNyuusho
        '
        Me.uscCmbNyuusho.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbNyuusho.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbNyuusho.Location = New System.Drawing.Point(411, 108)
        Me.uscCmbNyuusho.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbNyuusho.Name = "uscCmbNyuusho"
        Me.uscCmbNyuusho.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.nyushosya_nm
        Me.uscCmbNyuusho.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscCmbNyuusho.Prp_LblFontSize = 14.0!
        Me.uscCmbNyuusho.Prp_LblTitle = "入所者区分"
        Me.uscCmbNyuusho.Size = New System.Drawing.Size(331, 30)
        Me.uscCmbNyuusho.TabIndex = 5
        '
        'pnlKojinCd
        '
        Me.pnlKojinCd.Controls.Add(Me.LblCornerLabel1)
        Me.pnlKojinCd.Controls.Add(Me.lblKojinName)
        Me.pnlKojinCd.Controls.Add(Me.btnClear)
        Me.pnlKojinCd.Controls.Add(Me.btnList)
        Me.pnlKojinCd.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlKojinCd.Location = New System.Drawing.Point(2, 73)
        Me.pnlKojinCd.Name = "pnlKojinCd"
        Me.pnlKojinCd.Size = New System.Drawing.Size(425, 65)
        Me.pnlKojinCd.TabIndex = 4
        '
        'LblCornerLabel1
        '
        Me.LblCornerLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblCornerLabel1.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel1.Location = New System.Drawing.Point(8, 7)
        Me.LblCornerLabel1.Name = "LblCornerLabel1"
        Me.LblCornerLabel1.Size = New System.Drawing.Size(138, 25)
        Me.LblCornerLabel1.TabIndex = 920
        Me.LblCornerLabel1.Text = "氏　名"
        Me.LblCornerLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKojinName
        '
        Me.lblKojinName.BackColor = System.Drawing.Color.White
        Me.lblKojinName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblKojinName.Location = New System.Drawing.Point(156, 6)
        Me.lblKojinName.Name = "lblKojinName"
        Me.lblKojinName.Size = New System.Drawing.Size(174, 27)
        Me.lblKojinName.TabIndex = 919
        Me.lblKojinName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Linen
        Me.btnClear.BackgroundImage = CType(resources.GetObject("btnClear.BackgroundImage"), System.Drawing.Image)
        Me.btnClear.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClear.Location = New System.Drawing.Point(336, 7)
        Me.btnClear.MaximumSize = New System.Drawing.Size(75, 27)
        Me.btnClear.MinimumSize = New System.Drawing.Size(75, 27)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w75h27
        Me.btnClear.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnClear.Size = New System.Drawing.Size(75, 27)
        Me.btnClear.TabIndex = 1
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = False
        '
        'btnList
        '
        Me.btnList.BackColor = System.Drawing.Color.Linen
        Me.btnList.BackgroundImage = CType(resources.GetObject("btnList.BackgroundImage"), System.Drawing.Image)
        Me.btnList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnList.Location = New System.Drawing.Point(210, 35)
        Me.btnList.MaximumSize = New System.Drawing.Size(120, 27)
        Me.btnList.MinimumSize = New System.Drawing.Size(120, 27)
        Me.btnList.Name = "btnList"
        Me.btnList.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnList.Size = New System.Drawing.Size(120, 27)
        Me.btnList.TabIndex = 0
        Me.btnList.Text = "個人一覧 ▼"
        Me.btnList.UseVisualStyleBackColor = False
        '
        'pnlTou
        '
        Me.pnlTou.Controls.Add(Me.uscCmbRoom)
        Me.pnlTou.Controls.Add(Me.uscCmbTou)
        Me.pnlTou.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlTou.Location = New System.Drawing.Point(2, 23)
        Me.pnlTou.Name = "pnlTou"
        Me.pnlTou.Size = New System.Drawing.Size(718, 43)
        Me.pnlTou.TabIndex = 3
        '
        'uscCmbRoom
        '
        Me.uscCmbRoom.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbRoom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbRoom.Location = New System.Drawing.Point(345, 6)
        Me.uscCmbRoom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbRoom.Name = "uscCmbRoom"
        Me.uscCmbRoom.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.byoutou_heya
        Me.uscCmbRoom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscCmbRoom.Prp_LblFontSize = 14.0!
        Me.uscCmbRoom.Prp_LblTitle = "部　屋"
        Me.uscCmbRoom.Size = New System.Drawing.Size(369, 30)
        Me.uscCmbRoom.TabIndex = 1
        '
        'uscCmbTou
        '
        Me.uscCmbTou.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbTou.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbTou.Location = New System.Drawing.Point(10, 5)
        Me.uscCmbTou.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbTou.Name = "uscCmbTou"
        Me.uscCmbTou.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.byoutou_byo
        Me.uscCmbTou.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscCmbTou.Prp_LblFontSize = 14.0!
        Me.uscCmbTou.Prp_LblTitle = "棟"
        Me.uscCmbTou.Size = New System.Drawing.Size(316, 30)
        Me.uscCmbTou.TabIndex = 0
        '
        'uscCmbSel
        '
        Me.uscCmbSel.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbSel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbSel.Location = New System.Drawing.Point(429, 161)
        Me.uscCmbSel.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbSel.Name = "uscCmbSel"
        Me.uscCmbSel.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscCmbSel.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscCmbSel.Prp_LblFontSize = 14.0!
        Me.uscCmbSel.Prp_LblTitle = "選択ﾒﾆｭｰ"
        Me.uscCmbSel.Size = New System.Drawing.Size(300, 30)
        Me.uscCmbSel.TabIndex = 2
        '
        'uscCmbShokushu
        '
        Me.uscCmbShokushu.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbShokushu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbShokushu.Location = New System.Drawing.Point(19, 161)
        Me.uscCmbShokushu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbShokushu.Name = "uscCmbShokushu"
        Me.uscCmbShokushu.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.shokusyu
        Me.uscCmbShokushu.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscCmbShokushu.Prp_LblFontSize = 14.0!
        Me.uscCmbShokushu.Prp_LblTitle = "食　種"
        Me.uscCmbShokushu.Size = New System.Drawing.Size(395, 30)
        Me.uscCmbShokushu.TabIndex = 1
        '
        'uscRdoTime
        '
        Me.uscRdoTime.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoTime.Location = New System.Drawing.Point(8, 373)
        Me.uscRdoTime.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoTime.Name = "uscRdoTime"
        Me.uscRdoTime.Prp_BtnSize = New System.Drawing.Size(140, 23)
        Me.uscRdoTime.Prp_BtnTitle1 = "全て"
        Me.uscRdoTime.Prp_BtnTitle2 = "朝昼夕のみ"
        Me.uscRdoTime.Prp_BtnTitle3 = ""
        Me.uscRdoTime.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoTime.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoTime.Prp_LblFontSize = 14.0!
        Me.uscRdoTime.Prp_LblTitle = "時　間"
        Me.uscRdoTime.Prp_PaddingLeft = 16
        Me.uscRdoTime.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoTime.Size = New System.Drawing.Size(466, 28)
        Me.uscRdoTime.TabIndex = 6
        '
        'uscCmbTime
        '
        Me.uscCmbTime.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbTime.Location = New System.Drawing.Point(8, 373)
        Me.uscCmbTime.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbTime.Name = "uscCmbTime"
        Me.uscCmbTime.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.time_kbn
        Me.uscCmbTime.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscCmbTime.Prp_LblFontSize = 14.0!
        Me.uscCmbTime.Prp_LblTitle = "時　間"
        Me.uscCmbTime.Size = New System.Drawing.Size(316, 30)
        Me.uscCmbTime.TabIndex = 102
        '
        'uscChkTime
        '
        Me.uscChkTime.BackColor = System.Drawing.Color.Transparent
        Me.uscChkTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkTime.Location = New System.Drawing.Point(8, 373)
        Me.uscChkTime.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkTime.Name = "uscChkTime"
        Me.uscChkTime.Prp_BtnSize = New System.Drawing.Size(120, 23)
        Me.uscChkTime.Prp_BtnTitle13 = Nothing
        Me.uscChkTime.Prp_BtnTitle14 = Nothing
        Me.uscChkTime.Prp_BtnTitle15 = Nothing
        Me.uscChkTime.Prp_ChkKind = ComCalLib.clsEnum.e_chk_kind.time_kbn_3
        Me.uscChkTime.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscChkTime.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscChkTime.Prp_LblFontSize = 14.0!
        Me.uscChkTime.Prp_LblTitle = "時　間"
        Me.uscChkTime.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscChkTime.Size = New System.Drawing.Size(550, 28)
        Me.uscChkTime.TabIndex = 101
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(12, 57)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_InitDate = ComCalLib.clsEnum.e_init_date.today
        Me.uscDate.Prp_LblFontSize = 14.0!
        Me.uscDate.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_VisibleToSetBtn = False
        Me.uscDate.Size = New System.Drawing.Size(726, 64)
        Me.uscDate.TabIndex = 4
        '
        'uscCmbShisetsu
        '
        Me.uscCmbShisetsu.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbShisetsu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbShisetsu.Location = New System.Drawing.Point(10, 10)
        Me.uscCmbShisetsu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbShisetsu.Name = "uscCmbShisetsu"
        Me.uscCmbShisetsu.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm2
        Me.uscCmbShisetsu.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscCmbShisetsu.Prp_LblFontSize = 14.0!
        Me.uscCmbShisetsu.Prp_LblTitle = "施　設"
        Me.uscCmbShisetsu.Size = New System.Drawing.Size(710, 31)
        Me.uscCmbShisetsu.TabIndex = 0
        '
        'uscSchoolCmbFromTo
        '
        Me.uscSchoolCmbFromTo.BackColor = System.Drawing.Color.Transparent
        Me.uscSchoolCmbFromTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSchoolCmbFromTo.Location = New System.Drawing.Point(10, 10)
        Me.uscSchoolCmbFromTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSchoolCmbFromTo.Name = "uscSchoolCmbFromTo"
        Me.uscSchoolCmbFromTo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_rnm
        Me.uscSchoolCmbFromTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscSchoolCmbFromTo.Prp_LblFontSize = 14.0!
        Me.uscSchoolCmbFromTo.Prp_LblTitle = "学　校"
        Me.uscSchoolCmbFromTo.Size = New System.Drawing.Size(678, 30)
        Me.uscSchoolCmbFromTo.TabIndex = 1
        Me.uscSchoolCmbFromTo.Visible = False
        '
        'frmHPrintBaseKojin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.pnlCtrl1)
        Me.Name = "frmHPrintBaseKojin"
        Me.Prp_VisibleBtnEiy = False
        Me.Prp_VisibleBtnKenshoku = False
        Me.Prp_VisibleBtnShnKen = False
        Me.Prp_VisibleBtnTitle = True
        Me.Prp_VisibleChkDatePrint = True
        Me.Controls.SetChildIndex(Me.chkPrintDate, 0)
        Me.Controls.SetChildIndex(Me.btnCsvOut, 0)
        Me.Controls.SetChildIndex(Me.btnExcelOut, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.grpKojinJoken.ResumeLayout(False)
        Me.pnlKojinCd.ResumeLayout(False)
        Me.pnlTou.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents pnlCtrl1 As pnlPanel
    Protected WithEvents uscDate As uscComDateFromToSet
    Protected WithEvents uscCmbShisetsu As uscComCmb
    Protected WithEvents uscSchoolCmbFromTo As uscComCmbFromTo
    Protected WithEvents uscCmbShokushu As uscComCmb
    Protected WithEvents uscCmbSel As uscComCmb
    Protected WithEvents pnlTou As pnlPanel
    Protected WithEvents uscCmbRoom As uscComCmb
    Protected WithEvents pnlKojinCd As pnlPanel
    Protected WithEvents uscCmbTou As uscComCmb
    Protected WithEvents uscRdoTime As uscRadioGrpEx
    Protected WithEvents uscCmbTime As uscComCmb
    Protected WithEvents uscChkTime As uscCheckGrpEx
    Protected WithEvents uscCmbNyuusho As uscComCmb
    Protected WithEvents LblCornerLabel1 As lblCornerLabel
    Protected WithEvents lblKojinName As lblLabel
    Protected WithEvents btnClear As btnButton
    Protected WithEvents btnList As btnButton
    Protected WithEvents grpKojinJoken As grpGroupBox
End Class
