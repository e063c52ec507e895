<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseListSelShsBase
    Inherits ComCalLib.frmBaseListSelOrg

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
        Me.uscSisetuCmb = New ComCalLib.uscComCmb
        Me.uscEdaCmb = New ComCalLib.uscComCmb
        Me.lblComment = New ComCalLib.lblLabel
        Me.SuspendLayout()
        '
        'lblCnt
        '
        Me.lblCnt.Location = New System.Drawing.Point(920, 63)
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(12, 85)
        Me.spdList.Size = New System.Drawing.Size(991, 600)
        Me.spdList.TabIndex = 0
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(880, 10)
        Me.btnEnd.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnEnd.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnEnd.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnEnd.Size = New System.Drawing.Size(120, 30)
        Me.btnEnd.TabIndex = 3
        '
        'uscSisetuCmb
        '
        Me.uscSisetuCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuCmb.Enabled = False
        Me.uscSisetuCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuCmb.Location = New System.Drawing.Point(13, 10)
        Me.uscSisetuCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuCmb.Name = "uscSisetuCmb"
        Me.uscSisetuCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSisetuCmb.Prp_LblTitle = "学　校"
        Me.uscSisetuCmb.Size = New System.Drawing.Size(600, 28)
        Me.uscSisetuCmb.TabIndex = 1
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscEdaCmb.Location = New System.Drawing.Point(13, 47)
        Me.uscEdaCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaCmb.Name = "uscEdaCmb"
        Me.uscEdaCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscEdaCmb.Prp_LblTitle = "枝　番"
        Me.uscEdaCmb.Size = New System.Drawing.Size(290, 28)
        Me.uscEdaCmb.TabIndex = 2
        '
        'lblComment
        '
        Me.lblComment.ForeColor = System.Drawing.Color.Blue
        Me.lblComment.Location = New System.Drawing.Point(573, 58)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(322, 19)
        Me.lblComment.TabIndex = 129
        Me.lblComment.Text = "一覧より献立の選択を行って下さい"
        Me.lblComment.Visible = False
        '
        'frmBaseListSelShsBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.uscEdaCmb)
        Me.Controls.Add(Me.uscSisetuCmb)
        Me.Name = "frmBaseListSelShsBase"
        Me.Controls.SetChildIndex(Me.uscSisetuCmb, 0)
        Me.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscSisetuCmb As ComCalLib.uscComCmb
    Protected WithEvents uscEdaCmb As ComCalLib.uscComCmb
    Protected WithEvents lblComment As ComCalLib.lblLabel
End Class
