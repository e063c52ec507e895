<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHPrintBaseItem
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
        Me.pnlCtrl1 = New pnlPanel()
        Me.uscDate = New uscComDateFromToSet()
        Me.uscCmbShisetsu = New uscComCmb()
        Me.uscSchoolCmbFromTo = New uscComCmbFromTo()
        Me.uscCmbShokushu = New uscComCmb()
        Me.uscCmbSel = New uscComCmb()
        Me.uscCmbTime = New uscComCmb()
        Me.uscRdoTime = New uscRadioGrpEx()
        Me.uscChkTime = New uscCheckGrpEx()
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExcelOut
        '
        Me.btnExcelOut.Prp_ButtonSize = clsEnum.e_btn_size.nomal
        '
        'btnPreview
        '
        Me.btnPreview.Prp_ButtonSize = clsEnum.e_btn_size.nomal
        '
        'btnPrint
        '
        Me.btnPrint.Prp_ButtonSize = clsEnum.e_btn_size.nomal
        '
        'btnCsvOut
        '
        Me.btnCsvOut.Prp_ButtonSize = clsEnum.e_btn_size.nomal
        '
        'btnEnd
        '
        Me.btnEnd.Prp_ButtonSize = clsEnum.e_btn_size.nomal
        '
        'pnlCtrl1
        '
        Me.pnlCtrl1.BackColor = System.Drawing.Color.Transparent
        Me.pnlCtrl1.Controls.Add(Me.uscDate)
        Me.pnlCtrl1.Controls.Add(Me.uscCmbShisetsu)
        Me.pnlCtrl1.Controls.Add(Me.uscSchoolCmbFromTo)
        Me.pnlCtrl1.Controls.Add(Me.uscCmbShokushu)
        Me.pnlCtrl1.Controls.Add(Me.uscCmbSel)
        Me.pnlCtrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlCtrl1.Location = New System.Drawing.Point(10, 10)
        Me.pnlCtrl1.Name = "pnlCtrl1"
        Me.pnlCtrl1.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.pnlCtrl1.Size = New System.Drawing.Size(740, 187)
        Me.pnlCtrl1.TabIndex = 20
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(10, 120)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_InitDate = clsEnum.e_init_date.today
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
        Me.uscCmbShisetsu.Prp_CmbKind = clsEnum.e_cmb_kind.sisetu_nm
        Me.uscCmbShisetsu.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.uscCmbShisetsu.Prp_LblFontSize = 14.0!
        Me.uscCmbShisetsu.Prp_LblTitle = "施　設"
        Me.uscCmbShisetsu.Size = New System.Drawing.Size(710, 31)
        Me.uscCmbShisetsu.TabIndex = 1
        '
        'uscSchoolCmbFromTo
        '
        Me.uscSchoolCmbFromTo.BackColor = System.Drawing.Color.Transparent
        Me.uscSchoolCmbFromTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSchoolCmbFromTo.Location = New System.Drawing.Point(10, 10)
        Me.uscSchoolCmbFromTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSchoolCmbFromTo.Name = "uscSchoolCmbFromTo"
        Me.uscSchoolCmbFromTo.Prp_CmbKind = clsEnum.e_cmb_kind.sisetu_rnm
        Me.uscSchoolCmbFromTo.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.uscSchoolCmbFromTo.Prp_LblFontSize = 14.0!
        Me.uscSchoolCmbFromTo.Prp_LblTitle = "学　校"
        Me.uscSchoolCmbFromTo.Size = New System.Drawing.Size(678, 30)
        Me.uscSchoolCmbFromTo.TabIndex = 1
        Me.uscSchoolCmbFromTo.Visible = False
        '
        'uscCmbShokushu
        '
        Me.uscCmbShokushu.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbShokushu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbShokushu.Location = New System.Drawing.Point(10, 65)
        Me.uscCmbShokushu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbShokushu.Name = "uscCmbShokushu"
        Me.uscCmbShokushu.Prp_CmbKind = clsEnum.e_cmb_kind.shokusyu
        Me.uscCmbShokushu.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.uscCmbShokushu.Prp_LblFontSize = 14.0!
        Me.uscCmbShokushu.Prp_LblTitle = "食　種"
        Me.uscCmbShokushu.Size = New System.Drawing.Size(410, 30)
        Me.uscCmbShokushu.TabIndex = 2
        '
        'uscCmbSel
        '
        Me.uscCmbSel.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbSel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbSel.Location = New System.Drawing.Point(435, 65)
        Me.uscCmbSel.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbSel.Name = "uscCmbSel"
        Me.uscCmbSel.Prp_CmbKind = clsEnum.e_cmb_kind.eda
        Me.uscCmbSel.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.uscCmbSel.Prp_LblFontSize = 14.0!
        Me.uscCmbSel.Prp_LblTitle = "選択ﾒﾆｭｰ"
        Me.uscCmbSel.Size = New System.Drawing.Size(285, 30)
        Me.uscCmbSel.TabIndex = 3
        '
        'uscCmbTime
        '
        Me.uscCmbTime.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbTime.Location = New System.Drawing.Point(20, 200)
        Me.uscCmbTime.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbTime.Name = "uscCmbTime"
        Me.uscCmbTime.Prp_CmbKind = clsEnum.e_cmb_kind.time_kbn
        Me.uscCmbTime.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.uscCmbTime.Prp_LblFontSize = 14.0!
        Me.uscCmbTime.Prp_LblTitle = "時　間"
        Me.uscCmbTime.Size = New System.Drawing.Size(316, 30)
        Me.uscCmbTime.TabIndex = 100
        '
        'uscRdoTime
        '
        Me.uscRdoTime.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoTime.Location = New System.Drawing.Point(20, 200)
        Me.uscRdoTime.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoTime.Name = "uscRdoTime"
        Me.uscRdoTime.Prp_BtnSize = New System.Drawing.Size(140, 23)
        Me.uscRdoTime.Prp_BtnTitle1 = "全て"
        Me.uscRdoTime.Prp_BtnTitle2 = "朝昼夕のみ"
        Me.uscRdoTime.Prp_BtnTitle3 = ""
        Me.uscRdoTime.Prp_FlpFontSize = clsEnum.e_font_size.fontsize_14
        Me.uscRdoTime.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.uscRdoTime.Prp_LblFontSize = 14.0!
        Me.uscRdoTime.Prp_LblTitle = "時　間"
        Me.uscRdoTime.Prp_PaddingLeft = 16
        Me.uscRdoTime.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoTime.Size = New System.Drawing.Size(466, 28)
        Me.uscRdoTime.TabIndex = 100
        '
        'uscChkTime
        '
        Me.uscChkTime.BackColor = System.Drawing.Color.Transparent
        Me.uscChkTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkTime.Location = New System.Drawing.Point(20, 200)
        Me.uscChkTime.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkTime.Name = "uscChkTime"
        Me.uscChkTime.Prp_BtnSize = New System.Drawing.Size(120, 23)
        Me.uscChkTime.Prp_BtnTitle13 = Nothing
        Me.uscChkTime.Prp_BtnTitle14 = Nothing
        Me.uscChkTime.Prp_BtnTitle15 = Nothing
        Me.uscChkTime.Prp_ChkKind = clsEnum.e_chk_kind.time_kbn_3
        Me.uscChkTime.Prp_FlpFontSize = clsEnum.e_font_size.fontsize_14
        Me.uscChkTime.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.uscChkTime.Prp_LblFontSize = 14.0!
        Me.uscChkTime.Prp_LblTitle = "時　間"
        Me.uscChkTime.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscChkTime.Size = New System.Drawing.Size(550, 28)
        Me.uscChkTime.TabIndex = 100
        '
        'frmHPrintBaseItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscRdoTime)
        Me.Controls.Add(Me.uscCmbTime)
        Me.Controls.Add(Me.pnlCtrl1)
        Me.Controls.Add(Me.uscChkTime)
        Me.Name = "frmHPrintBaseItem"
        Me.Prp_VisibleBtnKenshoku = False
        Me.Prp_VisibleBtnShnKen = False
        Me.Prp_VisibleBtnTitle = True
        Me.Prp_VisibleChkDatePrint = True
        Me.Controls.SetChildIndex(Me.btnCsvOut, 0)
        Me.Controls.SetChildIndex(Me.btnExcelOut, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.uscChkTime, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.uscCmbTime, 0)
        Me.Controls.SetChildIndex(Me.uscRdoTime, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected WithEvents pnlCtrl1 As pnlPanel
    Protected WithEvents uscCmbSel As uscComCmb
    Protected WithEvents uscCmbShokushu As uscComCmb
    Protected WithEvents uscCmbShisetsu As uscComCmb
    Protected WithEvents uscSchoolCmbFromTo As uscComCmbFromTo
    Protected WithEvents uscDate As uscComDateFromToSet
    Protected WithEvents uscCmbTime As uscComCmb
    Protected WithEvents uscRdoTime As uscRadioGrpEx
    Protected WithEvents uscChkTime As uscCheckGrpEx

End Class
