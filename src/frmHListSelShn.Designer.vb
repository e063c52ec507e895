<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHListSelShn
    Inherits frmBaseListSelShn

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'trvShnGnA
        '
        Me.trvShnGnA.LineColor = System.Drawing.Color.Black
        '
        'trvShnGnB
        '
        Me.trvShnGnB.LineColor = System.Drawing.Color.Black
        '
        'uscShnCd
        '
        Me.uscShnCd.Size = New System.Drawing.Size(265, 26)
        '
        'uscName
        '
        Me.uscName.Size = New System.Drawing.Size(329, 26)
        '
        'chkUseFlg
        '
        Me.chkUseFlg.Size = New System.Drawing.Size(140, 26)
        '
        'uscKanriCd
        '
        Me.uscKanriCd.Size = New System.Drawing.Size(233, 26)
        '
        'frmHListSelShn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Name = "frmListSelShn"
        Me.ResumeLayout(False)

    End Sub

End Class
