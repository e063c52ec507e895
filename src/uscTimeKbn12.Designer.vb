<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscTimeKbn12
    Inherits uscComBase12

    'Control は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.cmbCom = New ComCalLib.cmbCombobox()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Text = "時間選択"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.cmbCom)
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.pnlMain.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlMain.Size = New System.Drawing.Size(129, 26)
        '
        'cmbCom
        '
        Me.cmbCom.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCom.Location = New System.Drawing.Point(0, 2)
        Me.cmbCom.MaxDropDownItems = 10
        Me.cmbCom.Name = "cmbCom"
        Me.cmbCom.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.time_select
        Me.cmbCom.Size = New System.Drawing.Size(127, 24)
        Me.cmbCom.TabIndex = 101
        '
        'uscTimeKbn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscTimeKbn"
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmbCom As ComCalLib.cmbCombobox
End Class
