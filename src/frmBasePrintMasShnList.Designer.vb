<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintMasShnList
    Inherits ComCalLib.frmBasePrintOrg

    'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.UscRadioGrpEx = New ComCalLib.uscRadioGrpEx
        Me.uscEiyoSelList = New ComCalLib.uscEiyokaSel
        Me.uscShnCode = New ComCalLib.uscShnCodeFromTo
        Me.SuspendLayout()
        '
        'UscRadioGrpEx
        '
        Me.UscRadioGrpEx.BackColor = System.Drawing.Color.Transparent
        Me.UscRadioGrpEx.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UscRadioGrpEx.Location = New System.Drawing.Point(20, 40)
        Me.UscRadioGrpEx.Margin = New System.Windows.Forms.Padding(4)
        Me.UscRadioGrpEx.Name = "UscRadioGrpEx"
        Me.UscRadioGrpEx.Prp_BtnSize = New System.Drawing.Size(400, 23)
        Me.UscRadioGrpEx.Prp_BtnTitle1 = "様式１(食品名等)"
        Me.UscRadioGrpEx.Prp_BtnTitle2 = "様式２(単価等)"
        Me.UscRadioGrpEx.Prp_BtnTitle3 = "様式３(分類設定)"
        Me.UscRadioGrpEx.Prp_BtnTitle4 = "様式４(アレルギー食品設定）"
        Me.UscRadioGrpEx.Prp_BtnTitle5 = "様式５(栄養価)"
        Me.UscRadioGrpEx.Prp_BtnTitle6 = "様式６(複合食品一覧)"
        Me.UscRadioGrpEx.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.UscRadioGrpEx.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.UscRadioGrpEx.Prp_LblFontSize = 14.0!
        Me.UscRadioGrpEx.Prp_LblTitle = "様  式"
        Me.UscRadioGrpEx.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.UscRadioGrpEx.Size = New System.Drawing.Size(603, 180)
        Me.UscRadioGrpEx.TabIndex = 1
        '
        'uscEiyoSelList
        '
        Me.uscEiyoSelList.BackColor = System.Drawing.Color.Transparent
        Me.uscEiyoSelList.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.uscEiyoSelList.Location = New System.Drawing.Point(764, 40)
        Me.uscEiyoSelList.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEiyoSelList.Name = "uscEiyoSelList"
        Me.uscEiyoSelList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscEiyoSelList.Size = New System.Drawing.Size(225, 361)
        Me.uscEiyoSelList.TabIndex = 4
        '
        'uscShnCode
        '
        Me.uscShnCode.BackColor = System.Drawing.Color.Transparent
        Me.uscShnCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShnCode.Location = New System.Drawing.Point(20, 234)
        Me.uscShnCode.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnCode.Name = "uscShnCode"
        Me.uscShnCode.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscShnCode.Prp_LblFontSize = 14.0!
        Me.uscShnCode.Prp_LblTitle = "食品コード"
        Me.uscShnCode.Prp_ToGunValue = 99
        Me.uscShnCode.Size = New System.Drawing.Size(603, 73)
        Me.uscShnCode.TabIndex = 2
        '
        'frmBasePrintMasShnList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.UscRadioGrpEx)
        Me.Controls.Add(Me.uscShnCode)
        Me.Controls.Add(Me.uscEiyoSelList)
        Me.Name = "frmBasePrintMasShnList"
        Me.Prp_VisibleBtnExcel = False
        Me.Controls.SetChildIndex(Me.uscEiyoSelList, 0)
        Me.Controls.SetChildIndex(Me.uscShnCode, 0)
        Me.Controls.SetChildIndex(Me.UscRadioGrpEx, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UscRadioGrpEx As ComCalLib.uscRadioGrpEx
    Friend WithEvents uscEiyoSelList As ComCalLib.uscEiyokaSel
    Friend WithEvents uscShnCode As ComCalLib.uscShnCodeFromTo

End Class
