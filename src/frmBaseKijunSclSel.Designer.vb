<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseKijunSclSel
    Inherits ComCalLib.frmBaseOrgSub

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseKijunSclSel))
        Me.uscSisetuKbn = New ComCalLib.uscComCmb()
        Me.lblAllergy1 = New ComCalLib.lblLabel()
        Me.SuspendLayout()
        '
        'btnExecute
        '
        Me.btnExecute.BackColor = System.Drawing.Color.LightSkyBlue
        Me.btnExecute.BackgroundImage = CType(resources.GetObject("btnExecute.BackgroundImage"), System.Drawing.Image)
        Me.btnExecute.Location = New System.Drawing.Point(25, 87)
        Me.btnExecute.TabIndex = 1
        Me.btnExecute.Text = "画面確認"
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(151, 87)
        Me.btnEnd.TabIndex = 2
        Me.btnEnd.Text = "閉じる"
        '
        'uscSisetuKbn
        '
        Me.uscSisetuKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuKbn.Location = New System.Drawing.Point(25, 13)
        Me.uscSisetuKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuKbn.Name = "uscSisetuKbn"
        Me.uscSisetuKbn.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_kbn
        Me.uscSisetuKbn.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSisetuKbn.Prp_LblFontSize = 12.0!
        Me.uscSisetuKbn.Prp_LblTitle = "学校区分"
        Me.uscSisetuKbn.Size = New System.Drawing.Size(212, 27)
        Me.uscSisetuKbn.TabIndex = 0
        '
        'lblAllergy1
        '
        Me.lblAllergy1.ForeColor = System.Drawing.Color.Blue
        Me.lblAllergy1.Location = New System.Drawing.Point(22, 52)
        Me.lblAllergy1.Name = "lblAllergy1"
        Me.lblAllergy1.Size = New System.Drawing.Size(271, 19)
        Me.lblAllergy1.TabIndex = 104
        Me.lblAllergy1.Text = "基準の学校区分を選択して下さい。"
        '
        'frmBaseKijunSclSel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(297, 139)
        Me.Controls.Add(Me.lblAllergy1)
        Me.Controls.Add(Me.uscSisetuKbn)
        Me.Name = "frmBaseKijunSclSel"
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnExecute, 0)
        Me.Controls.SetChildIndex(Me.uscSisetuKbn, 0)
        Me.Controls.SetChildIndex(Me.lblAllergy1, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscSisetuKbn As ComCalLib.uscComCmb
    Friend WithEvents lblAllergy1 As ComCalLib.lblLabel

End Class
