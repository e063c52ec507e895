<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseListSelRyo
    Inherits ComCalLib.frmBaseListSelOrg

    'Form は dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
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
        Me.uscRyoriSel = New ComCalLib.uscRyoriSel()
        Me.SuspendLayout()
        '
        'lblCnt
        '
        Me.lblCnt.Location = New System.Drawing.Point(130, 12)
        Me.lblCnt.Visible = False
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 0
        '
        'uscRyoriSel
        '
        Me.uscRyoriSel.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoriSel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoriSel.Location = New System.Drawing.Point(9, 7)
        Me.uscRyoriSel.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoriSel.Name = "uscRyoriSel"
        Me.uscRyoriSel.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoriSel.Prp_RyoriSelMode = ComCalLib.clsEnum.e_ryo_sel_mode.sel
        Me.uscRyoriSel.Size = New System.Drawing.Size(994, 683)
        Me.uscRyoriSel.TabIndex = 0
        '
        'frmBaseListSelRyo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscRyoriSel)
        Me.Name = "frmBaseListSelRyo"
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.uscRyoriSel, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscRyoriSel As ComCalLib.uscRyoriSel
End Class
