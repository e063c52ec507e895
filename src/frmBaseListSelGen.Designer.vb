<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseListSelGen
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
        Me.uscEdaCmb = New ComCalLib.uscComCmb
        Me.LblLabel1 = New ComCalLib.lblLabel
        Me.SuspendLayout()
        '
        'spdList
        '
        Me.spdList.Size = New System.Drawing.Size(991, 557)
        Me.spdList.TabIndex = 2
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 3
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscEdaCmb.Location = New System.Drawing.Point(13, 13)
        Me.uscEdaCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaCmb.Name = "uscEdaCmb"
        Me.uscEdaCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscEdaCmb.Prp_LblTitle = "枝　番"
        Me.uscEdaCmb.Size = New System.Drawing.Size(290, 28)
        Me.uscEdaCmb.TabIndex = 0
        '
        'LblLabel1
        '
        Me.LblLabel1.ForeColor = System.Drawing.Color.Blue
        Me.LblLabel1.Location = New System.Drawing.Point(585, 39)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(322, 19)
        Me.LblLabel1.TabIndex = 131
        Me.LblLabel1.Text = "一覧より献立の選択を行って下さい"
        '
        'frmBaseListSelGen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.LblLabel1)
        Me.Controls.Add(Me.uscEdaCmb)
        Me.Name = "frmBaseListSelGen"
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.Controls.SetChildIndex(Me.LblLabel1, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscEdaCmb As ComCalLib.uscComCmb
    Protected WithEvents LblLabel1 As ComCalLib.lblLabel

End Class
