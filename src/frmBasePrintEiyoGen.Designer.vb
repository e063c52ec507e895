<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintEiyoGen
    Inherits frmBasePrintKon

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
        Me.uscRdoShurui = New ComCalLib.uscRadioGrpEx()
        Me.uscRdoZanshoku = New ComCalLib.uscRadioGrpEx()
        Me.uscShnKsiCmb = New ComCalLib.uscComCmbFromTo()
        Me.uscSisetuKbn = New ComCalLib.uscComCmb()
        Me.uscKanzan = New ComCalLib.uscComNum()
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.Location = New System.Drawing.Point(10, 120)
        Me.uscEdaCmb.TabIndex = 4
        '
        'uscDate
        '
        Me.uscDate.Location = New System.Drawing.Point(10, 175)
        Me.uscDate.Prp_DateRange = ComCalLib.clsEnum.e_date_range.none
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.uscDate.Prp_ListMode = ComCalLib.clsEnum.e_list_mode.none
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDate.TabIndex = 5
        '
        'pnlCtrl1
        '
        Me.pnlCtrl1.Controls.Add(Me.uscSisetuKbn)
        Me.pnlCtrl1.Controls.Add(Me.uscKanzan)
        Me.pnlCtrl1.Location = New System.Drawing.Point(10, 80)
        Me.pnlCtrl1.Size = New System.Drawing.Size(740, 245)
        Me.pnlCtrl1.TabIndex = 2
        Me.pnlCtrl1.Controls.SetChildIndex(Me.uscKanzan, 0)
        Me.pnlCtrl1.Controls.SetChildIndex(Me.uscSisetuKbn, 0)
        Me.pnlCtrl1.Controls.SetChildIndex(Me.uscDate, 0)
        Me.pnlCtrl1.Controls.SetChildIndex(Me.uscSchoolCmbFromTo, 0)
        Me.pnlCtrl1.Controls.SetChildIndex(Me.uscSchoolCmb, 0)
        Me.pnlCtrl1.Controls.SetChildIndex(Me.uscEdaCmb, 0)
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
        'uscRdoShurui
        '
        Me.uscRdoShurui.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoShurui.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoShurui.Location = New System.Drawing.Point(20, 20)
        Me.uscRdoShurui.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoShurui.Name = "uscRdoShurui"
        Me.uscRdoShurui.Prp_BtnSize = New System.Drawing.Size(200, 23)
        Me.uscRdoShurui.Prp_BtnTitle1 = "予定献立"
        Me.uscRdoShurui.Prp_BtnTitle2 = "実績献立"
        Me.uscRdoShurui.Prp_BtnTitle3 = "原案献立(No)"
        Me.uscRdoShurui.Prp_BtnTitle4 = "原案献立(展開日)"
        Me.uscRdoShurui.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoShurui.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoShurui.Prp_LblFontSize = 14.0!
        Me.uscRdoShurui.Prp_LblTitle = "種  別"
        Me.uscRdoShurui.Prp_PaddingLeft = 16
        Me.uscRdoShurui.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoShurui.Size = New System.Drawing.Size(726, 70)
        Me.uscRdoShurui.TabIndex = 1
        '
        'uscRdoZanshoku
        '
        Me.uscRdoZanshoku.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoZanshoku.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoZanshoku.Location = New System.Drawing.Point(20, 330)
        Me.uscRdoZanshoku.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoZanshoku.Name = "uscRdoZanshoku"
        Me.uscRdoZanshoku.Prp_BtnSize = New System.Drawing.Size(140, 23)
        Me.uscRdoZanshoku.Prp_BtnTitle1 = "加味する"
        Me.uscRdoZanshoku.Prp_BtnTitle2 = "加味しない"
        Me.uscRdoZanshoku.Prp_BtnTitle3 = ""
        Me.uscRdoZanshoku.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoZanshoku.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoZanshoku.Prp_LblFontSize = 14.0!
        Me.uscRdoZanshoku.Prp_LblTitle = "残食量"
        Me.uscRdoZanshoku.Prp_PaddingLeft = 16
        Me.uscRdoZanshoku.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoZanshoku.Size = New System.Drawing.Size(466, 28)
        Me.uscRdoZanshoku.TabIndex = 6
        '
        'uscShnKsiCmb
        '
        Me.uscShnKsiCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscShnKsiCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShnKsiCmb.Location = New System.Drawing.Point(20, 380)
        Me.uscShnKsiCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnKsiCmb.Name = "uscShnKsiCmb"
        Me.uscShnKsiCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.shnkousei
        Me.uscShnKsiCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscShnKsiCmb.Prp_LblFontSize = 14.0!
        Me.uscShnKsiCmb.Prp_LblTitle = "食品構成"
        Me.uscShnKsiCmb.Size = New System.Drawing.Size(648, 31)
        Me.uscShnKsiCmb.TabIndex = 7
        '
        'uscSisetuKbn
        '
        Me.uscSisetuKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuKbn.Location = New System.Drawing.Point(10, 65)
        Me.uscSisetuKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuKbn.Name = "uscSisetuKbn"
        Me.uscSisetuKbn.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_kbn
        Me.uscSisetuKbn.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscSisetuKbn.Prp_LblFontSize = 14.0!
        Me.uscSisetuKbn.Prp_LblTitle = "学校区分"
        Me.uscSisetuKbn.Size = New System.Drawing.Size(246, 30)
        Me.uscSisetuKbn.TabIndex = 2
        '
        'uscKanzan
        '
        Me.uscKanzan.BackColor = System.Drawing.Color.Transparent
        Me.uscKanzan.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.uscKanzan.Location = New System.Drawing.Point(360, 65)
        Me.uscKanzan.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.uscKanzan.Name = "uscKanzan"
        Me.uscKanzan.Prp_DecimalPlaces = 2
        Me.uscKanzan.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscKanzan.Prp_Increment = 0.01!
        Me.uscKanzan.Prp_LblFontSize = 14.0!
        Me.uscKanzan.Prp_LblTitle = "換算率"
        Me.uscKanzan.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 131072})
        Me.uscKanzan.Prp_MinValue = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.uscKanzan.Prp_Text = "1.00"
        Me.uscKanzan.Prp_Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscKanzan.Prp_VisibleSpin = True
        Me.uscKanzan.Size = New System.Drawing.Size(231, 31)
        Me.uscKanzan.TabIndex = 3
        '
        'frmBasePrintEiyoGen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscShnKsiCmb)
        Me.Controls.Add(Me.uscRdoShurui)
        Me.Controls.Add(Me.uscRdoZanshoku)
        Me.Name = "frmBasePrintEiyoGen"
        Me.Controls.SetChildIndex(Me.uscRdoZanshoku, 0)
        Me.Controls.SetChildIndex(Me.uscRdoShurui, 0)
        Me.Controls.SetChildIndex(Me.uscShnKsiCmb, 0)
        Me.Controls.SetChildIndex(Me.btnCsvOut, 0)
        Me.Controls.SetChildIndex(Me.btnExcelOut, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.chkPrintDate, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents uscShnKsiCmb As ComCalLib.uscComCmbFromTo
    Protected WithEvents uscRdoShurui As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscRdoZanshoku As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscSisetuKbn As ComCalLib.uscComCmb
    Protected WithEvents uscKanzan As ComCalLib.uscComNum
End Class
