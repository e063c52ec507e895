<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBaseEditOrg
    Inherits ComCalLib.frmBaseOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditOrg))
        Me.btnUpdate = New ComCalLib.btnButton()
        Me.ucpMenuStrip = New ComCalLib.mnsMenuStrip()
        Me.pnlEdit = New System.Windows.Forms.Panel()
        Me.btnRead = New ComCalLib.btnButton()
        Me.btnSelect = New ComCalLib.btnButton()
        Me.lblStsMsg = New ComCalLib.lblLabel()
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.BackgroundImage = CType(resources.GetObject("btnEnd.BackgroundImage"), System.Drawing.Image)
        Me.btnEnd.Location = New System.Drawing.Point(858, 650)
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.Color.LightGreen
        Me.btnUpdate.BackgroundImage = CType(resources.GetObject("btnUpdate.BackgroundImage"), System.Drawing.Image)
        Me.btnUpdate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdate.Location = New System.Drawing.Point(730, 650)
        Me.btnUpdate.Margin = New System.Windows.Forms.Padding(5)
        Me.btnUpdate.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnUpdate.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnUpdate.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnUpdate.Size = New System.Drawing.Size(120, 40)
        Me.btnUpdate.TabIndex = 80
        Me.btnUpdate.Text = "登　録"
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'ucpMenuStrip
        '
        Me.ucpMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.ucpMenuStrip.Name = "ucpMenuStrip"
        Me.ucpMenuStrip.Size = New System.Drawing.Size(1016, 24)
        Me.ucpMenuStrip.TabIndex = 103
        Me.ucpMenuStrip.Text = "UcpMenuStrip1"
        '
        'pnlEdit
        '
        Me.pnlEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 77)
        Me.pnlEdit.Name = "pnlEdit"
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 561)
        Me.pnlEdit.TabIndex = 20
        '
        'btnRead
        '
        Me.btnRead.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRead.BackColor = System.Drawing.Color.Linen
        Me.btnRead.BackgroundImage = CType(resources.GetObject("btnRead.BackgroundImage"), System.Drawing.Image)
        Me.btnRead.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRead.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRead.Location = New System.Drawing.Point(850, 37)
        Me.btnRead.Margin = New System.Windows.Forms.Padding(7)
        Me.btnRead.MaximumSize = New System.Drawing.Size(150, 30)
        Me.btnRead.MinimumSize = New System.Drawing.Size(150, 30)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h30
        Me.btnRead.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnRead.Size = New System.Drawing.Size(150, 30)
        Me.btnRead.TabIndex = 71
        Me.btnRead.Text = "読　込"
        Me.btnRead.UseVisualStyleBackColor = False
        '
        'btnSelect
        '
        Me.btnSelect.BackColor = System.Drawing.Color.LightCyan
        Me.btnSelect.BackgroundImage = CType(resources.GetObject("btnSelect.BackgroundImage"), System.Drawing.Image)
        Me.btnSelect.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSelect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelect.Location = New System.Drawing.Point(600, 650)
        Me.btnSelect.Margin = New System.Windows.Forms.Padding(5)
        Me.btnSelect.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnSelect.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnSelect.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnSelect.Size = New System.Drawing.Size(120, 40)
        Me.btnSelect.TabIndex = 104
        Me.btnSelect.Text = "選　択"
        Me.btnSelect.UseVisualStyleBackColor = False
        '
        'lblStsMsg
        '
        Me.lblStsMsg.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblStsMsg.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.lblStsMsg.ForeColor = System.Drawing.Color.Red
        Me.lblStsMsg.Location = New System.Drawing.Point(546, 4)
        Me.lblStsMsg.Name = "lblStsMsg"
        Me.lblStsMsg.Size = New System.Drawing.Size(458, 19)
        Me.lblStsMsg.TabIndex = 125
        Me.lblStsMsg.Text = "メッセージ"
        Me.lblStsMsg.Visible = False
        '
        'frmBaseEditOrg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblStsMsg)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.ucpMenuStrip)
        Me.Controls.Add(Me.btnRead)
        Me.Controls.Add(Me.pnlEdit)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Name = "frmBaseEditOrg"
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.ucpMenuStrip, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.lblStsMsg, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents ucpMenuStrip As mnsMenuStrip
    Protected WithEvents pnlEdit As System.Windows.Forms.Panel
    Protected WithEvents btnUpdate As btnButton
    Protected WithEvents btnRead As btnButton
    Protected WithEvents btnSelect As btnButton
    Protected WithEvents lblStsMsg As lblLabel

End Class
