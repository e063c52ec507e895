<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintHacchu
    Inherits frmBasePrintItem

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
        Me.pnlCtrl1 = New ComCalLib.pnlPanel()
        Me.uscDate = New ComCalLib.uscComDateFromTo()
        Me.uscEdaChk = New ComCalLib.uscEdaChk()
        Me.uscGyoshaCmbFromTo = New ComCalLib.uscComCmbFromTo()
        Me.UscChkShukei = New ComCalLib.uscComChk()
        Me.UscSisetuChk = New ComCalLib.uscSisetuChk()
        Me.UscChkMarume = New ComCalLib.uscComChk()
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCtrl1
        '
        Me.pnlCtrl1.Controls.Add(Me.uscDate)
        Me.pnlCtrl1.Controls.Add(Me.uscEdaChk)
        Me.pnlCtrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlCtrl1.Location = New System.Drawing.Point(14, 160)
        Me.pnlCtrl1.Name = "pnlCtrl1"
        Me.pnlCtrl1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.pnlCtrl1.Size = New System.Drawing.Size(1000, 149)
        Me.pnlCtrl1.TabIndex = 2
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(8, 79)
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
        'uscEdaChk
        '
        Me.uscEdaChk.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaChk.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.uscEdaChk.Location = New System.Drawing.Point(8, 0)
        Me.uscEdaChk.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.uscEdaChk.Name = "uscEdaChk"
        Me.uscEdaChk.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscEdaChk.Prp_LblFontSize = 14.0!
        Me.uscEdaChk.Prp_LblTitle = "枝  番"
        Me.uscEdaChk.Size = New System.Drawing.Size(985, 53)
        Me.uscEdaChk.TabIndex = 1
        '
        'uscGyoshaCmbFromTo
        '
        Me.uscGyoshaCmbFromTo.BackColor = System.Drawing.Color.Transparent
        Me.uscGyoshaCmbFromTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscGyoshaCmbFromTo.Location = New System.Drawing.Point(22, 363)
        Me.uscGyoshaCmbFromTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGyoshaCmbFromTo.Name = "uscGyoshaCmbFromTo"
        Me.uscGyoshaCmbFromTo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.gyousha
        Me.uscGyoshaCmbFromTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscGyoshaCmbFromTo.Prp_LblFontSize = 14.0!
        Me.uscGyoshaCmbFromTo.Prp_LblTitle = "業　者"
        Me.uscGyoshaCmbFromTo.Size = New System.Drawing.Size(724, 31)
        Me.uscGyoshaCmbFromTo.TabIndex = 4
        '
        'UscChkShukei
        '
        Me.UscChkShukei.BackColor = System.Drawing.Color.Transparent
        Me.UscChkShukei.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UscChkShukei.Location = New System.Drawing.Point(22, 422)
        Me.UscChkShukei.Margin = New System.Windows.Forms.Padding(4)
        Me.UscChkShukei.Name = "UscChkShukei"
        Me.UscChkShukei.Prp_ChkTitle = "集計する"
        Me.UscChkShukei.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.UscChkShukei.Prp_LblFontSize = 14.0!
        Me.UscChkShukei.Prp_LblTitle = "発注集計"
        Me.UscChkShukei.Size = New System.Drawing.Size(341, 28)
        Me.UscChkShukei.TabIndex = 5
        '
        'UscSisetuChk
        '
        Me.UscSisetuChk.BackColor = System.Drawing.Color.Transparent
        Me.UscSisetuChk.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.UscSisetuChk.Location = New System.Drawing.Point(22, 14)
        Me.UscSisetuChk.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.UscSisetuChk.Name = "UscSisetuChk"
        Me.UscSisetuChk.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.UscSisetuChk.Prp_LblFontSize = 14.0!
        Me.UscSisetuChk.Prp_LblTitle = "学  校"
        Me.UscSisetuChk.Size = New System.Drawing.Size(738, 133)
        Me.UscSisetuChk.TabIndex = 1
        '
        'UscChkMarume
        '
        Me.UscChkMarume.BackColor = System.Drawing.Color.Transparent
        Me.UscChkMarume.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UscChkMarume.Location = New System.Drawing.Point(22, 473)
        Me.UscChkMarume.Margin = New System.Windows.Forms.Padding(4)
        Me.UscChkMarume.Name = "UscChkMarume"
        Me.UscChkMarume.Prp_ChkTitle = "合計発注量をまるめる"
        Me.UscChkMarume.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.UscChkMarume.Prp_LblFontSize = 14.0!
        Me.UscChkMarume.Prp_LblTitle = "発注まるめ"
        Me.UscChkMarume.Size = New System.Drawing.Size(410, 28)
        Me.UscChkMarume.TabIndex = 6
        '
        'frmBasePrintHacchu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.UscChkMarume)
        Me.Controls.Add(Me.UscSisetuChk)
        Me.Controls.Add(Me.UscChkShukei)
        Me.Controls.Add(Me.pnlCtrl1)
        Me.Controls.Add(Me.uscGyoshaCmbFromTo)
        Me.Name = "frmBasePrintHacchu"
        Me.Prp_VisibleBtnEiy = False
        Me.Prp_VisibleBtnKenshoku = False
        Me.Prp_VisibleBtnShnKen = False
        Me.Controls.SetChildIndex(Me.uscGyoshaCmbFromTo, 0)
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.UscChkShukei, 0)
        Me.Controls.SetChildIndex(Me.UscSisetuChk, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.UscChkMarume, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscGyoshaCmbFromTo As ComCalLib.uscComCmbFromTo
    Protected WithEvents uscDate As ComCalLib.uscComDateFromTo
    Protected WithEvents UscChkShukei As ComCalLib.uscComChk
    Protected WithEvents uscEdaChk As ComCalLib.uscEdaChk
    Protected WithEvents pnlCtrl1 As ComCalLib.pnlPanel
    Protected WithEvents UscSisetuChk As ComCalLib.uscSisetuChk
    Protected WithEvents UscChkMarume As ComCalLib.uscComChk
End Class
