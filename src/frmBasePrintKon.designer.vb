<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintKon
    Inherits ComCalLib.frmBasePrintItem

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナに必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナに必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlCtrl1 = New ComCalLib.pnlPanel
        Me.uscDate = New ComCalLib.uscComDateFromTo
        Me.uscEdaCmb = New ComCalLib.uscComCmb
        Me.uscSchoolCmb = New ComCalLib.uscComCmb
        Me.uscSchoolCmbFromTo = New ComCalLib.uscComCmbFromTo
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCtrl1
        '
        Me.pnlCtrl1.BackColor = System.Drawing.Color.Transparent
        Me.pnlCtrl1.Controls.Add(Me.uscDate)
        Me.pnlCtrl1.Controls.Add(Me.uscEdaCmb)
        Me.pnlCtrl1.Controls.Add(Me.uscSchoolCmb)
        Me.pnlCtrl1.Controls.Add(Me.uscSchoolCmbFromTo)
        Me.pnlCtrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlCtrl1.Location = New System.Drawing.Point(10, 10)
        Me.pnlCtrl1.Name = "pnlCtrl1"
        Me.pnlCtrl1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.pnlCtrl1.Size = New System.Drawing.Size(740, 187)
        Me.pnlCtrl1.TabIndex = 1
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(10, 118)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_DateRange = ComCalLib.clsEnum.e_date_range.none
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.uscDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_InitDate = ComCalLib.clsEnum.e_init_date.next_m
        Me.uscDate.Prp_LblFontSize = 14.0!
        Me.uscDate.Prp_LblTitle = "日　付"
        Me.uscDate.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_VisibleTo = True
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDate.Size = New System.Drawing.Size(726, 65)
        Me.uscDate.TabIndex = 21
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscEdaCmb.Location = New System.Drawing.Point(10, 65)
        Me.uscEdaCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaCmb.Name = "uscEdaCmb"
        Me.uscEdaCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscEdaCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscEdaCmb.Prp_LblFontSize = 14.0!
        Me.uscEdaCmb.Prp_LblTitle = "枝　番"
        Me.uscEdaCmb.Size = New System.Drawing.Size(330, 31)
        Me.uscEdaCmb.TabIndex = 11
        '
        'uscSchoolCmb
        '
        Me.uscSchoolCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSchoolCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSchoolCmb.Location = New System.Drawing.Point(10, 10)
        Me.uscSchoolCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSchoolCmb.Name = "uscSchoolCmb"
        Me.uscSchoolCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSchoolCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscSchoolCmb.Prp_LblFontSize = 14.0!
        Me.uscSchoolCmb.Prp_LblTitle = "学　校"
        Me.uscSchoolCmb.Size = New System.Drawing.Size(710, 31)
        Me.uscSchoolCmb.TabIndex = 1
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
        'frmBasePrintKon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.pnlCtrl1)
        Me.Name = "frmBasePrintKon"
        Me.Prp_VisibleBtnKenshoku = False
        Me.Prp_VisibleBtnShnKen = False
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscEdaCmb As uscComCmb
    Protected WithEvents uscSchoolCmb As uscComCmb
    Protected WithEvents uscSchoolCmbFromTo As uscComCmbFromTo
    Protected Friend WithEvents uscDate As uscComDateFromTo
    Protected WithEvents pnlCtrl1 As pnlPanel
End Class
