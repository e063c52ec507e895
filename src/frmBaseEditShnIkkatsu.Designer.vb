<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditShnIkkatsu
    Inherits ComCalLib.frmBaseEditOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditShnIkkatsu))
        Me.lblMes = New System.Windows.Forms.Label()
        Me.spdList = New ComCalLib.uscComList()
        Me.uscTglBtn = New ComCalLib.uscRadioGrpEx()
        Me.pnlAllergyGuide = New ComCalLib.pnlPanel()
        Me.lblAllergy2 = New ComCalLib.lblLabel()
        Me.lblAllergy1 = New ComCalLib.lblLabel()
        Me.grpSerch = New ComCalLib.grpGroupBox()
        Me.uscShnCode = New ComCalLib.uscShnCode()
        Me.btnAryMst = New ComCalLib.btnButton()
        Me.btnShnNameVisible = New ComCalLib.btnButton()
        Me.spdSel = New ComCalLib.uscComList()
        Me.lblSeiMsg = New ComCalLib.lblLabel()
        Me.pnlAllergyGuide.SuspendLayout
        Me.grpSerch.SuspendLayout
        Me.SuspendLayout
        '
        'pnlEdit
        '
        Me.pnlEdit.Location = New System.Drawing.Point(2, 31)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 10)
        Me.pnlEdit.TabIndex = 2
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(606, 650)
        Me.btnUpdate.TabIndex = 5
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(394, 38)
        Me.btnRead.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnRead.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnRead.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnRead.Size = New System.Drawing.Size(120, 30)
        Me.btnRead.TabIndex = 1
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(730, 650)
        Me.btnSelect.TabIndex = 6
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 7
        '
        'lblMes
        '
        Me.lblMes.AutoSize = true
        Me.lblMes.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.lblMes.ForeColor = System.Drawing.Color.DarkRed
        Me.lblMes.Location = New System.Drawing.Point(33, 70)
        Me.lblMes.Name = "lblMes"
        Me.lblMes.Size = New System.Drawing.Size(487, 15)
        Me.lblMes.TabIndex = 110
        Me.lblMes.Text = "※群のみを指定すると指定した食品群の全ての食品を読み込みます"
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12!)
        Me.spdList.Location = New System.Drawing.Point(13, 97)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList.Size = New System.Drawing.Size(997, 531)
        Me.spdList.TabIndex = 3
        Me.spdList.TabStop = false
        '
        'uscTglBtn
        '
        Me.uscTglBtn.BackColor = System.Drawing.Color.Transparent
        Me.uscTglBtn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.uscTglBtn.Location = New System.Drawing.Point(628, 67)
        Me.uscTglBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscTglBtn.Name = "uscTglBtn"
        Me.uscTglBtn.Prp_BtnEvtRaise = true
        Me.uscTglBtn.Prp_BtnSize = New System.Drawing.Size(120, 30)
        Me.uscTglBtn.Prp_BtnTitle1 = "食品設定"
        Me.uscTglBtn.Prp_BtnTitle2 = "栄養価設定"
        Me.uscTglBtn.Prp_BtnTitle3 = "ｱﾚﾙｷﾞｰ設定"
        Me.uscTglBtn.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscTglBtn.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscTglBtn.Prp_LblFontSize = 12!
        Me.uscTglBtn.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscTglBtn.Prp_TbnMode = true
        Me.uscTglBtn.Prp_VisibleLabel = false
        Me.uscTglBtn.Size = New System.Drawing.Size(390, 29)
        Me.uscTglBtn.TabIndex = 2
        '
        'pnlAllergyGuide
        '
        Me.pnlAllergyGuide.Controls.Add(Me.lblAllergy2)
        Me.pnlAllergyGuide.Controls.Add(Me.lblAllergy1)
        Me.pnlAllergyGuide.Font = New System.Drawing.Font("ＭＳ ゴシック", 12!)
        Me.pnlAllergyGuide.Location = New System.Drawing.Point(13, 646)
        Me.pnlAllergyGuide.Name = "pnlAllergyGuide"
        Me.pnlAllergyGuide.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlAllergyGuide.Size = New System.Drawing.Size(580, 47)
        Me.pnlAllergyGuide.TabIndex = 116
        Me.pnlAllergyGuide.Visible = false
        '
        'lblAllergy2
        '
        Me.lblAllergy2.ForeColor = System.Drawing.Color.Blue
        Me.lblAllergy2.Location = New System.Drawing.Point(8, 24)
        Me.lblAllergy2.Name = "lblAllergy2"
        Me.lblAllergy2.Size = New System.Drawing.Size(560, 19)
        Me.lblAllergy2.TabIndex = 1
        Me.lblAllergy2.Text = "○：アレルギー食品　→　△：コンタミネーション（微量混入）　→　削除"
        '
        'lblAllergy1
        '
        Me.lblAllergy1.ForeColor = System.Drawing.Color.Blue
        Me.lblAllergy1.Location = New System.Drawing.Point(8, 5)
        Me.lblAllergy1.Name = "lblAllergy1"
        Me.lblAllergy1.Size = New System.Drawing.Size(385, 19)
        Me.lblAllergy1.TabIndex = 0
        Me.lblAllergy1.Text = "マウスの左クリックで切り替わります"
        '
        'grpSerch
        '
        Me.grpSerch.Controls.Add(Me.uscShnCode)
        Me.grpSerch.Location = New System.Drawing.Point(13, 26)
        Me.grpSerch.Name = "grpSerch"
        Me.grpSerch.Size = New System.Drawing.Size(533, 65)
        Me.grpSerch.TabIndex = 0
        Me.grpSerch.TabStop = false
        '
        'uscShnCode
        '
        Me.uscShnCode.BackColor = System.Drawing.Color.Transparent
        Me.uscShnCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12!)
        Me.uscShnCode.Location = New System.Drawing.Point(23, 13)
        Me.uscShnCode.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnCode.Name = "uscShnCode"
        Me.uscShnCode.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShnCode.Prp_LblFontSize = 12!
        Me.uscShnCode.Prp_LblTitle = "食品コード"
        Me.uscShnCode.Prp_uscCodeValue = 0
        Me.uscShnCode.Prp_uscEdaValue = "_"
        Me.uscShnCode.Prp_uscGunValue = 0
        Me.uscShnCode.Prp_VisibleEda = false
        Me.uscShnCode.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.visible_right
        Me.uscShnCode.Size = New System.Drawing.Size(359, 30)
        Me.uscShnCode.TabIndex = 0
        '
        'btnAryMst
        '
        Me.btnAryMst.BackColor = System.Drawing.Color.Linen
        Me.btnAryMst.BackgroundImage = CType(resources.GetObject("btnAryMst.BackgroundImage"),System.Drawing.Image)
        Me.btnAryMst.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAryMst.Location = New System.Drawing.Point(890, 31)
        Me.btnAryMst.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnAryMst.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnAryMst.Name = "btnAryMst"
        Me.btnAryMst.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnAryMst.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnAryMst.Size = New System.Drawing.Size(120, 30)
        Me.btnAryMst.TabIndex = 117
        Me.btnAryMst.Text = "ｱﾚﾙｷﾞｰﾏｽﾀ"
        Me.btnAryMst.UseVisualStyleBackColor = false
        Me.btnAryMst.Visible = false
        '
        'btnShnNameVisible
        '
        Me.btnShnNameVisible.BackColor = System.Drawing.Color.Linen
        Me.btnShnNameVisible.BackgroundImage = CType(resources.GetObject("btnShnNameVisible.BackgroundImage"),System.Drawing.Image)
        Me.btnShnNameVisible.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.btnShnNameVisible.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShnNameVisible.Location = New System.Drawing.Point(13, 650)
        Me.btnShnNameVisible.MaximumSize = New System.Drawing.Size(150, 40)
        Me.btnShnNameVisible.MinimumSize = New System.Drawing.Size(150, 40)
        Me.btnShnNameVisible.Name = "btnShnNameVisible"
        Me.btnShnNameVisible.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h40
        Me.btnShnNameVisible.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnShnNameVisible.Size = New System.Drawing.Size(150, 40)
        Me.btnShnNameVisible.TabIndex = 4
        Me.btnShnNameVisible.Text = "食品名(週報用) 列表示"
        Me.btnShnNameVisible.UseVisualStyleBackColor = false
        '
        'spdSel
        '
        Me.spdSel.BackColor = System.Drawing.Color.Transparent
        Me.spdSel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12!)
        Me.spdSel.Location = New System.Drawing.Point(0, 93)
        Me.spdSel.Margin = New System.Windows.Forms.Padding(4)
        Me.spdSel.Name = "spdSel"
        Me.spdSel.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdSel.Size = New System.Drawing.Size(100, 54)
        Me.spdSel.TabIndex = 174
        Me.spdSel.Visible = false
        '
        'lblSeiMsg
        '
        Me.lblSeiMsg.ForeColor = System.Drawing.Color.Blue
        Me.lblSeiMsg.Location = New System.Drawing.Point(12, 654)
        Me.lblSeiMsg.Name = "lblSeiMsg"
        Me.lblSeiMsg.Size = New System.Drawing.Size(385, 19)
        Me.lblSeiMsg.TabIndex = 119
        Me.lblSeiMsg.Text = "※成分表食品の栄養価は変更できません"
        '
        'frmBaseEditShnIkkatsu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8!, 16!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.btnShnNameVisible)
        Me.Controls.Add(Me.spdSel)
        Me.Controls.Add(Me.lblSeiMsg)
        Me.Controls.Add(Me.lblMes)
        Me.Controls.Add(Me.btnAryMst)
        Me.Controls.Add(Me.pnlAllergyGuide)
        Me.Controls.Add(Me.grpSerch)
        Me.Controls.Add(Me.uscTglBtn)
        Me.Controls.Add(Me.spdList)
        Me.Name = "frmBaseEditShnIkkatsu"
        Me.Prp_VisibleBtnRead = true
        Me.Prp_VisibleBtnSelect = true
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.uscTglBtn, 0)
        Me.Controls.SetChildIndex(Me.grpSerch, 0)
        Me.Controls.SetChildIndex(Me.pnlAllergyGuide, 0)
        Me.Controls.SetChildIndex(Me.btnAryMst, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.lblMes, 0)
        Me.Controls.SetChildIndex(Me.lblSeiMsg, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.spdSel, 0)
        Me.Controls.SetChildIndex(Me.btnShnNameVisible, 0)
        Me.pnlAllergyGuide.ResumeLayout(false)
        Me.grpSerch.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents lblMes As System.Windows.Forms.Label
    Friend WithEvents lblAllergy1 As ComCalLib.lblLabel
    Friend WithEvents btnAryMst As ComCalLib.btnButton
    Friend WithEvents btnShnNameVisible As ComCalLib.btnButton
    Protected WithEvents spdSel As ComCalLib.uscComList
    Protected WithEvents spdList As ComCalLib.uscComList
    Protected WithEvents uscTglBtn As ComCalLib.uscRadioGrpEx
    Protected WithEvents pnlAllergyGuide As ComCalLib.pnlPanel
    Protected WithEvents lblAllergy2 As ComCalLib.lblLabel
    Protected WithEvents grpSerch As ComCalLib.grpGroupBox
    Protected WithEvents uscShnCode As ComCalLib.uscShnCode
    Protected WithEvents lblSeiMsg As ComCalLib.lblLabel
End Class
