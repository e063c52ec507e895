<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseAllergyColorSet
    Inherits ComCalLib.frmBaseEditOrg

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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseAllergyColorSet))
        Me.spdList = New ComCalLib.uscComList()
        Me.lblComment = New ComCalLib.lblLabel()
        Me.lblFukusuMark = New ComCalLib.lblLabel()
        Me.btnTyoufukuColorSet = New ComCalLib.btnButton()
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.btnTyoufukuColorSet)
        Me.pnlEdit.Controls.Add(Me.lblFukusuMark)
        Me.pnlEdit.Controls.Add(Me.spdList)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 27)
        Me.pnlEdit.Size = New System.Drawing.Size(299, 582)
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(21, 654)
        Me.btnUpdate.Text = "反　映"
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(-1017, -300)
        '
        'lblStsMsg
        '
        Me.lblStsMsg.Location = New System.Drawing.Point(12, 5)
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(158, 654)
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(13, 1)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Size = New System.Drawing.Size(275, 544)
        Me.spdList.TabIndex = 103
        '
        'lblComment
        '
        Me.lblComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment.ForeColor = System.Drawing.Color.Firebrick
        Me.lblComment.Location = New System.Drawing.Point(12, 612)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(280, 39)
        Me.lblComment.TabIndex = 134
        Me.lblComment.Text = "※表示色が設定されていない項目は" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "「黒字」で表示されます"
        '
        'lblFukusuMark
        '
        Me.lblFukusuMark.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFukusuMark.ForeColor = System.Drawing.Color.Black
        Me.lblFukusuMark.Location = New System.Drawing.Point(11, 555)
        Me.lblFukusuMark.Name = "lblFukusuMark"
        Me.lblFukusuMark.Size = New System.Drawing.Size(200, 18)
        Me.lblFukusuMark.TabIndex = 114
        Me.lblFukusuMark.Text = "アレルギー項目色重複時："
        '
        'btnTyoufukuColorSet
        '
        Me.btnTyoufukuColorSet.BackColor = System.Drawing.Color.Coral
        Me.btnTyoufukuColorSet.BackgroundImage = CType(resources.GetObject("btnTyoufukuColorSet.BackgroundImage"), System.Drawing.Image)
        Me.btnTyoufukuColorSet.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTyoufukuColorSet.Location = New System.Drawing.Point(209, 550)
        Me.btnTyoufukuColorSet.MaximumSize = New System.Drawing.Size(60, 25)
        Me.btnTyoufukuColorSet.MinimumSize = New System.Drawing.Size(60, 25)
        Me.btnTyoufukuColorSet.Name = "btnTyoufukuColorSet"
        Me.btnTyoufukuColorSet.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w60h25
        Me.btnTyoufukuColorSet.Prp_GrdEndColor = System.Drawing.Color.Transparent
        Me.btnTyoufukuColorSet.Size = New System.Drawing.Size(60, 25)
        Me.btnTyoufukuColorSet.TabIndex = 115
        Me.btnTyoufukuColorSet.UseVisualStyleBackColor = False
        '
        'frmBaseAllergyColorSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(299, 706)
        Me.Controls.Add(Me.lblComment)
        Me.Name = "frmBaseAllergyColorSet"
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.lblStsMsg, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents spdList As ComCalLib.uscComList
    Friend WithEvents lblComment As ComCalLib.lblLabel
    Protected WithEvents lblFukusuMark As ComCalLib.lblLabel
    Friend WithEvents btnTyoufukuColorSet As ComCalLib.btnButton
End Class
