<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditAllergySet
    Inherits ComCalLib.frmBaseEditOrg

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditAllergySet))
        Me.uscMeishouCmb = New ComCalLib.uscComCmb()
        Me.uscEiyoList = New ComCalLib.uscEiyokaList()
        Me.btnInit = New ComCalLib.btnButton()
        Me.spdList = New ComCalLib.uscComList()
        Me.spdListSelect = New ComCalLib.uscComList()
        Me.btnClear = New ComCalLib.btnButton()
        Me.lblSelMaxSu = New ComCalLib.lblLabel()
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.spdListSelect)
        Me.pnlEdit.Controls.Add(Me.spdList)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 62)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 585)
        Me.pnlEdit.TabIndex = 3
        '
        'btnUpdate
        '
        Me.btnUpdate.TabIndex = 4
        '
        'btnRead
        '
        Me.btnRead.Text = "読　込(未使用)"
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 5
        '
        'uscMeishouCmb
        '
        Me.uscMeishouCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscMeishouCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscMeishouCmb.Location = New System.Drawing.Point(13, 30)
        Me.uscMeishouCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscMeishouCmb.Name = "uscMeishouCmb"
        Me.uscMeishouCmb.Prp_LblTitle = "名　称"
        Me.uscMeishouCmb.Size = New System.Drawing.Size(535, 27)
        Me.uscMeishouCmb.TabIndex = 0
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
        Me.uscEiyoList.Prp_LstPtn = ComCalLib.clsEnum.e_eiyoka_sel_kind.eiyoka_sel
        Me.uscEiyoList.Prp_RowCnt = 20
        Me.uscEiyoList.Prp_VisibleLabel = False
        Me.uscEiyoList.Size = New System.Drawing.Size(755, 497)
        Me.uscEiyoList.TabIndex = 113
        '
        'btnInit
        '
        Me.btnInit.BackgroundImage = CType(resources.GetObject("btnInit.BackgroundImage"), System.Drawing.Image)
        Me.btnInit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInit.Location = New System.Drawing.Point(760, 34)
        Me.btnInit.MaximumSize = New System.Drawing.Size(120, 27)
        Me.btnInit.MinimumSize = New System.Drawing.Size(120, 27)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h27
        Me.btnInit.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnInit.Size = New System.Drawing.Size(120, 27)
        Me.btnInit.TabIndex = 1
        Me.btnInit.Text = "初期値に戻す"
        Me.btnInit.UseVisualStyleBackColor = True
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(13, 2)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Size = New System.Drawing.Size(764, 580)
        Me.spdList.TabIndex = 113
        '
        'spdListSelect
        '
        Me.spdListSelect.BackColor = System.Drawing.Color.Transparent
        Me.spdListSelect.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdListSelect.Location = New System.Drawing.Point(785, 2)
        Me.spdListSelect.Margin = New System.Windows.Forms.Padding(4)
        Me.spdListSelect.Name = "spdListSelect"
        Me.spdListSelect.Size = New System.Drawing.Size(219, 564)
        Me.spdListSelect.TabIndex = 114
        '
        'btnClear
        '
        Me.btnClear.BackgroundImage = CType(resources.GetObject("btnClear.BackgroundImage"), System.Drawing.Image)
        Me.btnClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClear.Location = New System.Drawing.Point(884, 33)
        Me.btnClear.MaximumSize = New System.Drawing.Size(120, 27)
        Me.btnClear.MinimumSize = New System.Drawing.Size(120, 27)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h27
        Me.btnClear.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnClear.Size = New System.Drawing.Size(120, 27)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "一覧クリア"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'lblSelMaxSu
        '
        Me.lblSelMaxSu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSelMaxSu.ForeColor = System.Drawing.Color.Black
        Me.lblSelMaxSu.Location = New System.Drawing.Point(573, 42)
        Me.lblSelMaxSu.Name = "lblSelMaxSu"
        Me.lblSelMaxSu.Size = New System.Drawing.Size(181, 21)
        Me.lblSelMaxSu.TabIndex = 126
        Me.lblSelMaxSu.Text = "選択可能項目数:"
        '
        'frmBaseEditAllergySet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblSelMaxSu)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnInit)
        Me.Controls.Add(Me.uscMeishouCmb)
        Me.Name = "frmBaseEditAllergySet"
        Me.Controls.SetChildIndex(Me.uscMeishouCmb, 0)
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.lblStsMsg, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnInit, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.btnClear, 0)
        Me.Controls.SetChildIndex(Me.lblSelMaxSu, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents uscMeishouCmb As ComCalLib.uscComCmb
    Protected WithEvents uscEiyoList As ComCalLib.uscEiyokaList
    Friend WithEvents btnInit As ComCalLib.btnButton
    Public WithEvents spdList As ComCalLib.uscComList
    Protected WithEvents spdListSelect As ComCalLib.uscComList
    Friend WithEvents btnClear As ComCalLib.btnButton
    Protected WithEvents lblSelMaxSu As ComCalLib.lblLabel
End Class
