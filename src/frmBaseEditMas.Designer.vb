<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditMas
    Inherits ComCalLib.frmBaseEditOrg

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
        Me.lblCnt = New System.Windows.Forms.Label
        Me.spdList = New ComCalLib.uscComList
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.spdList)
        Me.pnlEdit.Controls.Add(Me.lblCnt)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 24)
        Me.pnlEdit.Size = New System.Drawing.Size(314, 615)
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(52, 645)
        Me.btnUpdate.Margin = New System.Windows.Forms.Padding(7)
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(120, -300)
        Me.btnRead.Margin = New System.Windows.Forms.Padding(9)
        Me.btnRead.TabIndex = 3
        Me.btnRead.Visible = False
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(182, 645)
        '
        'lblCnt
        '
        Me.lblCnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCnt.Location = New System.Drawing.Point(235, 4)
        Me.lblCnt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCnt.Name = "lblCnt"
        Me.lblCnt.Size = New System.Drawing.Size(61, 21)
        Me.lblCnt.TabIndex = 39
        Me.lblCnt.Text = "999件"
        Me.lblCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(19, 25)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList.Size = New System.Drawing.Size(280, 582)
        Me.spdList.TabIndex = 102
        '
        'frmBaseEditMas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(314, 706)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "frmEditMas"
        Me.Prp_UpdReload = True
        Me.Prp_VisibleBtnRead = False
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents lblCnt As System.Windows.Forms.Label
    Protected WithEvents spdList As ComCalLib.uscComList
End Class
