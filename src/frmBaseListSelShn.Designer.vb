<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseListSelShn
    Inherits ComCalLib.frmBaseListSelOrg

    'Form は、コンポーネント一覧に後処理を実行するために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseListSelShn))
        Me.trvShnGnA = New System.Windows.Forms.TreeView()
        Me.lblShnGn = New ComCalLib.lblCornerLabel()
        Me.trvShnGnB = New System.Windows.Forms.TreeView()
        Me.uscShnCd = New ComCalLib.uscShnCode()
        Me.uscName = New ComCalLib.uscComText()
        Me.chkUseFlg = New ComCalLib.uscComChk()
        Me.uscKanriCd = New ComCalLib.uscComText()
        Me.btbButtonNew = New ComCalLib.btnButton()
        Me.SuspendLayout()
        '
        'lblCnt
        '
        Me.lblCnt.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCnt.Location = New System.Drawing.Point(461, 634)
        Me.lblCnt.Size = New System.Drawing.Size(155, 22)
        Me.lblCnt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(458, 78)
        Me.spdList.Size = New System.Drawing.Size(547, 544)
        Me.spdList.TabIndex = 6
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(860, 650)
        Me.btnEnd.TabIndex = 8
        '
        'trvShnGnA
        '
        Me.trvShnGnA.ItemHeight = 23
        Me.trvShnGnA.Location = New System.Drawing.Point(4, 78)
        Me.trvShnGnA.Name = "trvShnGnA"
        Me.trvShnGnA.Size = New System.Drawing.Size(225, 543)
        Me.trvShnGnA.TabIndex = 4
        '
        'lblShnGn
        '
        Me.lblShnGn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblShnGn.ForeColor = System.Drawing.Color.White
        Me.lblShnGn.Location = New System.Drawing.Point(5, 46)
        Me.lblShnGn.Name = "lblShnGn"
        Me.lblShnGn.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.lblShnGn.Size = New System.Drawing.Size(120, 26)
        Me.lblShnGn.TabIndex = 104
        Me.lblShnGn.Text = "食 品 群"
        Me.lblShnGn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trvShnGnB
        '
        Me.trvShnGnB.ItemHeight = 23
        Me.trvShnGnB.Location = New System.Drawing.Point(230, 78)
        Me.trvShnGnB.Name = "trvShnGnB"
        Me.trvShnGnB.Size = New System.Drawing.Size(225, 543)
        Me.trvShnGnB.TabIndex = 5
        '
        'uscShnCd
        '
        Me.uscShnCd.BackColor = System.Drawing.Color.Transparent
        Me.uscShnCd.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscShnCd.Location = New System.Drawing.Point(723, 13)
        Me.uscShnCd.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnCd.Name = "uscShnCd"
        Me.uscShnCd.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShnCd.Prp_LblFontSize = 12.0!
        Me.uscShnCd.Prp_LblTitle = "食品コード"
        Me.uscShnCd.Prp_uscEdaValue = "_"
        Me.uscShnCd.Prp_VisibleEda = False
        Me.uscShnCd.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscShnCd.Size = New System.Drawing.Size(286, 28)
        Me.uscShnCd.TabIndex = 1
        '
        'uscName
        '
        Me.uscName.BackColor = System.Drawing.Color.Transparent
        Me.uscName.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscName.Location = New System.Drawing.Point(457, 44)
        Me.uscName.Margin = New System.Windows.Forms.Padding(4)
        Me.uscName.Name = "uscName"
        Me.uscName.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscName.Prp_ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.uscName.Prp_LblFontSize = 12.0!
        Me.uscName.Prp_LblTitle = "呼び名"
        Me.uscName.Prp_MaxByteLength = 26
        Me.uscName.Prp_Text = "12345678901234567890123456"
        Me.uscName.Size = New System.Drawing.Size(359, 26)
        Me.uscName.TabIndex = 2
        '
        'chkUseFlg
        '
        Me.chkUseFlg.BackColor = System.Drawing.Color.Transparent
        Me.chkUseFlg.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUseFlg.Location = New System.Drawing.Point(830, 44)
        Me.chkUseFlg.Margin = New System.Windows.Forms.Padding(4)
        Me.chkUseFlg.Name = "chkUseFlg"
        Me.chkUseFlg.Prp_ChkTitle = "お気に入り"
        Me.chkUseFlg.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.chkUseFlg.Prp_LblFontSize = 12.0!
        Me.chkUseFlg.Prp_VisibleLabel = False
        Me.chkUseFlg.Size = New System.Drawing.Size(161, 26)
        Me.chkUseFlg.TabIndex = 3
        '
        'uscKanriCd
        '
        Me.uscKanriCd.BackColor = System.Drawing.Color.Transparent
        Me.uscKanriCd.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscKanriCd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.uscKanriCd.Location = New System.Drawing.Point(457, 13)
        Me.uscKanriCd.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKanriCd.Name = "uscKanriCd"
        Me.uscKanriCd.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKanriCd.Prp_ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.uscKanriCd.Prp_LblFontSize = 12.0!
        Me.uscKanriCd.Prp_LblTitle = "管理コード"
        Me.uscKanriCd.Prp_MaxByteLength = 8
        Me.uscKanriCd.Prp_Text = "12345678"
        Me.uscKanriCd.Size = New System.Drawing.Size(249, 26)
        Me.uscKanriCd.TabIndex = 0
        '
        'btbButtonNew
        '
        Me.btbButtonNew.BackColor = System.Drawing.Color.Linen
        Me.btbButtonNew.BackgroundImage = CType(resources.GetObject("btbButtonNew.BackgroundImage"), System.Drawing.Image)
        Me.btbButtonNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btbButtonNew.Location = New System.Drawing.Point(730, 650)
        Me.btbButtonNew.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btbButtonNew.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btbButtonNew.Name = "btbButtonNew"
        Me.btbButtonNew.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btbButtonNew.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btbButtonNew.Size = New System.Drawing.Size(120, 40)
        Me.btbButtonNew.TabIndex = 7
        Me.btbButtonNew.Text = "新規作成"
        Me.btbButtonNew.UseVisualStyleBackColor = False
        '
        'frmBaseListSelShn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.btbButtonNew)
        Me.Controls.Add(Me.uscKanriCd)
        Me.Controls.Add(Me.uscName)
        Me.Controls.Add(Me.chkUseFlg)
        Me.Controls.Add(Me.uscShnCd)
        Me.Controls.Add(Me.trvShnGnB)
        Me.Controls.Add(Me.lblShnGn)
        Me.Controls.Add(Me.trvShnGnA)
        Me.Name = "frmBaseListSelShn"
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.trvShnGnA, 0)
        Me.Controls.SetChildIndex(Me.lblShnGn, 0)
        Me.Controls.SetChildIndex(Me.trvShnGnB, 0)
        Me.Controls.SetChildIndex(Me.uscShnCd, 0)
        Me.Controls.SetChildIndex(Me.chkUseFlg, 0)
        Me.Controls.SetChildIndex(Me.uscName, 0)
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.uscKanriCd, 0)
        Me.Controls.SetChildIndex(Me.btbButtonNew, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents trvShnGnA As System.Windows.Forms.TreeView
    Protected WithEvents lblShnGn As ComCalLib.lblCornerLabel
    Protected WithEvents trvShnGnB As System.Windows.Forms.TreeView
    Protected WithEvents uscShnCd As ComCalLib.uscShnCode
    Protected WithEvents uscName As ComCalLib.uscComText
    Protected WithEvents chkUseFlg As ComCalLib.uscComChk
    Protected WithEvents btbButtonNew As ComCalLib.btnButton
    Protected WithEvents uscKanriCd As ComCalLib.uscComText

End Class
