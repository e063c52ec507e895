''   <summary>
''   マスタ選択一覧ベース
''   </summary>
''   <remarks></remarks>
''   
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseListSelMas
    Inherits frmBaseListSelOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseListSelMas))
        Me.btnFormDsp = New ComCalLib.btnButton()
        Me.chkContinue = New ComCalLib.chkCheckBox()
        Me.SuspendLayout()
        '
        'lblCnt
        '
        Me.lblCnt.Location = New System.Drawing.Point(15, 11)
        Me.lblCnt.Size = New System.Drawing.Size(322, 16)
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(15, 31)
        Me.spdList.Size = New System.Drawing.Size(322, 525)
        Me.spdList.TabIndex = 0
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(217, 589)
        Me.btnEnd.TabIndex = 3
        '
        'btnFormDsp
        '
        Me.btnFormDsp.BackgroundImage = CType(resources.GetObject("btnFormDsp.BackgroundImage"), System.Drawing.Image)
        Me.btnFormDsp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFormDsp.Location = New System.Drawing.Point(12, 589)
        Me.btnFormDsp.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnFormDsp.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnFormDsp.Name = "btnFormDsp"
        Me.btnFormDsp.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnFormDsp.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnFormDsp.Size = New System.Drawing.Size(120, 40)
        Me.btnFormDsp.TabIndex = 2
        Me.btnFormDsp.Text = "新規作成"
        Me.btnFormDsp.UseVisualStyleBackColor = True
        '
        'chkContinue
        '
        Me.chkContinue.AutoSize = True
        Me.chkContinue.Location = New System.Drawing.Point(15, 563)
        Me.chkContinue.Name = "chkContinue"
        Me.chkContinue.Size = New System.Drawing.Size(139, 20)
        Me.chkContinue.TabIndex = 1
        Me.chkContinue.Text = "連続で指定する"
        Me.chkContinue.UseVisualStyleBackColor = True
        '
        'frmBaseListSelMas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(353, 645)
        Me.Controls.Add(Me.btnFormDsp)
        Me.Controls.Add(Me.chkContinue)
        Me.Name = "frmBaseListSelMas"
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.chkContinue, 0)
        Me.Controls.SetChildIndex(Me.btnFormDsp, 0)
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents btnFormDsp As btnButton
    Protected WithEvents chkContinue As chkCheckBox
End Class
