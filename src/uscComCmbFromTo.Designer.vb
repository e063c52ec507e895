<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComCmbFromTo
    Inherits uscBaseOrg

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.cmbComF = New ComCalLib.cmbCombobox()
        Me.cmbComT = New ComCalLib.cmbCombobox()
        Me.lblFromTo = New ComCalLib.lblLabel()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(0, 1)
        '
        'slcPanel.Panel1
        '
        Me.slcPanel.Panel1.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.lblFromTo)
        Me.slcPanel.Panel2.Controls.Add(Me.cmbComT)
        Me.slcPanel.Panel2.Controls.Add(Me.cmbComF)
        Me.slcPanel.Panel2.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.slcPanel.Size = New System.Drawing.Size(622, 28)
        '
        'cmbComF
        '
        Me.cmbComF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComF.Location = New System.Drawing.Point(0, 2)
        Me.cmbComF.MaxDropDownItems = 10
        Me.cmbComF.Name = "cmbComF"
        Me.cmbComF.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.any
        Me.cmbComF.Size = New System.Drawing.Size(225, 24)
        Me.cmbComF.TabIndex = 99
        '
        'cmbComT
        '
        Me.cmbComT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComT.Location = New System.Drawing.Point(268, 2)
        Me.cmbComT.MaxDropDownItems = 10
        Me.cmbComT.Name = "cmbComT"
        Me.cmbComT.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.any
        Me.cmbComT.Size = New System.Drawing.Size(225, 24)
        Me.cmbComT.TabIndex = 100
        '
        'lblFromTo
        '
        Me.lblFromTo.BackColor = System.Drawing.Color.Transparent
        Me.lblFromTo.Location = New System.Drawing.Point(225, 0)
        Me.lblFromTo.Name = "lblFromTo"
        Me.lblFromTo.Size = New System.Drawing.Size(41, 31)
        Me.lblFromTo.TabIndex = 101
        Me.lblFromTo.Text = "～"
        Me.lblFromTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscComCmbFromTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComCmbFromTo"
        Me.Size = New System.Drawing.Size(622, 28)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents cmbComF As ComCalLib.cmbCombobox
    Protected WithEvents cmbComT As ComCalLib.cmbCombobox
    Friend WithEvents lblFromTo As ComCalLib.lblLabel

End Class
