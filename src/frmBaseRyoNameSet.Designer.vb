<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseRyoNameSet
    Inherits frmBaseOrgSub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uscChouriDai = New ComCalLib.uscComCmb()
        Me.uscChouriSho = New ComCalLib.uscComCmb()
        Me.uscChkMstUpd = New ComCalLib.uscComChk()
        Me.uscRyoName = New ComCalLib.uscComText()
        Me.uscRyoKana = New ComCalLib.uscComText()
        Me.SuspendLayout()
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(199, 160)
        Me.btnExecute.TabIndex = 5
        Me.btnExecute.Text = "設　定"
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(325, 160)
        Me.btnEnd.TabIndex = 6
        '
        'uscChouriDai
        '
        Me.uscChouriDai.BackColor = System.Drawing.Color.Transparent
        Me.uscChouriDai.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChouriDai.Location = New System.Drawing.Point(21, 81)
        Me.uscChouriDai.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChouriDai.Name = "uscChouriDai"
        Me.uscChouriDai.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_dai
        Me.uscChouriDai.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscChouriDai.Prp_LblFontSize = 10.0!
        Me.uscChouriDai.Prp_LblTitle = "調理形態大分類"
        Me.uscChouriDai.Size = New System.Drawing.Size(275, 27)
        Me.uscChouriDai.TabIndex = 2
        '
        'uscChouriSho
        '
        Me.uscChouriSho.BackColor = System.Drawing.Color.Transparent
        Me.uscChouriSho.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChouriSho.Location = New System.Drawing.Point(21, 116)
        Me.uscChouriSho.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChouriSho.Name = "uscChouriSho"
        Me.uscChouriSho.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.chori_sho
        Me.uscChouriSho.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscChouriSho.Prp_LblFontSize = 10.0!
        Me.uscChouriSho.Prp_LblTitle = "調理形態小分類"
        Me.uscChouriSho.Size = New System.Drawing.Size(275, 27)
        Me.uscChouriSho.TabIndex = 3
        '
        'uscChkMstUpd
        '
        Me.uscChkMstUpd.BackColor = System.Drawing.Color.Transparent
        Me.uscChkMstUpd.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkMstUpd.Location = New System.Drawing.Point(1, 160)
        Me.uscChkMstUpd.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkMstUpd.Name = "uscChkMstUpd"
        Me.uscChkMstUpd.Prp_ChkTitle = "料理マスタへ登録 "
        Me.uscChkMstUpd.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscChkMstUpd.Prp_LblFontSize = 12.0!
        Me.uscChkMstUpd.Prp_VisibleLabel = False
        Me.uscChkMstUpd.Size = New System.Drawing.Size(186, 25)
        Me.uscChkMstUpd.TabIndex = 4
        '
        'uscRyoName
        '
        Me.uscRyoName.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoName.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoName.Location = New System.Drawing.Point(20, 13)
        Me.uscRyoName.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoName.Name = "uscRyoName"
        Me.uscRyoName.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoName.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoName.Prp_LblFontSize = 12.0!
        Me.uscRyoName.Prp_LblTitle = "料理名"
        Me.uscRyoName.Prp_MaxByteLength = 36
        Me.uscRyoName.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoName.Size = New System.Drawing.Size(425, 26)
        Me.uscRyoName.TabIndex = 0
        '
        'uscRyoKana
        '
        Me.uscRyoKana.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoKana.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoKana.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoKana.Location = New System.Drawing.Point(21, 47)
        Me.uscRyoKana.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoKana.Name = "uscRyoKana"
        Me.uscRyoKana.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoKana.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscRyoKana.Prp_LblFontSize = 12.0!
        Me.uscRyoKana.Prp_LblTitle = "料理名かな"
        Me.uscRyoKana.Prp_MaxByteLength = 36
        Me.uscRyoKana.Prp_Text = "123456789012345678901234567890123456"
        Me.uscRyoKana.Size = New System.Drawing.Size(424, 26)
        Me.uscRyoKana.TabIndex = 1
        '
        'frmBaseRyoNameSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(464, 212)
        Me.Controls.Add(Me.uscRyoKana)
        Me.Controls.Add(Me.uscRyoName)
        Me.Controls.Add(Me.uscChkMstUpd)
        Me.Controls.Add(Me.uscChouriSho)
        Me.Controls.Add(Me.uscChouriDai)
        Me.Name = "frmBaseRyoNameSet"
        Me.Controls.SetChildIndex(Me.btnExecute, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscChouriDai, 0)
        Me.Controls.SetChildIndex(Me.uscChouriSho, 0)
        Me.Controls.SetChildIndex(Me.uscChkMstUpd, 0)
        Me.Controls.SetChildIndex(Me.uscRyoName, 0)
        Me.Controls.SetChildIndex(Me.uscRyoKana, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscChouriDai As ComCalLib.uscComCmb
    Protected WithEvents uscChouriSho As ComCalLib.uscComCmb
    Protected WithEvents uscChkMstUpd As ComCalLib.uscComChk
    Protected WithEvents uscRyoName As ComCalLib.uscComText
    Protected WithEvents uscRyoKana As ComCalLib.uscComText

End Class
