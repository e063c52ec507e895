<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseListSelKon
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
        Me.uscSisetuCmb = New ComCalLib.uscComCmb()
        Me.uscEdaCmb = New ComCalLib.uscComCmb()
        Me.uscKonKind = New ComCalLib.uscComRadioGrp()
        Me.lblComment = New ComCalLib.lblLabel()
        Me.SuspendLayout()
        '
        'lblCnt
        '
        Me.lblCnt.Location = New System.Drawing.Point(923, 61)
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(12, 81)
        Me.spdList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList.Size = New System.Drawing.Size(991, 557)
        Me.spdList.TabIndex = 3
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 4
        '
        'uscSisetuCmb
        '
        Me.uscSisetuCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuCmb.Location = New System.Drawing.Point(13, 10)
        Me.uscSisetuCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuCmb.Name = "uscSisetuCmb"
        Me.uscSisetuCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSisetuCmb.Prp_LblFontSize = 12.0!
        Me.uscSisetuCmb.Prp_LblTitle = "学　校"
        Me.uscSisetuCmb.Size = New System.Drawing.Size(600, 28)
        Me.uscSisetuCmb.TabIndex = 0
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscEdaCmb.Location = New System.Drawing.Point(645, 10)
        Me.uscEdaCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaCmb.Name = "uscEdaCmb"
        Me.uscEdaCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscEdaCmb.Prp_LblFontSize = 12.0!
        Me.uscEdaCmb.Prp_LblTitle = "枝　番"
        Me.uscEdaCmb.Size = New System.Drawing.Size(290, 28)
        Me.uscEdaCmb.TabIndex = 1
        '
        'uscKonKind
        '
        Me.uscKonKind.BackColor = System.Drawing.Color.Transparent
        Me.uscKonKind.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKonKind.Location = New System.Drawing.Point(13, 47)
        Me.uscKonKind.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKonKind.Name = "uscKonKind"
        Me.uscKonKind.Prp_LblFontSize = 12.0!
        Me.uscKonKind.Prp_LblTitle = "種　別"
        Me.uscKonKind.Prp_rdoCount = 2
        Me.uscKonKind.Prp_rdoPtn = ComCalLib.clsEnum.e_com_size.midium_large
        Me.uscKonKind.Prp_rdoTitle1 = "予定献立"
        Me.uscKonKind.Prp_rdoTitle2 = "実績献立"
        Me.uscKonKind.Size = New System.Drawing.Size(414, 27)
        Me.uscKonKind.TabIndex = 2
        '
        'lblComment
        '
        Me.lblComment.ForeColor = System.Drawing.Color.Blue
        Me.lblComment.Location = New System.Drawing.Point(573, 58)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(322, 19)
        Me.lblComment.TabIndex = 129
        Me.lblComment.Text = "一覧より献立の選択を行って下さい"
        '
        'frmBaseListSelKon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblComment)
        Me.Controls.Add(Me.uscKonKind)
        Me.Controls.Add(Me.uscEdaCmb)
        Me.Controls.Add(Me.uscSisetuCmb)
        Me.Name = "frmBaseListSelKon"
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscSisetuCmb, 0)
        Me.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.Controls.SetChildIndex(Me.uscKonKind, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscSisetuCmb As uscComCmb
    Protected WithEvents uscKonKind As uscComRadioGrp
    Protected WithEvents uscEdaCmb As uscComCmb
    Protected WithEvents lblComment As lblLabel
End Class
