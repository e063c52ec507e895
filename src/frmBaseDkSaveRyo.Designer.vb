<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkSaveRyo
    Inherits ComCalLib.frmBaseDkSaveOrg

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
        Me.uscChoriShoFrom = New ComCalLib.uscComCmb()
        Me.uscRyoriFrom = New ComCalLib.uscComCmb()
        Me.uscChoriDaiFrom = New ComCalLib.uscComCmb()
        Me.uscChoriDaiTo = New ComCalLib.uscComCmb()
        Me.uscChoriShoTo = New ComCalLib.uscComCmb()
        Me.uscRyoriTo = New ComCalLib.uscComCmb()
        Me.lblChoriDaiKara = New ComCalLib.lblLabel()
        Me.lblChoriShoKara = New ComCalLib.lblLabel()
        Me.lblRyoriKara = New ComCalLib.lblLabel()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.TabIndex = 9
        '
        'uscFolderName
        '
        Me.uscFolderName.TabIndex = 6
        '
        'uscFolderCreateChk
        '
        Me.uscFolderCreateChk.TabIndex = 7
        '
        'uscComment
        '
        Me.uscComment.TabIndex = 10
        '
        'uscSavePlace
        '
        Me.uscSavePlace.TabIndex = 8
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 11
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 12
        '
        'uscChoriShoFrom
        '
        Me.uscChoriShoFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscChoriShoFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChoriShoFrom.Location = New System.Drawing.Point(30, 90)
        Me.uscChoriShoFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChoriShoFrom.Name = "uscChoriShoFrom"
        Me.uscChoriShoFrom.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_sho2
        Me.uscChoriShoFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscChoriShoFrom.Prp_LblFontSize = 10.0!
        Me.uscChoriShoFrom.Prp_LblTitle = "調理形態小分類"
        Me.uscChoriShoFrom.Size = New System.Drawing.Size(390, 28)
        Me.uscChoriShoFrom.TabIndex = 2
        '
        'uscRyoriFrom
        '
        Me.uscRyoriFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoriFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRyoriFrom.Location = New System.Drawing.Point(30, 150)
        Me.uscRyoriFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoriFrom.Name = "uscRyoriFrom"
        Me.uscRyoriFrom.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.ryouri
        Me.uscRyoriFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoriFrom.Prp_LblFontSize = 12.0!
        Me.uscRyoriFrom.Prp_LblTitle = "対象料理"
        Me.uscRyoriFrom.Size = New System.Drawing.Size(390, 28)
        Me.uscRyoriFrom.TabIndex = 4
        '
        'uscChoriDaiFrom
        '
        Me.uscChoriDaiFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscChoriDaiFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChoriDaiFrom.Location = New System.Drawing.Point(30, 30)
        Me.uscChoriDaiFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChoriDaiFrom.Name = "uscChoriDaiFrom"
        Me.uscChoriDaiFrom.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_dai2
        Me.uscChoriDaiFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscChoriDaiFrom.Prp_LblFontSize = 10.0!
        Me.uscChoriDaiFrom.Prp_LblTitle = "調理形態大分類"
        Me.uscChoriDaiFrom.Size = New System.Drawing.Size(390, 28)
        Me.uscChoriDaiFrom.TabIndex = 0
        '
        'uscChoriDaiTo
        '
        Me.uscChoriDaiTo.BackColor = System.Drawing.Color.Transparent
        Me.uscChoriDaiTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChoriDaiTo.Location = New System.Drawing.Point(457, 30)
        Me.uscChoriDaiTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChoriDaiTo.Name = "uscChoriDaiTo"
        Me.uscChoriDaiTo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_dai2
        Me.uscChoriDaiTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscChoriDaiTo.Prp_LblFontSize = 12.0!
        Me.uscChoriDaiTo.Prp_LblTitle = "調理形態大分類"
        Me.uscChoriDaiTo.Prp_VisibleLabel = False
        Me.uscChoriDaiTo.Size = New System.Drawing.Size(264, 28)
        Me.uscChoriDaiTo.TabIndex = 1
        '
        'uscChoriShoTo
        '
        Me.uscChoriShoTo.BackColor = System.Drawing.Color.Transparent
        Me.uscChoriShoTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChoriShoTo.Location = New System.Drawing.Point(457, 90)
        Me.uscChoriShoTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChoriShoTo.Name = "uscChoriShoTo"
        Me.uscChoriShoTo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_sho2
        Me.uscChoriShoTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscChoriShoTo.Prp_LblFontSize = 12.0!
        Me.uscChoriShoTo.Prp_LblTitle = "調理形態小分類"
        Me.uscChoriShoTo.Prp_VisibleLabel = False
        Me.uscChoriShoTo.Size = New System.Drawing.Size(264, 28)
        Me.uscChoriShoTo.TabIndex = 3
        '
        'uscRyoriTo
        '
        Me.uscRyoriTo.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoriTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRyoriTo.Location = New System.Drawing.Point(457, 150)
        Me.uscRyoriTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoriTo.Name = "uscRyoriTo"
        Me.uscRyoriTo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.ryouri
        Me.uscRyoriTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoriTo.Prp_LblFontSize = 12.0!
        Me.uscRyoriTo.Prp_LblTitle = ""
        Me.uscRyoriTo.Prp_VisibleLabel = False
        Me.uscRyoriTo.Size = New System.Drawing.Size(264, 28)
        Me.uscRyoriTo.TabIndex = 5
        '
        'lblChoriDaiKara
        '
        Me.lblChoriDaiKara.Location = New System.Drawing.Point(428, 37)
        Me.lblChoriDaiKara.Name = "lblChoriDaiKara"
        Me.lblChoriDaiKara.Size = New System.Drawing.Size(24, 16)
        Me.lblChoriDaiKara.TabIndex = 110
        Me.lblChoriDaiKara.Text = "～"
        '
        'lblChoriShoKara
        '
        Me.lblChoriShoKara.Location = New System.Drawing.Point(428, 97)
        Me.lblChoriShoKara.Name = "lblChoriShoKara"
        Me.lblChoriShoKara.Size = New System.Drawing.Size(24, 16)
        Me.lblChoriShoKara.TabIndex = 110
        Me.lblChoriShoKara.Text = "～"
        '
        'lblRyoriKara
        '
        Me.lblRyoriKara.Location = New System.Drawing.Point(428, 157)
        Me.lblRyoriKara.Name = "lblRyoriKara"
        Me.lblRyoriKara.Size = New System.Drawing.Size(24, 16)
        Me.lblRyoriKara.TabIndex = 110
        Me.lblRyoriKara.Text = "～"
        '
        'frmBaseDkSaveRyo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblRyoriKara)
        Me.Controls.Add(Me.lblChoriShoKara)
        Me.Controls.Add(Me.lblChoriDaiKara)
        Me.Controls.Add(Me.uscRyoriTo)
        Me.Controls.Add(Me.uscChoriShoTo)
        Me.Controls.Add(Me.uscChoriDaiTo)
        Me.Controls.Add(Me.uscChoriDaiFrom)
        Me.Controls.Add(Me.uscRyoriFrom)
        Me.Controls.Add(Me.uscChoriShoFrom)
        Me.Name = "frmBaseDkSaveRyo"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.uscSavePlace, 0)
        Me.Controls.SetChildIndex(Me.uscFolderName, 0)
        Me.Controls.SetChildIndex(Me.uscFolderCreateChk, 0)
        Me.Controls.SetChildIndex(Me.btnSave, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscChoriShoFrom, 0)
        Me.Controls.SetChildIndex(Me.uscRyoriFrom, 0)
        Me.Controls.SetChildIndex(Me.uscChoriDaiFrom, 0)
        Me.Controls.SetChildIndex(Me.uscChoriDaiTo, 0)
        Me.Controls.SetChildIndex(Me.uscChoriShoTo, 0)
        Me.Controls.SetChildIndex(Me.uscRyoriTo, 0)
        Me.Controls.SetChildIndex(Me.lblChoriDaiKara, 0)
        Me.Controls.SetChildIndex(Me.lblChoriShoKara, 0)
        Me.Controls.SetChildIndex(Me.lblRyoriKara, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscChoriShoFrom As ComCalLib.uscComCmb
    Protected WithEvents uscRyoriFrom As ComCalLib.uscComCmb
    Protected WithEvents uscChoriShoTo As ComCalLib.uscComCmb
    Protected WithEvents uscRyoriTo As ComCalLib.uscComCmb
    Protected WithEvents lblChoriDaiKara As ComCalLib.lblLabel
    Protected WithEvents lblChoriShoKara As ComCalLib.lblLabel
    Protected WithEvents lblRyoriKara As ComCalLib.lblLabel
    Friend WithEvents uscChoriDaiFrom As ComCalLib.uscComCmb
    Friend WithEvents uscChoriDaiTo As ComCalLib.uscComCmb
End Class
