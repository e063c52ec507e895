<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintEiyo
    Inherits ComCalLib.frmBasePrintKon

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
        Me.uscRdoShurui = New ComCalLib.uscRadioGrpEx
        Me.uscRdoZanshoku = New ComCalLib.uscRadioGrpEx
        Me.uscShnKsiCmb = New ComCalLib.uscComCmbFromTo
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscRdoShurui
        '
        Me.uscRdoShurui.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoShurui.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoShurui.Location = New System.Drawing.Point(20, 210)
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
        Me.uscRdoShurui.TabIndex = 2
        '
        'uscRdoZanshoku
        '
        Me.uscRdoZanshoku.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoZanshoku.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoZanshoku.Location = New System.Drawing.Point(20, 265)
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
        Me.uscRdoZanshoku.TabIndex = 3
        '
        'uscShnKsiCmb
        '
        Me.uscShnKsiCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscShnKsiCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShnKsiCmb.Location = New System.Drawing.Point(20, 316)
        Me.uscShnKsiCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnKsiCmb.Name = "uscShnKsiCmb"
        Me.uscShnKsiCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.shnkousei
        Me.uscShnKsiCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscShnKsiCmb.Prp_LblFontSize = 14.0!
        Me.uscShnKsiCmb.Prp_LblTitle = "食品構成"
        Me.uscShnKsiCmb.Size = New System.Drawing.Size(648, 31)
        Me.uscShnKsiCmb.TabIndex = 4
        '
        'frmBasePrintEiyo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscShnKsiCmb)
        Me.Controls.Add(Me.uscRdoZanshoku)
        Me.Controls.Add(Me.uscRdoShurui)
        Me.Name = "frmBasePrintEiyo"
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.uscRdoShurui, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscRdoZanshoku, 0)
        Me.Controls.SetChildIndex(Me.uscShnKsiCmb, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscShnKsiCmb As ComCalLib.uscComCmbFromTo
    Protected WithEvents uscRdoShurui As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscRdoZanshoku As ComCalLib.uscRadioGrpEx
End Class
