<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseListSelGenDate
    Inherits ComCalLib.frmBaseListSelGen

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
        Me.uscSisetuCmb = New ComCalLib.uscComCmb()
        Me.SuspendLayout()
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.Location = New System.Drawing.Point(13, 48)
        Me.uscEdaCmb.TabIndex = 2
        '
        'LblLabel1
        '
        Me.LblLabel1.Visible = False
        '
        'lblCnt
        '
        Me.lblCnt.Location = New System.Drawing.Point(923, 68)
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(12, 90)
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
        '
        'uscSisetuCmb
        '
        Me.uscSisetuCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuCmb.Location = New System.Drawing.Point(13, 10)
        Me.uscSisetuCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuCmb.Name = "uscSisetuCmb"
        Me.uscSisetuCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSisetuCmb.Prp_LblTitle = "学　校"
        Me.uscSisetuCmb.Size = New System.Drawing.Size(600, 28)
        Me.uscSisetuCmb.TabIndex = 1
        '
        'frmBaseListSelGenDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscSisetuCmb)
        Me.Name = "frmBaseListSelGenDate"
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.Controls.SetChildIndex(Me.LblLabel1, 0)
        Me.Controls.SetChildIndex(Me.uscSisetuCmb, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscSisetuCmb As uscComCmb
End Class
