<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditOuin
    Inherits frmBaseEditOrg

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
        Me.ChkOuin1 = New ComCalLib.chkCheckBox
        Me.TxtOuin1 = New ComCalLib.txtLengthTxt
        Me.TxtOuin2 = New ComCalLib.txtLengthTxt
        Me.ChkOuin2 = New ComCalLib.chkCheckBox
        Me.TxtOuin4 = New ComCalLib.txtLengthTxt
        Me.ChkOuin4 = New ComCalLib.chkCheckBox
        Me.TxtOuin3 = New ComCalLib.txtLengthTxt
        Me.ChkOuin3 = New ComCalLib.chkCheckBox
        Me.LblPrintNm = New ComCalLib.lblLabel
        Me.LblCornerLabel1 = New ComCalLib.lblCornerLabel
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.TxtOuin4)
        Me.pnlEdit.Controls.Add(Me.ChkOuin4)
        Me.pnlEdit.Controls.Add(Me.TxtOuin3)
        Me.pnlEdit.Controls.Add(Me.ChkOuin3)
        Me.pnlEdit.Controls.Add(Me.TxtOuin2)
        Me.pnlEdit.Controls.Add(Me.ChkOuin2)
        Me.pnlEdit.Controls.Add(Me.TxtOuin1)
        Me.pnlEdit.Controls.Add(Me.ChkOuin1)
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
        'ChkOuin1
        '
        Me.ChkOuin1.AutoSize = True
        Me.ChkOuin1.Checked = True
        Me.ChkOuin1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkOuin1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkOuin1.Location = New System.Drawing.Point(30, 22)
        Me.ChkOuin1.Name = "ChkOuin1"
        Me.ChkOuin1.Prp_BoderLineVisible = True
        Me.ChkOuin1.Prp_Checked = True
        Me.ChkOuin1.Size = New System.Drawing.Size(15, 14)
        Me.ChkOuin1.TabIndex = 0
        Me.ChkOuin1.UseVisualStyleBackColor = True
        '
        'TxtOuin1
        '
        Me.TxtOuin1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtOuin1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TxtOuin1.Location = New System.Drawing.Point(50, 16)
        Me.TxtOuin1.MaxLength = 8
        Me.TxtOuin1.Name = "TxtOuin1"
        Me.TxtOuin1.Prp_MaxByteLength = 8
        Me.TxtOuin1.Size = New System.Drawing.Size(96, 26)
        Me.TxtOuin1.TabIndex = 1
        Me.TxtOuin1.Text = "12345678"
        '
        'TxtOuin2
        '
        Me.TxtOuin2.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtOuin2.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TxtOuin2.Location = New System.Drawing.Point(180, 16)
        Me.TxtOuin2.MaxLength = 8
        Me.TxtOuin2.Name = "TxtOuin2"
        Me.TxtOuin2.Prp_MaxByteLength = 8
        Me.TxtOuin2.Size = New System.Drawing.Size(96, 26)
        Me.TxtOuin2.TabIndex = 3
        Me.TxtOuin2.Text = "12345678"
        '
        'ChkOuin2
        '
        Me.ChkOuin2.AutoSize = True
        Me.ChkOuin2.Checked = True
        Me.ChkOuin2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkOuin2.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkOuin2.Location = New System.Drawing.Point(160, 22)
        Me.ChkOuin2.Name = "ChkOuin2"
        Me.ChkOuin2.Prp_BoderLineVisible = True
        Me.ChkOuin2.Prp_Checked = True
        Me.ChkOuin2.Size = New System.Drawing.Size(15, 14)
        Me.ChkOuin2.TabIndex = 2
        Me.ChkOuin2.UseVisualStyleBackColor = True
        '
        'TxtOuin4
        '
        Me.TxtOuin4.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtOuin4.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TxtOuin4.Location = New System.Drawing.Point(440, 16)
        Me.TxtOuin4.MaxLength = 8
        Me.TxtOuin4.Name = "TxtOuin4"
        Me.TxtOuin4.Prp_MaxByteLength = 8
        Me.TxtOuin4.Size = New System.Drawing.Size(96, 26)
        Me.TxtOuin4.TabIndex = 7
        Me.TxtOuin4.Text = "12345678"
        '
        'ChkOuin4
        '
        Me.ChkOuin4.AutoSize = True
        Me.ChkOuin4.Checked = True
        Me.ChkOuin4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkOuin4.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkOuin4.Location = New System.Drawing.Point(420, 21)
        Me.ChkOuin4.Name = "ChkOuin4"
        Me.ChkOuin4.Prp_BoderLineVisible = True
        Me.ChkOuin4.Prp_Checked = True
        Me.ChkOuin4.Size = New System.Drawing.Size(15, 14)
        Me.ChkOuin4.TabIndex = 6
        Me.ChkOuin4.UseVisualStyleBackColor = True
        '
        'TxtOuin3
        '
        Me.TxtOuin3.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtOuin3.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TxtOuin3.Location = New System.Drawing.Point(310, 16)
        Me.TxtOuin3.MaxLength = 8
        Me.TxtOuin3.Name = "TxtOuin3"
        Me.TxtOuin3.Prp_MaxByteLength = 8
        Me.TxtOuin3.Size = New System.Drawing.Size(96, 26)
        Me.TxtOuin3.TabIndex = 5
        Me.TxtOuin3.Text = "12345678"
        '
        'ChkOuin3
        '
        Me.ChkOuin3.AutoSize = True
        Me.ChkOuin3.Checked = True
        Me.ChkOuin3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkOuin3.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkOuin3.Location = New System.Drawing.Point(290, 21)
        Me.ChkOuin3.Name = "ChkOuin3"
        Me.ChkOuin3.Prp_BoderLineVisible = True
        Me.ChkOuin3.Prp_Checked = True
        Me.ChkOuin3.Size = New System.Drawing.Size(15, 14)
        Me.ChkOuin3.TabIndex = 4
        Me.ChkOuin3.UseVisualStyleBackColor = True
        '
        'LblPrintNm
        '
        Me.LblPrintNm.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LblPrintNm.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPrintNm.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblPrintNm.Location = New System.Drawing.Point(132, 42)
        Me.LblPrintNm.Name = "LblPrintNm"
        Me.LblPrintNm.Size = New System.Drawing.Size(404, 23)
        Me.LblPrintNm.TabIndex = 1
        Me.LblPrintNm.Text = "帳票名"
        '
        'LblCornerLabel1
        '
        Me.LblCornerLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel1.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel1.Location = New System.Drawing.Point(26, 41)
        Me.LblCornerLabel1.Name = "LblCornerLabel1"
        Me.LblCornerLabel1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.LblCornerLabel1.Size = New System.Drawing.Size(100, 23)
        Me.LblCornerLabel1.TabIndex = 0
        Me.LblCornerLabel1.Text = "帳票名"
        Me.LblCornerLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmBaseEditOuin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(573, 208)
        Me.Controls.Add(Me.LblCornerLabel1)
        Me.Controls.Add(Me.LblPrintNm)
        Me.Name = "frmBaseEditOuin"
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.LblPrintNm, 0)
        Me.Controls.SetChildIndex(Me.LblCornerLabel1, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TxtOuin4 As ComCalLib.txtLengthTxt
    Friend WithEvents ChkOuin4 As ComCalLib.chkCheckBox
    Friend WithEvents TxtOuin3 As ComCalLib.txtLengthTxt
    Friend WithEvents ChkOuin3 As ComCalLib.chkCheckBox
    Friend WithEvents TxtOuin2 As ComCalLib.txtLengthTxt
    Friend WithEvents ChkOuin2 As ComCalLib.chkCheckBox
    Friend WithEvents TxtOuin1 As ComCalLib.txtLengthTxt
    Friend WithEvents ChkOuin1 As ComCalLib.chkCheckBox
    Friend WithEvents LblPrintNm As ComCalLib.lblLabel
    Friend WithEvents LblCornerLabel1 As ComCalLib.lblCornerLabel
End Class
