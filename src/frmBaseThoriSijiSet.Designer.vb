<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseThoriSijiSet
    Inherits ComCalLib.frmBaseOrgSub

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseThoriSijiSet))
        Me.txtThourisiji = New ComCalLib.txtLengthTxt()
        Me.SuspendLayout()
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(25, 333)
        Me.btnExecute.TabIndex = 1
        Me.btnExecute.Text = "設　定"
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(176, 333)
        Me.btnEnd.TabIndex = 2
        Me.btnEnd.Text = "閉じる"
        '
        'txtThourisiji
        '
        Me.txtThourisiji.Font = New System.Drawing.Font("ＭＳ ゴシック", 13.5!)
        Me.txtThourisiji.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtThourisiji.Location = New System.Drawing.Point(0, -1)
        Me.txtThourisiji.Multiline = True
        Me.txtThourisiji.Name = "txtThourisiji"
        Me.txtThourisiji.Prp_MaxByteLength = 4000
        Me.txtThourisiji.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtThourisiji.Size = New System.Drawing.Size(320, 331)
        Me.txtThourisiji.TabIndex = 0
        Me.txtThourisiji.Text = resources.GetString("txtThourisiji.Text")
        '
        'frmBaseThoriSijiSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(322, 378)
        Me.Controls.Add(Me.txtThourisiji)
        Me.Name = "frmBaseThoriSijiSet"
        Me.Controls.SetChildIndex(Me.btnExecute, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.txtThourisiji, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents txtThourisiji As ComCalLib.txtLengthTxt
End Class
