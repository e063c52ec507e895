<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintMasRyo
    Inherits ComCalLib.frmBasePrintOrg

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
        Me.uscRdoYoushiki = New ComCalLib.uscRadioGrpEx()
        Me.lblRyoriKara = New ComCalLib.lblLabel()
        Me.lblChoriShoKara = New ComCalLib.lblLabel()
        Me.lblChoriDaiKara = New ComCalLib.lblLabel()
        Me.uscRyoriTo = New ComCalLib.uscComCmb()
        Me.uscChoriShoTo = New ComCalLib.uscComCmb()
        Me.uscChoriDaiTo = New ComCalLib.uscComCmb()
        Me.uscChoriDaiFrom = New ComCalLib.uscComCmb()
        Me.uscRyoriFrom = New ComCalLib.uscComCmb()
        Me.uscChoriShoFrom = New ComCalLib.uscComCmb()
        Me.uscEiyoSelList = New ComCalLib.uscEiyokaSel()
        Me.SuspendLayout()
        '
        'uscRdoYoushiki
        '
        Me.uscRdoYoushiki.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoYoushiki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoYoushiki.Location = New System.Drawing.Point(20, 31)
        Me.uscRdoYoushiki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoYoushiki.Name = "uscRdoYoushiki"
        Me.uscRdoYoushiki.Prp_BtnSize = New System.Drawing.Size(160, 23)
        Me.uscRdoYoushiki.Prp_BtnTitle1 = "料理一覧"
        Me.uscRdoYoushiki.Prp_BtnTitle2 = "料理詳細"
        Me.uscRdoYoushiki.Prp_BtnTitle3 = "料理レシピ"
        Me.uscRdoYoushiki.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoYoushiki.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoYoushiki.Prp_LblFontSize = 14.0!
        Me.uscRdoYoushiki.Prp_LblTitle = "様  式"
        Me.uscRdoYoushiki.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoYoushiki.Size = New System.Drawing.Size(718, 48)
        Me.uscRdoYoushiki.TabIndex = 1
        '
        'lblRyoriKara
        '
        Me.lblRyoriKara.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRyoriKara.Location = New System.Drawing.Point(455, 209)
        Me.lblRyoriKara.Name = "lblRyoriKara"
        Me.lblRyoriKara.Size = New System.Drawing.Size(24, 16)
        Me.lblRyoriKara.TabIndex = 914
        Me.lblRyoriKara.Text = "～"
        '
        'lblChoriShoKara
        '
        Me.lblChoriShoKara.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblChoriShoKara.Location = New System.Drawing.Point(454, 149)
        Me.lblChoriShoKara.Name = "lblChoriShoKara"
        Me.lblChoriShoKara.Size = New System.Drawing.Size(24, 16)
        Me.lblChoriShoKara.TabIndex = 915
        Me.lblChoriShoKara.Text = "～"
        '
        'lblChoriDaiKara
        '
        Me.lblChoriDaiKara.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblChoriDaiKara.Location = New System.Drawing.Point(454, 92)
        Me.lblChoriDaiKara.Name = "lblChoriDaiKara"
        Me.lblChoriDaiKara.Size = New System.Drawing.Size(24, 16)
        Me.lblChoriDaiKara.TabIndex = 916
        Me.lblChoriDaiKara.Text = "～"
        '
        'uscRyoriTo
        '
        Me.uscRyoriTo.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoriTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoriTo.Location = New System.Drawing.Point(478, 203)
        Me.uscRyoriTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoriTo.Name = "uscRyoriTo"
        Me.uscRyoriTo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.ryouri
        Me.uscRyoriTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRyoriTo.Prp_LblFontSize = 14.0!
        Me.uscRyoriTo.Prp_LblTitle = ""
        Me.uscRyoriTo.Prp_VisibleLabel = False
        Me.uscRyoriTo.Size = New System.Drawing.Size(293, 31)
        Me.uscRyoriTo.TabIndex = 7
        '
        'uscChoriShoTo
        '
        Me.uscChoriShoTo.BackColor = System.Drawing.Color.Transparent
        Me.uscChoriShoTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscChoriShoTo.Location = New System.Drawing.Point(478, 143)
        Me.uscChoriShoTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChoriShoTo.Name = "uscChoriShoTo"
        Me.uscChoriShoTo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_sho2
        Me.uscChoriShoTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscChoriShoTo.Prp_LblFontSize = 14.0!
        Me.uscChoriShoTo.Prp_LblTitle = "調理形態小分類"
        Me.uscChoriShoTo.Prp_VisibleLabel = False
        Me.uscChoriShoTo.Size = New System.Drawing.Size(293, 31)
        Me.uscChoriShoTo.TabIndex = 5
        '
        'uscChoriDaiTo
        '
        Me.uscChoriDaiTo.BackColor = System.Drawing.Color.Transparent
        Me.uscChoriDaiTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscChoriDaiTo.Location = New System.Drawing.Point(478, 87)
        Me.uscChoriDaiTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChoriDaiTo.Name = "uscChoriDaiTo"
        Me.uscChoriDaiTo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_dai2
        Me.uscChoriDaiTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscChoriDaiTo.Prp_LblFontSize = 14.0!
        Me.uscChoriDaiTo.Prp_LblTitle = "調理形態大分類"
        Me.uscChoriDaiTo.Prp_VisibleLabel = False
        Me.uscChoriDaiTo.Size = New System.Drawing.Size(293, 31)
        Me.uscChoriDaiTo.TabIndex = 3
        '
        'uscChoriDaiFrom
        '
        Me.uscChoriDaiFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscChoriDaiFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscChoriDaiFrom.Location = New System.Drawing.Point(20, 87)
        Me.uscChoriDaiFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChoriDaiFrom.Name = "uscChoriDaiFrom"
        Me.uscChoriDaiFrom.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_dai2
        Me.uscChoriDaiFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscChoriDaiFrom.Prp_LblFontSize = 12.0!
        Me.uscChoriDaiFrom.Prp_LblTitle = "調理形態大分類"
        Me.uscChoriDaiFrom.Size = New System.Drawing.Size(433, 31)
        Me.uscChoriDaiFrom.TabIndex = 2
        '
        'uscRyoriFrom
        '
        Me.uscRyoriFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoriFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoriFrom.Location = New System.Drawing.Point(20, 203)
        Me.uscRyoriFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoriFrom.Name = "uscRyoriFrom"
        Me.uscRyoriFrom.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.ryouri
        Me.uscRyoriFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRyoriFrom.Prp_LblFontSize = 14.0!
        Me.uscRyoriFrom.Prp_LblTitle = "料理名"
        Me.uscRyoriFrom.Size = New System.Drawing.Size(433, 31)
        Me.uscRyoriFrom.TabIndex = 6
        '
        'uscChoriShoFrom
        '
        Me.uscChoriShoFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscChoriShoFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscChoriShoFrom.Location = New System.Drawing.Point(20, 143)
        Me.uscChoriShoFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChoriShoFrom.Name = "uscChoriShoFrom"
        Me.uscChoriShoFrom.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_sho2
        Me.uscChoriShoFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscChoriShoFrom.Prp_LblFontSize = 12.0!
        Me.uscChoriShoFrom.Prp_LblTitle = "調理形態小分類"
        Me.uscChoriShoFrom.Size = New System.Drawing.Size(433, 31)
        Me.uscChoriShoFrom.TabIndex = 4
        '
        'uscEiyoSelList
        '
        Me.uscEiyoSelList.BackColor = System.Drawing.Color.Transparent
        Me.uscEiyoSelList.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.uscEiyoSelList.Location = New System.Drawing.Point(779, 40)
        Me.uscEiyoSelList.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEiyoSelList.Name = "uscEiyoSelList"
        Me.uscEiyoSelList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscEiyoSelList.Size = New System.Drawing.Size(225, 361)
        Me.uscEiyoSelList.TabIndex = 801
        '
        'frmBasePrintMasRyo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscEiyoSelList)
        Me.Controls.Add(Me.lblRyoriKara)
        Me.Controls.Add(Me.lblChoriShoKara)
        Me.Controls.Add(Me.lblChoriDaiKara)
        Me.Controls.Add(Me.uscRyoriTo)
        Me.Controls.Add(Me.uscChoriShoTo)
        Me.Controls.Add(Me.uscChoriDaiTo)
        Me.Controls.Add(Me.uscRyoriFrom)
        Me.Controls.Add(Me.uscChoriShoFrom)
        Me.Controls.Add(Me.uscRdoYoushiki)
        Me.Controls.Add(Me.uscChoriDaiFrom)
        Me.Name = "frmBasePrintMasRyo"
        Me.Controls.SetChildIndex(Me.uscChoriDaiFrom, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscRdoYoushiki, 0)
        Me.Controls.SetChildIndex(Me.uscChoriShoFrom, 0)
        Me.Controls.SetChildIndex(Me.uscRyoriFrom, 0)
        Me.Controls.SetChildIndex(Me.uscChoriDaiTo, 0)
        Me.Controls.SetChildIndex(Me.uscChoriShoTo, 0)
        Me.Controls.SetChildIndex(Me.uscRyoriTo, 0)
        Me.Controls.SetChildIndex(Me.lblChoriDaiKara, 0)
        Me.Controls.SetChildIndex(Me.lblChoriShoKara, 0)
        Me.Controls.SetChildIndex(Me.lblRyoriKara, 0)
        Me.Controls.SetChildIndex(Me.uscEiyoSelList, 0)
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents lblRyoriKara As lblLabel
    Protected WithEvents lblChoriShoKara As lblLabel
    Protected WithEvents lblChoriDaiKara As lblLabel
    Protected WithEvents uscRyoriTo As uscComCmb
    Protected WithEvents uscChoriShoTo As uscComCmb
    Protected WithEvents uscChoriDaiTo As uscComCmb
    Protected WithEvents uscChoriDaiFrom As uscComCmb
    Protected WithEvents uscRyoriFrom As uscComCmb
    Protected WithEvents uscChoriShoFrom As uscComCmb
    Friend WithEvents uscEiyoSelList As uscEiyokaSel
    Protected WithEvents uscRdoYoushiki As uscRadioGrpEx

End Class
