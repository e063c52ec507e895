<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkKakunin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseDkKakunin))
        Me.btnKakuninSkip = New ComCalLib.btnButton()
        Me.spdList = New ComCalLib.uscComList()
        Me.SuspendLayout()
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(161, 276)
        Me.btnExecute.Text = "再利用"
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(413, 276)
        Me.btnEnd.Text = "中　止"
        '
        'btnKakuninSkip
        '
        Me.btnKakuninSkip.BackgroundImage = CType(resources.GetObject("btnKakuninSkip.BackgroundImage"), System.Drawing.Image)
        Me.btnKakuninSkip.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnKakuninSkip.Location = New System.Drawing.Point(287, 276)
        Me.btnKakuninSkip.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnKakuninSkip.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnKakuninSkip.Name = "btnKakuninSkip"
        Me.btnKakuninSkip.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnKakuninSkip.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnKakuninSkip.Size = New System.Drawing.Size(120, 40)
        Me.btnKakuninSkip.TabIndex = 102
        Me.btnKakuninSkip.Text = "スキップ"
        Me.btnKakuninSkip.UseVisualStyleBackColor = True
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(13, 13)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList.Size = New System.Drawing.Size(520, 256)
        Me.spdList.TabIndex = 103
        '
        'frmBaseDkKakunin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(546, 329)
        Me.Controls.Add(Me.spdList)
        Me.Controls.Add(Me.btnKakuninSkip)
        Me.Name = "frmBaseDkKakunin"
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnExecute, 0)
        Me.Controls.SetChildIndex(Me.btnKakuninSkip, 0)
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents btnKakuninSkip As ComCalLib.btnButton
    Friend WithEvents spdList As ComCalLib.uscComList

End Class
