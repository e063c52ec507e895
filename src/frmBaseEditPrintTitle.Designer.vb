<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditPrintTitle
    Inherits frmBaseEditOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditPrintTitle))
        Me.LblPrintNm = New ComCalLib.lblLabel()
        Me.LblCornerLabel1 = New ComCalLib.lblCornerLabel()
        Me.btnInit = New ComCalLib.btnButton()
        Me.txtTitle = New ComCalLib.uscComText()
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.txtTitle)
        Me.pnlEdit.Size = New System.Drawing.Size(573, 63)
        Me.pnlEdit.TabIndex = 2
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(286, 146)
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(416, 146)
        '
        'LblPrintNm
        '
        Me.LblPrintNm.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LblPrintNm.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPrintNm.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.LblPrintNm.Location = New System.Drawing.Point(148, 42)
        Me.LblPrintNm.Name = "LblPrintNm"
        Me.LblPrintNm.Size = New System.Drawing.Size(410, 23)
        Me.LblPrintNm.TabIndex = 1
        Me.LblPrintNm.Text = "帳票名"
        Me.LblPrintNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCornerLabel1
        '
        Me.LblCornerLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel1.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel1.Location = New System.Drawing.Point(13, 41)
        Me.LblCornerLabel1.Name = "LblCornerLabel1"
        Me.LblCornerLabel1.Prp_FontSize = clsEnum.e_font_size.fontsize_14
        Me.LblCornerLabel1.Size = New System.Drawing.Size(122, 23)
        Me.LblCornerLabel1.TabIndex = 0
        Me.LblCornerLabel1.Text = "帳票名"
        Me.LblCornerLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnInit
        '
        Me.btnInit.BackColor = System.Drawing.Color.Linen
        Me.btnInit.BackgroundImage = CType(resources.GetObject("btnInit.BackgroundImage"), System.Drawing.Image)
        Me.btnInit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInit.Location = New System.Drawing.Point(17, 146)
        Me.btnInit.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnInit.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Prp_ButtonSize = clsEnum.e_btn_size.w120h40
        Me.btnInit.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnInit.Size = New System.Drawing.Size(120, 40)
        Me.btnInit.TabIndex = 105
        Me.btnInit.Text = "初期値に戻す"
        Me.btnInit.UseVisualStyleBackColor = False
        '
        'txtTitle
        '
        Me.txtTitle.BackColor = System.Drawing.Color.Transparent
        Me.txtTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.txtTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.txtTitle.Location = New System.Drawing.Point(17, 13)
        Me.txtTitle.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Prp_LblTitle = "タイトル名"
        Me.txtTitle.Prp_MaxByteLength = 50
        Me.txtTitle.Prp_Text = "12345678901234567890123456789012345678901234567890"
        Me.txtTitle.Size = New System.Drawing.Size(543, 26)
        Me.txtTitle.TabIndex = 3
        '
        'frmBaseEditPrintTitle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(573, 208)
        Me.Controls.Add(Me.btnInit)
        Me.Controls.Add(Me.LblCornerLabel1)
        Me.Controls.Add(Me.LblPrintNm)
        Me.Name = "frmBaseEditPrintTitle"
        Me.Controls.SetChildIndex(Me.lblStsMsg, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.LblPrintNm, 0)
        Me.Controls.SetChildIndex(Me.LblCornerLabel1, 0)
        Me.Controls.SetChildIndex(Me.btnInit, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblPrintNm As ComCalLib.lblLabel
    Friend WithEvents LblCornerLabel1 As ComCalLib.lblCornerLabel
    Friend WithEvents btnInit As ComCalLib.btnButton
    Friend WithEvents txtTitle As ComCalLib.uscComText
End Class
