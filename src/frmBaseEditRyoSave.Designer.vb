<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditRyoSave
    Inherits ComCalLib.frmBaseEditOrg

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditRyoSave))
        Me.uscRyoriSel = New ComCalLib.uscRyoriSel()
        Me.btnKakuninSkip = New ComCalLib.btnButton()
        Me.uscRyoName = New ComCalLib.uscComText()
        Me.uscMemo = New ComCalLib.uscComText()
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.uscMemo)
        Me.pnlEdit.Controls.Add(Me.uscRyoriSel)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 27)
        Me.pnlEdit.Size = New System.Drawing.Size(625, 677)
        Me.pnlEdit.TabIndex = 0
        '
        'btnUpdate
        '
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New System.Drawing.Point(236, 652)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Visible = False
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(459, -300)
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(485, 653)
        Me.btnEnd.TabIndex = 3
        '
        'uscRyoriSel
        '
        Me.uscRyoriSel.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoriSel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoriSel.Location = New System.Drawing.Point(4, -18)
        Me.uscRyoriSel.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoriSel.Name = "uscRyoriSel"
        Me.uscRyoriSel.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoriSel.Prp_RyoriSelMode = ComCalLib.clsEnum.e_ryo_sel_mode.save
        Me.uscRyoriSel.Size = New System.Drawing.Size(617, 693)
        Me.uscRyoriSel.TabIndex = 0
        '
        'btnKakuninSkip
        '
        Me.btnKakuninSkip.BackgroundImage = CType(resources.GetObject("btnKakuninSkip.BackgroundImage"), System.Drawing.Image)
        Me.btnKakuninSkip.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnKakuninSkip.Location = New System.Drawing.Point(360, 652)
        Me.btnKakuninSkip.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnKakuninSkip.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnKakuninSkip.Name = "btnKakuninSkip"
        Me.btnKakuninSkip.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnKakuninSkip.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnKakuninSkip.Size = New System.Drawing.Size(120, 40)
        Me.btnKakuninSkip.TabIndex = 2
        Me.btnKakuninSkip.Text = "スキップ"
        Me.btnKakuninSkip.UseVisualStyleBackColor = True
        Me.btnKakuninSkip.Visible = False
        '
        'uscRyoName
        '
        Me.uscRyoName.BackColor = System.Drawing.Color.Transparent
        Me.uscRyoName.Enabled = False
        Me.uscRyoName.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRyoName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoName.Location = New System.Drawing.Point(7, 5)
        Me.uscRyoName.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRyoName.Name = "uscRyoName"
        Me.uscRyoName.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRyoName.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscRyoName.Prp_LblFontSize = 12.0!
        Me.uscRyoName.Prp_LblTitle = "料理名"
        Me.uscRyoName.Prp_Text = "１２３４５６７８９０１２３４５６７８"
        Me.uscRyoName.Size = New System.Drawing.Size(430, 26)
        Me.uscRyoName.TabIndex = 162
        '
        'uscMemo
        '
        Me.uscMemo.BackColor = System.Drawing.Color.Transparent
        Me.uscMemo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscMemo.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscMemo.Location = New System.Drawing.Point(194, 629)
        Me.uscMemo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMemo.Name = "uscMemo"
        Me.uscMemo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMemo.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscMemo.Prp_LblFontSize = 12.0!
        Me.uscMemo.Prp_LblTitle = "メモ"
        Me.uscMemo.Prp_MaxByteLength = 14
        Me.uscMemo.Prp_Text = "12345678901234"
        Me.uscMemo.Size = New System.Drawing.Size(252, 26)
        Me.uscMemo.TabIndex = 1
        '
        'frmBaseEditRyoSave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(625, 706)
        Me.Controls.Add(Me.btnKakuninSkip)
        Me.Controls.Add(Me.uscRyoName)
        Me.Name = "frmBaseEditRyoSave"
        Me.Prp_VisibleBtnRead = False
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.uscRyoName, 0)
        Me.Controls.SetChildIndex(Me.btnKakuninSkip, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents uscRyoriSel As ComCalLib.uscRyoriSel
    Friend WithEvents uscRyoName As ComCalLib.uscComText
    Protected WithEvents btnKakuninSkip As ComCalLib.btnButton
    Friend WithEvents uscMemo As ComCalLib.uscComText
End Class
