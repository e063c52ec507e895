<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkReclMst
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseDkReclMst))
        Me.grpUwagakiGen = New ComCalLib.grpGroupBox()
        Me.uscUwagaki = New ComCalLib.uscRadioGrpEx()
        Me.uscKoduke = New ComCalLib.uscComChk()
        Me.uscSanchi = New ComCalLib.uscComChk()
        Me.uscKirikata = New ComCalLib.uscComChk()
        Me.uscShnGun = New ComCalLib.uscComChk()
        Me.uscGyosya = New ComCalLib.uscComChk()
        Me.btnChkOff = New ComCalLib.btnButton()
        Me.btnChkOn = New ComCalLib.btnButton()
        Me.uscShokuryoKsi = New ComCalLib.uscComChk()
        Me.uscHoliday = New ComCalLib.uscComChk()
        Me.uscAlergy = New ComCalLib.uscComChk()
        Me.uscKijunti = New ComCalLib.uscComChk()
        Me.uscSaveObj = New ComCalLib.txtLengthTxt()
        Me.uscSaveObjTtl = New ComCalLib.lblCornerLabel()
        Me.uscShuho = New ComCalLib.uscComChk()
        Me.uscSiharai = New ComCalLib.uscComChk()
        Me.grpRecl.SuspendLayout()
        Me.grpUwagakiGen.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpRecl
        '
        Me.grpRecl.Controls.Add(Me.uscSiharai)
        Me.grpRecl.Controls.Add(Me.uscShuho)
        Me.grpRecl.Controls.Add(Me.uscKoduke)
        Me.grpRecl.Controls.Add(Me.uscSanchi)
        Me.grpRecl.Controls.Add(Me.uscKirikata)
        Me.grpRecl.Controls.Add(Me.uscShnGun)
        Me.grpRecl.Controls.Add(Me.uscGyosya)
        Me.grpRecl.Controls.Add(Me.btnChkOff)
        Me.grpRecl.Controls.Add(Me.btnChkOn)
        Me.grpRecl.Controls.Add(Me.uscShokuryoKsi)
        Me.grpRecl.Controls.Add(Me.uscHoliday)
        Me.grpRecl.Controls.Add(Me.uscAlergy)
        Me.grpRecl.Controls.Add(Me.uscKijunti)
        Me.grpRecl.Enabled = True
        Me.grpRecl.TabIndex = 5
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 6
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 7
        '
        'grpUwagakiGen
        '
        Me.grpUwagakiGen.Controls.Add(Me.uscUwagaki)
        Me.grpUwagakiGen.Location = New System.Drawing.Point(21, 272)
        Me.grpUwagakiGen.Name = "grpUwagakiGen"
        Me.grpUwagakiGen.Size = New System.Drawing.Size(972, 60)
        Me.grpUwagakiGen.TabIndex = 4
        Me.grpUwagakiGen.TabStop = False
        Me.grpUwagakiGen.Text = "再利用オプション"
        '
        'uscUwagaki
        '
        Me.uscUwagaki.BackColor = System.Drawing.Color.Transparent
        Me.uscUwagaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscUwagaki.Location = New System.Drawing.Point(12, 23)
        Me.uscUwagaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscUwagaki.Name = "uscUwagaki"
        Me.uscUwagaki.Prp_BtnSize = New System.Drawing.Size(120, 23)
        Me.uscUwagaki.Prp_BtnTitle1 = "上書きする"
        Me.uscUwagaki.Prp_BtnTitle2 = "追加のみ"
        Me.uscUwagaki.Prp_BtnTitle3 = ""
        Me.uscUwagaki.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscUwagaki.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscUwagaki.Prp_LblFontSize = 12.0!
        Me.uscUwagaki.Prp_LblTitle = "マスタ再利用"
        Me.uscUwagaki.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscUwagaki.Size = New System.Drawing.Size(409, 28)
        Me.uscUwagaki.TabIndex = 0
        '
        'uscKoduke
        '
        Me.uscKoduke.BackColor = System.Drawing.Color.Transparent
        Me.uscKoduke.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKoduke.Location = New System.Drawing.Point(365, 137)
        Me.uscKoduke.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKoduke.Name = "uscKoduke"
        Me.uscKoduke.Prp_Checked = True
        Me.uscKoduke.Prp_ChkTitle = " 個付単位マスタ"
        Me.uscKoduke.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKoduke.Prp_LblFontSize = 12.0!
        Me.uscKoduke.Prp_VisibleLabel = False
        Me.uscKoduke.Size = New System.Drawing.Size(184, 24)
        Me.uscKoduke.TabIndex = 9
        '
        'uscSanchi
        '
        Me.uscSanchi.BackColor = System.Drawing.Color.Transparent
        Me.uscSanchi.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSanchi.Location = New System.Drawing.Point(365, 64)
        Me.uscSanchi.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSanchi.Name = "uscSanchi"
        Me.uscSanchi.Prp_Checked = True
        Me.uscSanchi.Prp_ChkTitle = " 産地マスタ"
        Me.uscSanchi.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSanchi.Prp_LblFontSize = 12.0!
        Me.uscSanchi.Prp_VisibleLabel = False
        Me.uscSanchi.Size = New System.Drawing.Size(184, 24)
        Me.uscSanchi.TabIndex = 7
        '
        'uscKirikata
        '
        Me.uscKirikata.BackColor = System.Drawing.Color.Transparent
        Me.uscKirikata.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKirikata.Location = New System.Drawing.Point(365, 29)
        Me.uscKirikata.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKirikata.Name = "uscKirikata"
        Me.uscKirikata.Prp_Checked = True
        Me.uscKirikata.Prp_ChkTitle = " 切り方マスタ"
        Me.uscKirikata.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKirikata.Prp_LblFontSize = 12.0!
        Me.uscKirikata.Prp_VisibleLabel = False
        Me.uscKirikata.Size = New System.Drawing.Size(184, 24)
        Me.uscKirikata.TabIndex = 6
        '
        'uscShnGun
        '
        Me.uscShnGun.BackColor = System.Drawing.Color.Transparent
        Me.uscShnGun.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShnGun.Location = New System.Drawing.Point(137, 134)
        Me.uscShnGun.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnGun.Name = "uscShnGun"
        Me.uscShnGun.Prp_Checked = True
        Me.uscShnGun.Prp_ChkTitle = " 食品群マスタ"
        Me.uscShnGun.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShnGun.Prp_LblFontSize = 12.0!
        Me.uscShnGun.Prp_VisibleLabel = False
        Me.uscShnGun.Size = New System.Drawing.Size(184, 24)
        Me.uscShnGun.TabIndex = 4
        '
        'uscGyosya
        '
        Me.uscGyosya.BackColor = System.Drawing.Color.Transparent
        Me.uscGyosya.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscGyosya.Location = New System.Drawing.Point(138, 169)
        Me.uscGyosya.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGyosya.Name = "uscGyosya"
        Me.uscGyosya.Prp_Checked = True
        Me.uscGyosya.Prp_ChkTitle = " 業者マスタ"
        Me.uscGyosya.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscGyosya.Prp_LblFontSize = 12.0!
        Me.uscGyosya.Prp_VisibleLabel = False
        Me.uscGyosya.Size = New System.Drawing.Size(184, 24)
        Me.uscGyosya.TabIndex = 5
        '
        'btnChkOff
        '
        Me.btnChkOff.BackColor = System.Drawing.Color.Linen
        Me.btnChkOff.BackgroundImage = CType(resources.GetObject("btnChkOff.BackgroundImage"), System.Drawing.Image)
        Me.btnChkOff.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnChkOff.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChkOff.Location = New System.Drawing.Point(35, 163)
        Me.btnChkOff.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnChkOff.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnChkOff.Name = "btnChkOff"
        Me.btnChkOff.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnChkOff.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnChkOff.Size = New System.Drawing.Size(100, 30)
        Me.btnChkOff.TabIndex = 11
        Me.btnChkOff.Text = "全ﾁｪｯｸOFF"
        Me.btnChkOff.UseVisualStyleBackColor = False
        '
        'btnChkOn
        '
        Me.btnChkOn.BackColor = System.Drawing.Color.Linen
        Me.btnChkOn.BackgroundImage = CType(resources.GetObject("btnChkOn.BackgroundImage"), System.Drawing.Image)
        Me.btnChkOn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnChkOn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChkOn.Location = New System.Drawing.Point(35, 127)
        Me.btnChkOn.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnChkOn.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnChkOn.Name = "btnChkOn"
        Me.btnChkOn.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnChkOn.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnChkOn.Size = New System.Drawing.Size(100, 30)
        Me.btnChkOn.TabIndex = 10
        Me.btnChkOn.Text = "全ﾁｪｯｸON"
        Me.btnChkOn.UseVisualStyleBackColor = False
        '
        'uscShokuryoKsi
        '
        Me.uscShokuryoKsi.BackColor = System.Drawing.Color.Transparent
        Me.uscShokuryoKsi.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShokuryoKsi.Location = New System.Drawing.Point(137, 97)
        Me.uscShokuryoKsi.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShokuryoKsi.Name = "uscShokuryoKsi"
        Me.uscShokuryoKsi.Prp_Checked = True
        Me.uscShokuryoKsi.Prp_ChkTitle = " 食品構成マスタ"
        Me.uscShokuryoKsi.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShokuryoKsi.Prp_LblFontSize = 12.0!
        Me.uscShokuryoKsi.Prp_VisibleLabel = False
        Me.uscShokuryoKsi.Size = New System.Drawing.Size(184, 24)
        Me.uscShokuryoKsi.TabIndex = 3
        '
        'uscHoliday
        '
        Me.uscHoliday.BackColor = System.Drawing.Color.Transparent
        Me.uscHoliday.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscHoliday.Location = New System.Drawing.Point(12, 28)
        Me.uscHoliday.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHoliday.Name = "uscHoliday"
        Me.uscHoliday.Prp_Checked = True
        Me.uscHoliday.Prp_ChkTitle = " 休日マスタ"
        Me.uscHoliday.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscHoliday.Prp_LblFontSize = 12.0!
        Me.uscHoliday.Prp_LblTitle = "マスタ選択"
        Me.uscHoliday.Size = New System.Drawing.Size(321, 32)
        Me.uscHoliday.TabIndex = 1
        '
        'uscAlergy
        '
        Me.uscAlergy.BackColor = System.Drawing.Color.Transparent
        Me.uscAlergy.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscAlergy.Location = New System.Drawing.Point(365, 100)
        Me.uscAlergy.Margin = New System.Windows.Forms.Padding(4)
        Me.uscAlergy.Name = "uscAlergy"
        Me.uscAlergy.Prp_Checked = True
        Me.uscAlergy.Prp_ChkTitle = " アレルギー項目マスタ"
        Me.uscAlergy.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscAlergy.Prp_LblFontSize = 12.0!
        Me.uscAlergy.Prp_VisibleLabel = False
        Me.uscAlergy.Size = New System.Drawing.Size(221, 24)
        Me.uscAlergy.TabIndex = 8
        '
        'uscKijunti
        '
        Me.uscKijunti.BackColor = System.Drawing.Color.Transparent
        Me.uscKijunti.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKijunti.Location = New System.Drawing.Point(137, 61)
        Me.uscKijunti.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKijunti.Name = "uscKijunti"
        Me.uscKijunti.Prp_Checked = True
        Me.uscKijunti.Prp_ChkTitle = " 栄養価基準値マスタ"
        Me.uscKijunti.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKijunti.Prp_LblFontSize = 12.0!
        Me.uscKijunti.Prp_VisibleLabel = False
        Me.uscKijunti.Size = New System.Drawing.Size(214, 24)
        Me.uscKijunti.TabIndex = 2
        '
        'uscSaveObj
        '
        Me.uscSaveObj.Enabled = False
        Me.uscSaveObj.Location = New System.Drawing.Point(159, 95)
        Me.uscSaveObj.Multiline = True
        Me.uscSaveObj.Name = "uscSaveObj"
        Me.uscSaveObj.Size = New System.Drawing.Size(721, 42)
        Me.uscSaveObj.TabIndex = 3
        '
        'uscSaveObjTtl
        '
        Me.uscSaveObjTtl.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.uscSaveObjTtl.ForeColor = System.Drawing.Color.White
        Me.uscSaveObjTtl.Location = New System.Drawing.Point(30, 95)
        Me.uscSaveObjTtl.Name = "uscSaveObjTtl"
        Me.uscSaveObjTtl.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSaveObjTtl.Size = New System.Drawing.Size(120, 26)
        Me.uscSaveObjTtl.TabIndex = 127
        Me.uscSaveObjTtl.Text = "保存対象指定"
        Me.uscSaveObjTtl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscShuho
        '
        Me.uscShuho.BackColor = System.Drawing.Color.Transparent
        Me.uscShuho.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShuho.Location = New System.Drawing.Point(365, 169)
        Me.uscShuho.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShuho.Name = "uscShuho"
        Me.uscShuho.Prp_Checked = True
        Me.uscShuho.Prp_ChkTitle = " 週報分類マスタ"
        Me.uscShuho.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShuho.Prp_LblFontSize = 12.0!
        Me.uscShuho.Prp_VisibleLabel = False
        Me.uscShuho.Size = New System.Drawing.Size(184, 24)
        Me.uscShuho.TabIndex = 12
        '
        'uscSiharai
        '
        Me.uscSiharai.BackColor = System.Drawing.Color.Transparent
        Me.uscSiharai.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSiharai.Location = New System.Drawing.Point(606, 29)
        Me.uscSiharai.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSiharai.Name = "uscSiharai"
        Me.uscSiharai.Prp_Checked = True
        Me.uscSiharai.Prp_ChkTitle = " 支払分類マスタ"
        Me.uscSiharai.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSiharai.Prp_LblFontSize = 12.0!
        Me.uscSiharai.Prp_VisibleLabel = False
        Me.uscSiharai.Size = New System.Drawing.Size(184, 24)
        Me.uscSiharai.TabIndex = 13
        '
        'frmBaseDkReclMst
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscSaveObjTtl)
        Me.Controls.Add(Me.uscSaveObj)
        Me.Controls.Add(Me.grpUwagakiGen)
        Me.Name = "frmBaseDkReclMst"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.btnRecl, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.ucpRecl, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.grpRecl, 0)
        Me.Controls.SetChildIndex(Me.grpUwagakiGen, 0)
        Me.Controls.SetChildIndex(Me.uscSaveObj, 0)
        Me.Controls.SetChildIndex(Me.uscSaveObjTtl, 0)
        Me.grpRecl.ResumeLayout(False)
        Me.grpUwagakiGen.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grpUwagakiGen As ComCalLib.grpGroupBox
    Protected WithEvents uscUwagaki As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscKoduke As ComCalLib.uscComChk
    Protected WithEvents uscSanchi As ComCalLib.uscComChk
    Protected WithEvents uscKirikata As ComCalLib.uscComChk
    Protected WithEvents uscShnGun As ComCalLib.uscComChk
    Protected WithEvents uscGyosya As ComCalLib.uscComChk
    Protected WithEvents btnChkOff As ComCalLib.btnButton
    Protected WithEvents btnChkOn As ComCalLib.btnButton
    Protected WithEvents uscShokuryoKsi As ComCalLib.uscComChk
    Protected WithEvents uscHoliday As ComCalLib.uscComChk
    Protected WithEvents uscAlergy As ComCalLib.uscComChk
    Protected WithEvents uscKijunti As ComCalLib.uscComChk
    Friend WithEvents uscSaveObj As ComCalLib.txtLengthTxt
    Friend WithEvents uscSaveObjTtl As ComCalLib.lblCornerLabel
    Protected WithEvents uscSiharai As uscComChk
    Protected WithEvents uscShuho As uscComChk
End Class
