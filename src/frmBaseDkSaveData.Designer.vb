<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkSaveData
    Inherits frmBaseDkSaveOrg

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
        Me.lblComment = New lblLabel()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.TabIndex = 3
        '
        'uscFolderName
        '
        Me.uscFolderName.TabIndex = 0
        '
        'uscFolderCreateChk
        '
        Me.uscFolderCreateChk.TabIndex = 1
        '
        'uscComment
        '
        Me.uscComment.TabIndex = 4
        '
        'uscSavePlace
        '
        Me.uscSavePlace.TabIndex = 2
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 5
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 6
        '
        'lblComment
        '
        Me.lblComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment.ForeColor = System.Drawing.Color.Blue
        Me.lblComment.Location = New System.Drawing.Point(31, 50)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(705, 30)
        Me.lblComment.TabIndex = 110
        Me.lblComment.Text = "カロリーメイク７のデータ全てを保存します。"
        '
        'frmBaseDkSaveData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblComment)
        Me.Name = "frmBaseDkSaveData"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnSave, 0)
        Me.Controls.SetChildIndex(Me.uscFolderName, 0)
        Me.Controls.SetChildIndex(Me.uscFolderCreateChk, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.uscSavePlace, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents lblComment As lblLabel
End Class
