<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditEiyo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditEiyo))
        Me.btnMoveTop = New ComCalLib.btnButton()
        Me.btnMoveBottom = New ComCalLib.btnButton()
        Me.btnMoveDown = New ComCalLib.btnButton()
        Me.btnMoveUp = New ComCalLib.btnButton()
        Me.lblEiyoka = New ComCalLib.lblCornerLabel()
        Me.lblSelList = New ComCalLib.lblCornerLabel()
        Me.uscMeishouCmb = New ComCalLib.uscComCmb()
        Me.lblSelMaxSu = New ComCalLib.lblLabel()
        Me.spdListEiyo = New ComCalLib.uscEiyokaList()
        Me.uscEiyoList = New ComCalLib.uscEiyokaList()
        Me.spdListSelect = New ComCalLib.uscComList()
        Me.btnInit = New ComCalLib.btnButton()
        Me.btnClear = New ComCalLib.btnButton()
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.spdListSelect)
        Me.pnlEdit.Controls.Add(Me.spdListEiyo)
        Me.pnlEdit.Controls.Add(Me.lblSelMaxSu)
        Me.pnlEdit.Controls.Add(Me.lblSelList)
        Me.pnlEdit.Controls.Add(Me.lblEiyoka)
        Me.pnlEdit.Controls.Add(Me.btnMoveDown)
        Me.pnlEdit.Controls.Add(Me.btnMoveUp)
        Me.pnlEdit.Controls.Add(Me.btnMoveBottom)
        Me.pnlEdit.Controls.Add(Me.btnMoveTop)
        Me.pnlEdit.TabIndex = 3
        '
        'btnUpdate
        '
        Me.btnUpdate.TabIndex = 4
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(566, -300)
        Me.btnRead.Text = "読　込(未使用)"
        Me.btnRead.Visible = False
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 5
        '
        'btnMoveTop
        '
        Me.btnMoveTop.BackgroundImage = CType(resources.GetObject("btnMoveTop.BackgroundImage"), System.Drawing.Image)
        Me.btnMoveTop.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMoveTop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMoveTop.Location = New System.Drawing.Point(728, 508)
        Me.btnMoveTop.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnMoveTop.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnMoveTop.Name = "btnMoveTop"
        Me.btnMoveTop.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnMoveTop.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnMoveTop.Size = New System.Drawing.Size(120, 30)
        Me.btnMoveTop.TabIndex = 5
        Me.btnMoveTop.Text = "先頭"
        Me.btnMoveTop.UseVisualStyleBackColor = True
        '
        'btnMoveBottom
        '
        Me.btnMoveBottom.BackgroundImage = CType(resources.GetObject("btnMoveBottom.BackgroundImage"), System.Drawing.Image)
        Me.btnMoveBottom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMoveBottom.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMoveBottom.Location = New System.Drawing.Point(860, 508)
        Me.btnMoveBottom.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnMoveBottom.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnMoveBottom.Name = "btnMoveBottom"
        Me.btnMoveBottom.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnMoveBottom.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnMoveBottom.Size = New System.Drawing.Size(120, 30)
        Me.btnMoveBottom.TabIndex = 6
        Me.btnMoveBottom.Text = "末尾"
        Me.btnMoveBottom.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        Me.btnMoveDown.BackgroundImage = CType(resources.GetObject("btnMoveDown.BackgroundImage"), System.Drawing.Image)
        Me.btnMoveDown.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMoveDown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMoveDown.Location = New System.Drawing.Point(860, 472)
        Me.btnMoveDown.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnMoveDown.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnMoveDown.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnMoveDown.Size = New System.Drawing.Size(120, 30)
        Me.btnMoveDown.TabIndex = 4
        Me.btnMoveDown.Text = "一つ後"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.BackgroundImage = CType(resources.GetObject("btnMoveUp.BackgroundImage"), System.Drawing.Image)
        Me.btnMoveUp.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMoveUp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMoveUp.Location = New System.Drawing.Point(728, 472)
        Me.btnMoveUp.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnMoveUp.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnMoveUp.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnMoveUp.Size = New System.Drawing.Size(120, 30)
        Me.btnMoveUp.TabIndex = 3
        Me.btnMoveUp.Text = "一つ前"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'lblEiyoka
        '
        Me.lblEiyoka.BackColor = System.Drawing.Color.Transparent
        Me.lblEiyoka.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblEiyoka.ForeColor = System.Drawing.Color.White
        Me.lblEiyoka.Location = New System.Drawing.Point(21, 9)
        Me.lblEiyoka.Name = "lblEiyoka"
        Me.lblEiyoka.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.lblEiyoka.Size = New System.Drawing.Size(121, 26)
        Me.lblEiyoka.TabIndex = 110
        Me.lblEiyoka.Text = "栄養項目"
        Me.lblEiyoka.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSelList
        '
        Me.lblSelList.BackColor = System.Drawing.Color.Transparent
        Me.lblSelList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblSelList.ForeColor = System.Drawing.Color.White
        Me.lblSelList.Location = New System.Drawing.Point(710, 9)
        Me.lblSelList.Name = "lblSelList"
        Me.lblSelList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.lblSelList.Size = New System.Drawing.Size(285, 26)
        Me.lblSelList.TabIndex = 111
        Me.lblSelList.Text = "選択済項目"
        Me.lblSelList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscMeishouCmb
        '
        Me.uscMeishouCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscMeishouCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscMeishouCmb.Location = New System.Drawing.Point(21, 37)
        Me.uscMeishouCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMeishouCmb.Name = "uscMeishouCmb"
        Me.uscMeishouCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.any
        Me.uscMeishouCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscMeishouCmb.Prp_LblFontSize = 12.0!
        Me.uscMeishouCmb.Prp_LblTitle = "名　称"
        Me.uscMeishouCmb.Size = New System.Drawing.Size(561, 27)
        Me.uscMeishouCmb.TabIndex = 0
        '
        'lblSelMaxSu
        '
        Me.lblSelMaxSu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSelMaxSu.ForeColor = System.Drawing.Color.Black
        Me.lblSelMaxSu.Location = New System.Drawing.Point(525, 14)
        Me.lblSelMaxSu.Name = "lblSelMaxSu"
        Me.lblSelMaxSu.Size = New System.Drawing.Size(163, 21)
        Me.lblSelMaxSu.TabIndex = 112
        Me.lblSelMaxSu.Text = "選択可能項目数:"
        '
        'spdListEiyo
        '
        Me.spdListEiyo.BackColor = System.Drawing.Color.Transparent
        Me.spdListEiyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdListEiyo.Location = New System.Drawing.Point(15, 38)
        Me.spdListEiyo.Margin = New System.Windows.Forms.Padding(4)
        Me.spdListEiyo.Name = "spdListEiyo"
        Me.spdListEiyo.Prp_ColCnt = 3
        Me.spdListEiyo.Prp_ColWidth1 = 30
        Me.spdListEiyo.Prp_ColWidth2 = 195
        Me.spdListEiyo.Prp_ColWidth3 = 0
        Me.spdListEiyo.Prp_ColWidth4 = 0
        Me.spdListEiyo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdListEiyo.Prp_LblFontSize = 12.0!
        Me.spdListEiyo.Prp_LstPtn = ComCalLib.clsEnum.e_eiyoka_sel_kind.eiyoka_sel
        Me.spdListEiyo.Prp_RowCnt = 20
        Me.spdListEiyo.Prp_VisibleLabel = False
        Me.spdListEiyo.Size = New System.Drawing.Size(680, 505)
        Me.spdListEiyo.TabIndex = 1
        '
        'uscEiyoList
        '
        Me.uscEiyoList.BackColor = System.Drawing.Color.Transparent
        Me.uscEiyoList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEiyoList.Location = New System.Drawing.Point(13, 46)
        Me.uscEiyoList.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEiyoList.Name = "uscEiyoList"
        Me.uscEiyoList.Prp_ColCnt = 3
        Me.uscEiyoList.Prp_ColWidth1 = 30
        Me.uscEiyoList.Prp_ColWidth2 = 195
        Me.uscEiyoList.Prp_ColWidth3 = 0
        Me.uscEiyoList.Prp_ColWidth4 = 0
        Me.uscEiyoList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEiyoList.Prp_LblFontSize = 12.0!
        Me.uscEiyoList.Prp_LstPtn = ComCalLib.clsEnum.e_eiyoka_sel_kind.eiyoka_sel
        Me.uscEiyoList.Prp_RowCnt = 20
        Me.uscEiyoList.Prp_VisibleLabel = False
        Me.uscEiyoList.Size = New System.Drawing.Size(755, 497)
        Me.uscEiyoList.TabIndex = 113
        '
        'spdListSelect
        '
        Me.spdListSelect.BackColor = System.Drawing.Color.Transparent
        Me.spdListSelect.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdListSelect.Location = New System.Drawing.Point(710, 38)
        Me.spdListSelect.Margin = New System.Windows.Forms.Padding(4)
        Me.spdListSelect.Name = "spdListSelect"
        Me.spdListSelect.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdListSelect.Size = New System.Drawing.Size(285, 425)
        Me.spdListSelect.TabIndex = 2
        '
        'btnInit
        '
        Me.btnInit.BackgroundImage = CType(resources.GetObject("btnInit.BackgroundImage"), System.Drawing.Image)
        Me.btnInit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInit.Location = New System.Drawing.Point(725, 50)
        Me.btnInit.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnInit.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnInit.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnInit.Size = New System.Drawing.Size(120, 30)
        Me.btnInit.TabIndex = 1
        Me.btnInit.Text = "初期値に戻す"
        Me.btnInit.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.BackgroundImage = CType(resources.GetObject("btnClear.BackgroundImage"), System.Drawing.Image)
        Me.btnClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClear.Location = New System.Drawing.Point(858, 50)
        Me.btnClear.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnClear.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnClear.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnClear.Size = New System.Drawing.Size(120, 30)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "一覧クリア"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'frmBaseEditEiyo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnInit)
        Me.Controls.Add(Me.uscMeishouCmb)
        Me.Name = "frmBaseEditEiyo"
        Me.Prp_VisibleBtnRead = False
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.uscMeishouCmb, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnInit, 0)
        Me.Controls.SetChildIndex(Me.btnClear, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#Region "宣言"
    Friend WithEvents lblSelList As ComCalLib.lblCornerLabel
    Friend WithEvents lblEiyoka As ComCalLib.lblCornerLabel
    Friend WithEvents btnMoveDown As ComCalLib.btnButton
    Friend WithEvents btnMoveUp As ComCalLib.btnButton
    Friend WithEvents btnMoveBottom As ComCalLib.btnButton
    Friend WithEvents btnMoveTop As ComCalLib.btnButton
    Protected WithEvents lblSelMaxSu As ComCalLib.lblLabel
    Protected WithEvents uscMeishouCmb As ComCalLib.uscComCmb
    Protected WithEvents spdListEiyo As ComCalLib.uscEiyokaList
    Protected WithEvents uscEiyoList As ComCalLib.uscEiyokaList
    Protected WithEvents spdListSelect As ComCalLib.uscComList
    Friend WithEvents btnInit As btnButton
    Friend WithEvents btnClear As btnButton
#End Region
End Class
