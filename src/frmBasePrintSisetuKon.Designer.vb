<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintSisetuKon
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
        Me.pnlCtrl1 = New ComCalLib.pnlPanel
        Me.uscDate = New ComCalLib.uscComDateFromTo
        Me.uscSelectCmb = New ComCalLib.uscComCmb
        Me.uscSisetuCmb = New ComCalLib.uscComCmb
        Me.uscSchoolCmbFromTo = New ComCalLib.uscComCmbFromTo
        Me.uscShokusyuCmb = New ComCalLib.uscComCmb
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCtrl1
        '
        Me.pnlCtrl1.BackColor = System.Drawing.Color.Transparent
        Me.pnlCtrl1.Controls.Add(Me.uscShokusyuCmb)
        Me.pnlCtrl1.Controls.Add(Me.uscDate)
        Me.pnlCtrl1.Controls.Add(Me.uscSelectCmb)
        Me.pnlCtrl1.Controls.Add(Me.uscSisetuCmb)
        Me.pnlCtrl1.Controls.Add(Me.uscSchoolCmbFromTo)
        Me.pnlCtrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlCtrl1.Location = New System.Drawing.Point(10, 10)
        Me.pnlCtrl1.Name = "pnlCtrl1"
        Me.pnlCtrl1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.pnlCtrl1.Size = New System.Drawing.Size(740, 261)
        Me.pnlCtrl1.TabIndex = 1
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(10, 157)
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
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDate.Size = New System.Drawing.Size(726, 65)
        Me.uscDate.TabIndex = 21
        '
        'uscSelectCmb
        '
        Me.uscSelectCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSelectCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSelectCmb.Location = New System.Drawing.Point(10, 108)
        Me.uscSelectCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSelectCmb.Name = "uscSelectCmb"
        Me.uscSelectCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscSelectCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscSelectCmb.Prp_LblFontSize = 14.0!
        Me.uscSelectCmb.Prp_LblTitle = "選択ﾒﾆｭｰ"
        Me.uscSelectCmb.Size = New System.Drawing.Size(330, 31)
        Me.uscSelectCmb.TabIndex = 11
        '
        'uscSisetuCmb
        '
        Me.uscSisetuCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuCmb.Location = New System.Drawing.Point(10, 10)
        Me.uscSisetuCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuCmb.Name = "uscSisetuCmb"
        Me.uscSisetuCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSisetuCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscSisetuCmb.Prp_LblFontSize = 14.0!
        Me.uscSisetuCmb.Prp_LblTitle = "施　設"
        Me.uscSisetuCmb.Size = New System.Drawing.Size(710, 31)
        Me.uscSisetuCmb.TabIndex = 1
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
        'uscShokusyuCmb
        '
        Me.uscShokusyuCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscShokusyuCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShokusyuCmb.Location = New System.Drawing.Point(10, 60)
        Me.uscShokusyuCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShokusyuCmb.Name = "uscShokusyuCmb"
        Me.uscShokusyuCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscShokusyuCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscShokusyuCmb.Prp_LblFontSize = 14.0!
        Me.uscShokusyuCmb.Prp_LblTitle = "食　種"
        Me.uscShokusyuCmb.Size = New System.Drawing.Size(330, 31)
        Me.uscShokusyuCmb.TabIndex = 22
        '
        'frmBasePrintSisetuKon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.pnlCtrl1)
        Me.Name = "frmBasePrintSisetuKon"
        Me.Prp_VisibleBtnKenshoku = False
        Me.Prp_VisibleBtnShnKen = False
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscSelectCmb As uscComCmb
    Protected WithEvents uscSisetuCmb As uscComCmb
    Protected WithEvents uscSchoolCmbFromTo As uscComCmbFromTo
    Protected Friend WithEvents uscDate As uscComDateFromTo
    Protected WithEvents pnlCtrl1 As pnlPanel
    Protected WithEvents uscShokusyuCmb As uscComCmb
End Class
