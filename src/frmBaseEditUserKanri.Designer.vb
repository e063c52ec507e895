<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditUserKanri
    Inherits frmBaseEditOrg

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
        Me.spdList = New ComCalLib.uscComList()
        Me.spdSel = New ComCalLib.uscComList()
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.spdSel)
        Me.pnlEdit.Controls.Add(Me.spdList)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 31)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 674)
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(15, 4)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Size = New System.Drawing.Size(987, 585)
        Me.spdList.TabIndex = 230
        '
        'spdSel
        '
        Me.spdSel.BackColor = System.Drawing.Color.Transparent
        Me.spdSel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdSel.Location = New System.Drawing.Point(15, 4)
        Me.spdSel.Margin = New System.Windows.Forms.Padding(4)
        Me.spdSel.Name = "spdSel"
        Me.spdSel.Size = New System.Drawing.Size(102, 54)
        Me.spdSel.TabIndex = 238
        Me.spdSel.Visible = False
        '
        'frmBaseEditUserKanri
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Name = "frmBaseEditUserKanri"
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents spdList As ComCalLib.uscComList
    Protected WithEvents spdSel As ComCalLib.uscComList

End Class
