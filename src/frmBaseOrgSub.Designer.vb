<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseOrgSub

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseOrgSub))
        Me.btnExecute = New ComCalLib.btnButton
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(828, 644)
        '
        'btnExecute
        '
        Me.btnExecute.BackColor = System.Drawing.Color.Linen
        Me.btnExecute.BackgroundImage = CType(resources.GetObject("btnExecute.BackgroundImage"), System.Drawing.Image)
        Me.btnExecute.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExecute.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExecute.Location = New System.Drawing.Point(702, 644)
        Me.btnExecute.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnExecute.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnExecute.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnExecute.Size = New System.Drawing.Size(120, 40)
        Me.btnExecute.TabIndex = 100
        Me.btnExecute.Text = "実　行"
        Me.btnExecute.UseVisualStyleBackColor = False
        '
        'frmBaseOrgSub
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1014, 705)
        Me.Controls.Add(Me.btnExecute)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Name = "frmBaseOrgSub"
        Me.Controls.SetChildIndex(Me.btnExecute, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>実行ボタン</summary>
    Protected WithEvents btnExecute As ComCalLib.btnButton
End Class
