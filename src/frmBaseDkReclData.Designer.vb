<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkReclData
    Inherits ComCalLib.frmBaseDkReclOrg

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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseDkReclData))
		Me.grpUwagakiGen = New ComCalLib.grpGroupBox
		Me.uscReclObj = New ComCalLib.uscRadioGrpEx
		Me.uscReclPic = New ComCalLib.uscRadioGrpEx
		Me.uscObjSystem = New ComCalLib.uscComChk
		Me.btnChkOff = New ComCalLib.btnButton
		Me.btnChkOn = New ComCalLib.btnButton
		Me.uscObjKon1 = New ComCalLib.uscComChk
		Me.uscObjGen = New ComCalLib.uscComChk
		Me.uscObjRyo = New ComCalLib.uscComChk
		Me.uscObjMst = New ComCalLib.uscComChk
		Me.LblCornerLabel1 = New ComCalLib.lblCornerLabel
		Me.uscObjKon2 = New ComCalLib.uscComChk
		Me.uscObjKon4 = New ComCalLib.uscComChk
		Me.uscObjKon3 = New ComCalLib.uscComChk
		Me.uscObjKon5 = New ComCalLib.uscComChk
		Me.lblReclChkGuide = New ComCalLib.lblLabel
		Me.grpRecl.SuspendLayout()
		Me.grpUwagakiGen.SuspendLayout()
		Me.SuspendLayout()
		'
		'grpRecl
		'
		Me.grpRecl.Controls.Add(Me.lblReclChkGuide)
		Me.grpRecl.Controls.Add(Me.uscObjKon5)
		Me.grpRecl.Controls.Add(Me.uscObjKon4)
		Me.grpRecl.Controls.Add(Me.uscObjKon3)
		Me.grpRecl.Controls.Add(Me.uscObjKon2)
		Me.grpRecl.Controls.Add(Me.LblCornerLabel1)
		Me.grpRecl.Controls.Add(Me.uscObjKon1)
		Me.grpRecl.Controls.Add(Me.uscObjGen)
		Me.grpRecl.Controls.Add(Me.uscObjRyo)
		Me.grpRecl.Controls.Add(Me.uscObjMst)
		Me.grpRecl.Controls.Add(Me.btnChkOff)
		Me.grpRecl.Controls.Add(Me.btnChkOn)
		Me.grpRecl.Controls.Add(Me.uscObjSystem)
		Me.grpRecl.Location = New System.Drawing.Point(21, 285)
		Me.grpRecl.Size = New System.Drawing.Size(972, 249)
		Me.grpRecl.TabIndex = 4
		'
		'btnExec
		'
		Me.btnExec.TabIndex = 5
		'
		'btnEnd
		'
		Me.btnEnd.TabIndex = 6
		'
		'grpUwagakiGen
		'
		Me.grpUwagakiGen.Controls.Add(Me.uscReclObj)
		Me.grpUwagakiGen.Controls.Add(Me.uscReclPic)
		Me.grpUwagakiGen.Location = New System.Drawing.Point(21, 138)
		Me.grpUwagakiGen.Name = "grpUwagakiGen"
		Me.grpUwagakiGen.Size = New System.Drawing.Size(972, 113)
		Me.grpUwagakiGen.TabIndex = 3
		Me.grpUwagakiGen.TabStop = False
		Me.grpUwagakiGen.Text = "再利用オプション"
		'
		'uscReclObj
		'
		Me.uscReclObj.BackColor = System.Drawing.Color.Transparent
		Me.uscReclObj.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscReclObj.Location = New System.Drawing.Point(12, 67)
		Me.uscReclObj.Margin = New System.Windows.Forms.Padding(4)
		Me.uscReclObj.Name = "uscReclObj"
		Me.uscReclObj.Prp_BtnSize = New System.Drawing.Size(120, 23)
		Me.uscReclObj.Prp_BtnTitle1 = "全て"
		Me.uscReclObj.Prp_BtnTitle2 = "個々に指定"
		Me.uscReclObj.Prp_BtnTitle3 = ""
		Me.uscReclObj.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscReclObj.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscReclObj.Prp_LblFontSize = 12.0!
		Me.uscReclObj.Prp_LblTitle = "再利用先"
		Me.uscReclObj.Prp_SpaceSize = New System.Drawing.Size(0, 0)
		Me.uscReclObj.Size = New System.Drawing.Size(409, 28)
		Me.uscReclObj.TabIndex = 2
		'
		'uscReclPic
		'
		Me.uscReclPic.BackColor = System.Drawing.Color.Transparent
		Me.uscReclPic.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscReclPic.Location = New System.Drawing.Point(12, 28)
		Me.uscReclPic.Margin = New System.Windows.Forms.Padding(4)
		Me.uscReclPic.Name = "uscReclPic"
		Me.uscReclPic.Prp_BtnSize = New System.Drawing.Size(120, 23)
		Me.uscReclPic.Prp_BtnTitle1 = "しない"
		Me.uscReclPic.Prp_BtnTitle2 = "する"
		Me.uscReclPic.Prp_BtnTitle3 = ""
		Me.uscReclPic.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscReclPic.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscReclPic.Prp_LblFontSize = 12.0!
		Me.uscReclPic.Prp_LblTitle = "画像再利用"
		Me.uscReclPic.Prp_SpaceSize = New System.Drawing.Size(0, 0)
		Me.uscReclPic.Size = New System.Drawing.Size(409, 28)
		Me.uscReclPic.TabIndex = 0
		'
		'uscObjSystem
		'
		Me.uscObjSystem.BackColor = System.Drawing.Color.Transparent
		Me.uscObjSystem.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjSystem.Location = New System.Drawing.Point(138, 35)
		Me.uscObjSystem.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjSystem.Name = "uscObjSystem"
		Me.uscObjSystem.Prp_Checked = True
		Me.uscObjSystem.Prp_ChkTitle = " システム設定（学校・基準値・etc）"
		Me.uscObjSystem.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjSystem.Prp_LblFontSize = 12.0!
		Me.uscObjSystem.Prp_LblTitle = "対象選択"
		Me.uscObjSystem.Prp_VisibleLabel = False
		Me.uscObjSystem.Size = New System.Drawing.Size(323, 29)
		Me.uscObjSystem.TabIndex = 3
		'
		'btnChkOff
		'
		Me.btnChkOff.BackColor = System.Drawing.Color.Linen
		Me.btnChkOff.BackgroundImage = CType(resources.GetObject("btnChkOff.BackgroundImage"), System.Drawing.Image)
		Me.btnChkOff.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.btnChkOff.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnChkOff.Location = New System.Drawing.Point(29, 180)
		Me.btnChkOff.MaximumSize = New System.Drawing.Size(100, 30)
		Me.btnChkOff.MinimumSize = New System.Drawing.Size(100, 30)
		Me.btnChkOff.Name = "btnChkOff"
		Me.btnChkOff.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
		Me.btnChkOff.Prp_GrdEndColor = System.Drawing.Color.White
		Me.btnChkOff.Size = New System.Drawing.Size(100, 30)
		Me.btnChkOff.TabIndex = 2
		Me.btnChkOff.Text = "全ﾁｪｯｸOFF"
		Me.btnChkOff.UseVisualStyleBackColor = False
		'
		'btnChkOn
		'
		Me.btnChkOn.BackColor = System.Drawing.Color.Linen
		Me.btnChkOn.BackgroundImage = CType(resources.GetObject("btnChkOn.BackgroundImage"), System.Drawing.Image)
		Me.btnChkOn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.btnChkOn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnChkOn.Location = New System.Drawing.Point(29, 144)
		Me.btnChkOn.MaximumSize = New System.Drawing.Size(100, 30)
		Me.btnChkOn.MinimumSize = New System.Drawing.Size(100, 30)
		Me.btnChkOn.Name = "btnChkOn"
		Me.btnChkOn.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
		Me.btnChkOn.Prp_GrdEndColor = System.Drawing.Color.White
		Me.btnChkOn.Size = New System.Drawing.Size(100, 30)
		Me.btnChkOn.TabIndex = 1
		Me.btnChkOn.Text = "全ﾁｪｯｸON"
		Me.btnChkOn.UseVisualStyleBackColor = False
		'
		'uscObjKon1
		'
		Me.uscObjKon1.BackColor = System.Drawing.Color.Transparent
		Me.uscObjKon1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjKon1.Location = New System.Drawing.Point(469, 36)
		Me.uscObjKon1.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjKon1.Name = "uscObjKon1"
		Me.uscObjKon1.Prp_Checked = True
		Me.uscObjKon1.Prp_ChkTitle = " 献立（学校No.1）"
		Me.uscObjKon1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjKon1.Prp_LblFontSize = 12.0!
		Me.uscObjKon1.Prp_VisibleLabel = False
		Me.uscObjKon1.Size = New System.Drawing.Size(331, 24)
		Me.uscObjKon1.TabIndex = 7
		'
		'uscObjGen
		'
		Me.uscObjGen.BackColor = System.Drawing.Color.Transparent
		Me.uscObjGen.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjGen.Location = New System.Drawing.Point(138, 140)
		Me.uscObjGen.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjGen.Name = "uscObjGen"
		Me.uscObjGen.Prp_Checked = True
		Me.uscObjGen.Prp_ChkTitle = " 献立原案"
		Me.uscObjGen.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjGen.Prp_LblFontSize = 12.0!
		Me.uscObjGen.Prp_VisibleLabel = False
		Me.uscObjGen.Size = New System.Drawing.Size(184, 24)
		Me.uscObjGen.TabIndex = 6
		'
		'uscObjRyo
		'
		Me.uscObjRyo.BackColor = System.Drawing.Color.Transparent
		Me.uscObjRyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjRyo.Location = New System.Drawing.Point(138, 105)
		Me.uscObjRyo.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjRyo.Name = "uscObjRyo"
		Me.uscObjRyo.Prp_Checked = True
		Me.uscObjRyo.Prp_ChkTitle = " 料理マスタ"
		Me.uscObjRyo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjRyo.Prp_LblFontSize = 12.0!
		Me.uscObjRyo.Prp_VisibleLabel = False
		Me.uscObjRyo.Size = New System.Drawing.Size(184, 24)
		Me.uscObjRyo.TabIndex = 5
		'
		'uscObjMst
		'
		Me.uscObjMst.BackColor = System.Drawing.Color.Transparent
		Me.uscObjMst.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjMst.Location = New System.Drawing.Point(138, 70)
		Me.uscObjMst.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjMst.Name = "uscObjMst"
		Me.uscObjMst.Prp_Checked = True
		Me.uscObjMst.Prp_ChkTitle = " マスタ（食品・業者・切り方・etc）"
		Me.uscObjMst.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjMst.Prp_LblFontSize = 12.0!
		Me.uscObjMst.Prp_VisibleLabel = False
		Me.uscObjMst.Size = New System.Drawing.Size(323, 24)
		Me.uscObjMst.TabIndex = 4
		'
		'LblCornerLabel1
		'
		Me.LblCornerLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
		Me.LblCornerLabel1.ForeColor = System.Drawing.Color.White
		Me.LblCornerLabel1.Location = New System.Drawing.Point(11, 36)
		Me.LblCornerLabel1.Name = "LblCornerLabel1"
		Me.LblCornerLabel1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.LblCornerLabel1.Size = New System.Drawing.Size(120, 28)
		Me.LblCornerLabel1.TabIndex = 23
		Me.LblCornerLabel1.Text = "対象選択"
		Me.LblCornerLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'uscObjKon2
		'
		Me.uscObjKon2.BackColor = System.Drawing.Color.Transparent
		Me.uscObjKon2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjKon2.Location = New System.Drawing.Point(469, 70)
		Me.uscObjKon2.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjKon2.Name = "uscObjKon2"
		Me.uscObjKon2.Prp_Checked = True
		Me.uscObjKon2.Prp_ChkTitle = " 献立（学校No.2）"
		Me.uscObjKon2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjKon2.Prp_LblFontSize = 12.0!
		Me.uscObjKon2.Prp_VisibleLabel = False
		Me.uscObjKon2.Size = New System.Drawing.Size(184, 24)
		Me.uscObjKon2.TabIndex = 8
		'
		'uscObjKon4
		'
		Me.uscObjKon4.BackColor = System.Drawing.Color.Transparent
		Me.uscObjKon4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjKon4.Location = New System.Drawing.Point(469, 140)
		Me.uscObjKon4.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjKon4.Name = "uscObjKon4"
		Me.uscObjKon4.Prp_Checked = True
		Me.uscObjKon4.Prp_ChkTitle = " 献立（学校No.4）"
		Me.uscObjKon4.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjKon4.Prp_LblFontSize = 12.0!
		Me.uscObjKon4.Prp_VisibleLabel = False
		Me.uscObjKon4.Size = New System.Drawing.Size(184, 24)
		Me.uscObjKon4.TabIndex = 10
		'
		'uscObjKon3
		'
		Me.uscObjKon3.BackColor = System.Drawing.Color.Transparent
		Me.uscObjKon3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjKon3.Location = New System.Drawing.Point(469, 105)
		Me.uscObjKon3.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjKon3.Name = "uscObjKon3"
		Me.uscObjKon3.Prp_Checked = True
		Me.uscObjKon3.Prp_ChkTitle = " 献立（学校No.3）"
		Me.uscObjKon3.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjKon3.Prp_LblFontSize = 12.0!
		Me.uscObjKon3.Prp_VisibleLabel = False
		Me.uscObjKon3.Size = New System.Drawing.Size(184, 24)
		Me.uscObjKon3.TabIndex = 9
		'
		'uscObjKon5
		'
		Me.uscObjKon5.BackColor = System.Drawing.Color.Transparent
		Me.uscObjKon5.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.uscObjKon5.Location = New System.Drawing.Point(469, 175)
		Me.uscObjKon5.Margin = New System.Windows.Forms.Padding(4)
		Me.uscObjKon5.Name = "uscObjKon5"
		Me.uscObjKon5.Prp_Checked = True
		Me.uscObjKon5.Prp_ChkTitle = " 献立（学校No.5）"
		Me.uscObjKon5.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
		Me.uscObjKon5.Prp_LblFontSize = 12.0!
		Me.uscObjKon5.Prp_VisibleLabel = False
		Me.uscObjKon5.Size = New System.Drawing.Size(184, 24)
		Me.uscObjKon5.TabIndex = 11
		'
		'lblReclChkGuide
		'
		Me.lblReclChkGuide.ForeColor = System.Drawing.Color.Blue
		Me.lblReclChkGuide.Location = New System.Drawing.Point(487, 212)
		Me.lblReclChkGuide.Name = "lblReclChkGuide"
		Me.lblReclChkGuide.Size = New System.Drawing.Size(372, 26)
		Me.lblReclChkGuide.TabIndex = 28
		Me.lblReclChkGuide.Text = "※「献立」には、食数・発注情報も含みます。"
		Me.lblReclChkGuide.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'frmBaseDkReclData
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.ClientSize = New System.Drawing.Size(1016, 706)
		Me.Controls.Add(Me.grpUwagakiGen)
		Me.Name = "frmBaseDkReclData"
		Me.Controls.SetChildIndex(Me.btnExec, 0)
		Me.Controls.SetChildIndex(Me.uscProgress, 0)
		Me.Controls.SetChildIndex(Me.btnRecl, 0)
		Me.Controls.SetChildIndex(Me.btnEnd, 0)
		Me.Controls.SetChildIndex(Me.ucpRecl, 0)
		Me.Controls.SetChildIndex(Me.uscComment, 0)
		Me.Controls.SetChildIndex(Me.grpRecl, 0)
		Me.Controls.SetChildIndex(Me.grpUwagakiGen, 0)
		Me.grpRecl.ResumeLayout(False)
		Me.grpUwagakiGen.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents grpUwagakiGen As ComCalLib.grpGroupBox
	Protected WithEvents uscReclPic As uscRadioGrpEx
	Protected WithEvents uscObjSystem As uscComChk
	Protected WithEvents btnChkOff As ComCalLib.btnButton
    Protected WithEvents btnChkOn As ComCalLib.btnButton
	Protected WithEvents uscObjKon5 As uscComChk
	Protected WithEvents uscObjKon4 As uscComChk
	Protected WithEvents uscObjKon3 As uscComChk
	Protected WithEvents uscObjKon2 As uscComChk
	Friend WithEvents LblCornerLabel1 As lblCornerLabel
	Protected WithEvents uscObjKon1 As uscComChk
	Protected WithEvents uscObjGen As uscComChk
	Protected WithEvents uscObjRyo As uscComChk
	Protected WithEvents uscObjMst As uscComChk
    Protected WithEvents lblReclChkGuide As ComCalLib.lblLabel
	Protected WithEvents uscReclObj As uscRadioGrpEx
End Class
