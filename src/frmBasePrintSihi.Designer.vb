<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintSihi
    Inherits ComCalLib.frmBasePrintItem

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
        Me.pnlCtrl1 = New ComCalLib.pnlPanel
        Me.uscRdoShurui = New ComCalLib.uscRadioGrpEx
        Me.uscDate = New ComCalLib.uscComDateFromTo
        Me.uscFromToCmb = New ComCalLib.uscComCmbFromTo
        Me.uscEdaChk = New ComCalLib.uscEdaChk
        Me.uscSchoolCmb = New ComCalLib.uscComCmb
        Me.lblComment = New ComCalLib.lblLabel
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCtrl1
        '
        Me.pnlCtrl1.Controls.Add(Me.uscRdoShurui)
        Me.pnlCtrl1.Controls.Add(Me.uscDate)
        Me.pnlCtrl1.Controls.Add(Me.uscFromToCmb)
        Me.pnlCtrl1.Controls.Add(Me.uscEdaChk)
        Me.pnlCtrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlCtrl1.Location = New System.Drawing.Point(10, 65)
        Me.pnlCtrl1.Name = "pnlCtrl1"
        Me.pnlCtrl1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.pnlCtrl1.Size = New System.Drawing.Size(1000, 255)
        Me.pnlCtrl1.TabIndex = 3
        '
        'uscRdoShurui
        '
        Me.uscRdoShurui.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoShurui.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoShurui.Location = New System.Drawing.Point(10, 160)
        Me.uscRdoShurui.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoShurui.Name = "uscRdoShurui"
        Me.uscRdoShurui.Prp_BtnSize = New System.Drawing.Size(140, 23)
        Me.uscRdoShurui.Prp_BtnTitle1 = "予定献立"
        Me.uscRdoShurui.Prp_BtnTitle2 = "実績献立"
        Me.uscRdoShurui.Prp_BtnTitle3 = ""
        Me.uscRdoShurui.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoShurui.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoShurui.Prp_LblFontSize = 14.0!
        Me.uscRdoShurui.Prp_LblTitle = "種  別"
        Me.uscRdoShurui.Prp_PaddingLeft = 16
        Me.uscRdoShurui.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoShurui.Size = New System.Drawing.Size(466, 28)
        Me.uscRdoShurui.TabIndex = 3
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(10, 85)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_DateRange = ComCalLib.clsEnum.e_date_range.none
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.uscDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_InitDate = ComCalLib.clsEnum.e_init_date.this_m
        Me.uscDate.Prp_LblFontSize = 14.0!
        Me.uscDate.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDate.Size = New System.Drawing.Size(707, 65)
        Me.uscDate.TabIndex = 2
        '
        'uscFromToCmb
        '
        Me.uscFromToCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscFromToCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscFromToCmb.Location = New System.Drawing.Point(10, 215)
        Me.uscFromToCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscFromToCmb.Name = "uscFromToCmb"
        Me.uscFromToCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.shnkousei
        Me.uscFromToCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscFromToCmb.Prp_LblFontSize = 14.0!
        Me.uscFromToCmb.Prp_LblTitle = "食品構成"
        Me.uscFromToCmb.Size = New System.Drawing.Size(648, 31)
        Me.uscFromToCmb.TabIndex = 4
        '
        'uscEdaChk
        '
        Me.uscEdaChk.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaChk.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.uscEdaChk.Location = New System.Drawing.Point(10, 10)
        Me.uscEdaChk.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.uscEdaChk.Name = "uscEdaChk"
        Me.uscEdaChk.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscEdaChk.Prp_LblFontSize = 14.0!
        Me.uscEdaChk.Prp_LblTitle = "枝  番"
        Me.uscEdaChk.Size = New System.Drawing.Size(985, 53)
        Me.uscEdaChk.TabIndex = 1
        '
        'uscSchoolCmb
        '
        Me.uscSchoolCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSchoolCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSchoolCmb.Location = New System.Drawing.Point(20, 21)
        Me.uscSchoolCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSchoolCmb.Name = "uscSchoolCmb"
        Me.uscSchoolCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSchoolCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscSchoolCmb.Prp_LblFontSize = 14.0!
        Me.uscSchoolCmb.Prp_LblTitle = "学　校"
        Me.uscSchoolCmb.Size = New System.Drawing.Size(710, 31)
        Me.uscSchoolCmb.TabIndex = 2
        '
        'lblComment
        '
        Me.lblComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment.ForeColor = System.Drawing.Color.Blue
        Me.lblComment.Location = New System.Drawing.Point(16, 479)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(412, 26)
        Me.lblComment.TabIndex = 907
        Me.lblComment.Text = "※献立に含まれない食品は表示されません"
        '
        'frmBasePrintSihi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.uscSchoolCmb)
        Me.Controls.Add(Me.pnlCtrl1)
        Me.Name = "frmBasePrintSihi"
        Me.Prp_VisibleBtnEiy = False
        Me.Prp_VisibleBtnKenshoku = False
        Me.Prp_VisibleBtnShnKen = False
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscSchoolCmb, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscFromToCmb As uscComCmbFromTo
    Protected WithEvents uscDate As uscComDateFromTo
    Private WithEvents uscSchoolCmb As uscComCmb
    Private WithEvents uscEdaChk As uscEdaChk
    Private WithEvents uscRdoShurui As uscRadioGrpEx
    Friend WithEvents lblComment As ComCalLib.lblLabel
    Protected WithEvents pnlCtrl1 As pnlPanel
End Class
