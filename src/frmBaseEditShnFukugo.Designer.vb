<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditShnFukugo
    Inherits frmBaseEditOrgTl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditShnFukugo))
        Me.uscNyuryokuRdo = New ComCalLib.uscComRadioGrp()
        Me.uscJyuryoNum = New ComCalLib.uscComNum()
        Me.btnDelete = New ComCalLib.btnButton()
        Me.spdList = New ComCalLib.uscComList()
        Me.uscShnNm = New ComCalLib.uscComText()
        Me.uscKbnRdo = New ComCalLib.uscComRadioGrp()
        Me.uscTotalRituNum = New ComCalLib.uscComNum()
        Me.GrpShn = New ComCalLib.grpGroupBox()
        Me.uscShnCode = New ComCalLib.uscShnCode()
        Me.pnlEdit.SuspendLayout()
        Me.GrpShn.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.uscKbnRdo)
        Me.pnlEdit.Controls.Add(Me.spdList)
        Me.pnlEdit.Controls.Add(Me.uscTotalRituNum)
        Me.pnlEdit.Controls.Add(Me.uscJyuryoNum)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 159)
        Me.pnlEdit.Size = New System.Drawing.Size(702, 483)
        Me.pnlEdit.TabIndex = 1
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(294, 650)
        Me.btnUpdate.TabIndex = 2
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(-300, -300)
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(550, 649)
        Me.btnEnd.TabIndex = 4
        '
        'uscNyuryokuRdo
        '
        Me.uscNyuryokuRdo.BackColor = System.Drawing.Color.Transparent
        Me.uscNyuryokuRdo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscNyuryokuRdo.Location = New System.Drawing.Point(395, 21)
        Me.uscNyuryokuRdo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscNyuryokuRdo.Name = "uscNyuryokuRdo"
        Me.uscNyuryokuRdo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscNyuryokuRdo.Prp_LblFontSize = 12.0!
        Me.uscNyuryokuRdo.Prp_LblTitle = "入力方法"
        Me.uscNyuryokuRdo.Prp_rdoCount = 2
        Me.uscNyuryokuRdo.Prp_rdoPtn = ComCalLib.clsEnum.e_com_size.small_midium
        Me.uscNyuryokuRdo.Prp_rdoTitle1 = "重量"
        Me.uscNyuryokuRdo.Prp_rdoTitle2 = "率"
        Me.uscNyuryokuRdo.Size = New System.Drawing.Size(268, 29)
        Me.uscNyuryokuRdo.TabIndex = 2
        '
        'uscJyuryoNum
        '
        Me.uscJyuryoNum.BackColor = System.Drawing.Color.Transparent
        Me.uscJyuryoNum.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscJyuryoNum.Location = New System.Drawing.Point(26, 7)
        Me.uscJyuryoNum.Margin = New System.Windows.Forms.Padding(4)
        Me.uscJyuryoNum.Name = "uscJyuryoNum"
        Me.uscJyuryoNum.Prp_DecimalPlaces = 2
        Me.uscJyuryoNum.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscJyuryoNum.Prp_LblFontSize = 12.0!
        Me.uscJyuryoNum.Prp_LblTani = "ｇ"
        Me.uscJyuryoNum.Prp_LblTitle = "製品重量"
        Me.uscJyuryoNum.Prp_MaxValue = New Decimal(New Integer() {999999, 0, 0, 131072})
        Me.uscJyuryoNum.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscJyuryoNum.Prp_Text = "0.00"
        Me.uscJyuryoNum.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscJyuryoNum.Size = New System.Drawing.Size(253, 27)
        Me.uscJyuryoNum.TabIndex = 0
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.LightBlue
        Me.btnDelete.BackgroundImage = CType(resources.GetObject("btnDelete.BackgroundImage"), System.Drawing.Image)
        Me.btnDelete.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(422, 650)
        Me.btnDelete.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnDelete.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnDelete.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnDelete.Size = New System.Drawing.Size(120, 40)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "削　除"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(95, 44)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList.Size = New System.Drawing.Size(521, 404)
        Me.spdList.TabIndex = 2
        '
        'uscShnNm
        '
        Me.uscShnNm.BackColor = System.Drawing.Color.Transparent
        Me.uscShnNm.Enabled = False
        Me.uscShnNm.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnNm.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscShnNm.Location = New System.Drawing.Point(14, 57)
        Me.uscShnNm.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnNm.Name = "uscShnNm"
        Me.uscShnNm.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShnNm.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscShnNm.Prp_LblFontSize = 10.0!
        Me.uscShnNm.Prp_LblTitle = "食品名(呼び名)"
        Me.uscShnNm.Size = New System.Drawing.Size(424, 26)
        Me.uscShnNm.TabIndex = 1
        '
        'uscKbnRdo
        '
        Me.uscKbnRdo.BackColor = System.Drawing.Color.Transparent
        Me.uscKbnRdo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKbnRdo.Location = New System.Drawing.Point(307, 7)
        Me.uscKbnRdo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKbnRdo.Name = "uscKbnRdo"
        Me.uscKbnRdo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKbnRdo.Prp_LblFontSize = 12.0!
        Me.uscKbnRdo.Prp_LblTitle = "複合食品区分"
        Me.uscKbnRdo.Prp_rdoCount = 3
        Me.uscKbnRdo.Prp_rdoPtn = ComCalLib.clsEnum.e_com_size.small_midium
        Me.uscKbnRdo.Prp_rdoSelectedIdx = 3
        Me.uscKbnRdo.Prp_rdoTitle1 = "パン"
        Me.uscKbnRdo.Prp_rdoTitle2 = "麺"
        Me.uscKbnRdo.Prp_rdoTitle3 = "その他"
        Me.uscKbnRdo.Size = New System.Drawing.Size(382, 29)
        Me.uscKbnRdo.TabIndex = 1
        '
        'uscTotalRituNum
        '
        Me.uscTotalRituNum.BackColor = System.Drawing.Color.Transparent
        Me.uscTotalRituNum.Enabled = False
        Me.uscTotalRituNum.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscTotalRituNum.Location = New System.Drawing.Point(421, 453)
        Me.uscTotalRituNum.Margin = New System.Windows.Forms.Padding(4)
        Me.uscTotalRituNum.Name = "uscTotalRituNum"
        Me.uscTotalRituNum.Prp_DecimalPlaces = 2
        Me.uscTotalRituNum.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscTotalRituNum.Prp_LblFontSize = 12.0!
        Me.uscTotalRituNum.Prp_LblTani = "％"
        Me.uscTotalRituNum.Prp_LblTitle = "合　計"
        Me.uscTotalRituNum.Prp_MaxValue = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me.uscTotalRituNum.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscTotalRituNum.Prp_Text = "0.00"
        Me.uscTotalRituNum.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscTotalRituNum.Size = New System.Drawing.Size(227, 27)
        Me.uscTotalRituNum.TabIndex = 3
        '
        'GrpShn
        '
        Me.GrpShn.Controls.Add(Me.uscShnCode)
        Me.GrpShn.Controls.Add(Me.uscShnNm)
        Me.GrpShn.Controls.Add(Me.uscNyuryokuRdo)
        Me.GrpShn.Location = New System.Drawing.Point(12, 65)
        Me.GrpShn.Name = "GrpShn"
        Me.GrpShn.Size = New System.Drawing.Size(677, 93)
        Me.GrpShn.TabIndex = 0
        Me.GrpShn.TabStop = False
        '
        'uscShnCode
        '
        Me.uscShnCode.BackColor = System.Drawing.Color.Transparent
        Me.uscShnCode.Enabled = False
        Me.uscShnCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnCode.Location = New System.Drawing.Point(14, 19)
        Me.uscShnCode.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnCode.Name = "uscShnCode"
        Me.uscShnCode.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShnCode.Prp_LblFontSize = 12.0!
        Me.uscShnCode.Prp_LblTitle = "食品コード"
        Me.uscShnCode.Prp_uscEdaValue = "_"
        Me.uscShnCode.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscShnCode.Size = New System.Drawing.Size(327, 30)
        Me.uscShnCode.TabIndex = 3
        '
        'frmBaseEditShnFukugo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(702, 706)
        Me.Controls.Add(Me.GrpShn)
        Me.Controls.Add(Me.btnDelete)
        Me.Name = "frmBaseEditShnFukugo"
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.GrpShn, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.GrpShn.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents uscNyuryokuRdo As ComCalLib.uscComRadioGrp
    Protected WithEvents uscJyuryoNum As ComCalLib.uscComNum
    Protected WithEvents uscTotalRituNum As ComCalLib.uscComNum
    Friend WithEvents GrpShn As ComCalLib.grpGroupBox
    Protected WithEvents btnDelete As ComCalLib.btnButton
    Protected WithEvents spdList As ComCalLib.uscComList
    Protected WithEvents uscShnNm As ComCalLib.uscComText
    Protected WithEvents uscKbnRdo As ComCalLib.uscComRadioGrp
    Protected WithEvents uscShnCode As ComCalLib.uscShnCode

End Class
