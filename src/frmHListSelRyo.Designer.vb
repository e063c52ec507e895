<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHListSelRyo
    Inherits ComCalLib.frmBaseListSelOrg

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
        Me.uscRyoriSel = New ComCalLib.uscRyoriSelSisetu
        Me.chkContinue = New ComCalLib.chkCheckBox
        Me.SuspendLayout()
        '
        'uscRyoriSel
        '
        Me.uscRyoriSel.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoriSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.uscRyoriSel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoriSel.Location = New System.Drawing.Point(9, 7)
        Me.uscRyoriSel.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoriSel.Name = "uscRyoriSel"
        Me.uscRyoriSel.Size = New System.Drawing.Size(994, 686)
        Me.uscRyoriSel.TabIndex = 0
        '
        'chkContinue
        '
        Me.chkContinue.AutoSize = True
        Me.chkContinue.BackColor = System.Drawing.Color.Transparent
        Me.chkContinue.Location = New System.Drawing.Point(14, 12)
        Me.chkContinue.Name = "chkContinue"
        Me.chkContinue.Size = New System.Drawing.Size(107, 20)
        Me.chkContinue.TabIndex = 144
        Me.chkContinue.Text = "連続で指定"
        Me.chkContinue.UseVisualStyleBackColor = False
        Me.chkContinue.Visible = False
        '
        'frmHListSelRyo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.chkContinue)
        Me.Controls.Add(Me.uscRyoriSel)
        Me.Name = "frmHListSelRyo"
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.uscRyoriSel, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.chkContinue, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents uscRyoriSel As uscRyoriSelSisetu
    Protected WithEvents chkContinue As chkCheckBox
End Class
