<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkSaveMst
    Inherits ComCalLib.frmBaseDkSaveOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseDkSaveMst))
        Me.uscHoliday = New ComCalLib.uscComChk()
        Me.uscAlergy = New ComCalLib.uscComChk()
        Me.uscKijunti = New ComCalLib.uscComChk()
        Me.uscShokuryoKsi = New ComCalLib.uscComChk()
        Me.btnChkOff = New ComCalLib.btnButton()
        Me.btnChkOn = New ComCalLib.btnButton()
        Me.uscGyosya = New ComCalLib.uscComChk()
        Me.uscShnGun = New ComCalLib.uscComChk()
        Me.uscKirikata = New ComCalLib.uscComChk()
        Me.uscSanchi = New ComCalLib.uscComChk()
        Me.uscKoduke = New ComCalLib.uscComChk()
        Me.uscShuho = New ComCalLib.uscComChk()
        Me.uscSiharai = New ComCalLib.uscComChk()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.TabIndex = 16
        '
        'uscFolderName
        '
        Me.uscFolderName.TabIndex = 13
        '
        'uscFolderCreateChk
        '
        Me.uscFolderCreateChk.TabIndex = 14
        '
        'uscComment
        '
        Me.uscComment.TabIndex = 17
        '
        'uscSavePlace
        '
        Me.uscSavePlace.TabIndex = 15
        Me.uscSavePlace.TabStop = False
        '
        'uscProgress
        '
        Me.uscProgress.TabIndex = 18
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 19
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 20
        '
        'uscHoliday
        '
        Me.uscHoliday.BackColor = System.Drawing.Color.Transparent
        Me.uscHoliday.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscHoliday.Location = New System.Drawing.Point(29, 31)
        Me.uscHoliday.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHoliday.Name = "uscHoliday"
        Me.uscHoliday.Prp_Checked = True
        Me.uscHoliday.Prp_ChkTitle = " 休日マスタ"
        Me.uscHoliday.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscHoliday.Prp_LblFontSize = 12.0!
        Me.uscHoliday.Prp_LblTitle = "マスタ選択"
        Me.uscHoliday.Size = New System.Drawing.Size(288, 27)
        Me.uscHoliday.TabIndex = 2
        '
        'uscAlergy
        '
        Me.uscAlergy.BackColor = System.Drawing.Color.Transparent
        Me.uscAlergy.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscAlergy.Location = New System.Drawing.Point(384, 105)
        Me.uscAlergy.Margin = New System.Windows.Forms.Padding(4)
        Me.uscAlergy.Name = "uscAlergy"
        Me.uscAlergy.Prp_Checked = True
        Me.uscAlergy.Prp_ChkTitle = " アレルギー項目マスタ"
        Me.uscAlergy.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscAlergy.Prp_LblFontSize = 12.0!
        Me.uscAlergy.Prp_VisibleLabel = False
        Me.uscAlergy.Size = New System.Drawing.Size(223, 24)
        Me.uscAlergy.TabIndex = 9
        '
        'uscKijunti
        '
        Me.uscKijunti.BackColor = System.Drawing.Color.Transparent
        Me.uscKijunti.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKijunti.Location = New System.Drawing.Point(154, 66)
        Me.uscKijunti.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKijunti.Name = "uscKijunti"
        Me.uscKijunti.Prp_Checked = True
        Me.uscKijunti.Prp_ChkTitle = " 栄養価基準値マスタ"
        Me.uscKijunti.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKijunti.Prp_LblFontSize = 12.0!
        Me.uscKijunti.Prp_VisibleLabel = False
        Me.uscKijunti.Size = New System.Drawing.Size(214, 24)
        Me.uscKijunti.TabIndex = 3
        '
        'uscShokuryoKsi
        '
        Me.uscShokuryoKsi.BackColor = System.Drawing.Color.Transparent
        Me.uscShokuryoKsi.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShokuryoKsi.Location = New System.Drawing.Point(154, 100)
        Me.uscShokuryoKsi.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShokuryoKsi.Name = "uscShokuryoKsi"
        Me.uscShokuryoKsi.Prp_Checked = True
        Me.uscShokuryoKsi.Prp_ChkTitle = " 食品構成マスタ"
        Me.uscShokuryoKsi.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShokuryoKsi.Prp_LblFontSize = 12.0!
        Me.uscShokuryoKsi.Prp_VisibleLabel = False
        Me.uscShokuryoKsi.Size = New System.Drawing.Size(184, 24)
        Me.uscShokuryoKsi.TabIndex = 4
        '
        'btnChkOff
        '
        Me.btnChkOff.BackColor = System.Drawing.Color.Linen
        Me.btnChkOff.BackgroundImage = CType(resources.GetObject("btnChkOff.BackgroundImage"), System.Drawing.Image)
        Me.btnChkOff.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnChkOff.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChkOff.Location = New System.Drawing.Point(50, 166)
        Me.btnChkOff.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnChkOff.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnChkOff.Name = "btnChkOff"
        Me.btnChkOff.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnChkOff.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnChkOff.Size = New System.Drawing.Size(100, 30)
        Me.btnChkOff.TabIndex = 1
        Me.btnChkOff.Text = "全ﾁｪｯｸOFF"
        Me.btnChkOff.UseVisualStyleBackColor = False
        '
        'btnChkOn
        '
        Me.btnChkOn.BackColor = System.Drawing.Color.Linen
        Me.btnChkOn.BackgroundImage = CType(resources.GetObject("btnChkOn.BackgroundImage"), System.Drawing.Image)
        Me.btnChkOn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnChkOn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChkOn.Location = New System.Drawing.Point(50, 130)
        Me.btnChkOn.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnChkOn.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnChkOn.Name = "btnChkOn"
        Me.btnChkOn.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnChkOn.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnChkOn.Size = New System.Drawing.Size(100, 30)
        Me.btnChkOn.TabIndex = 0
        Me.btnChkOn.Text = "全ﾁｪｯｸON"
        Me.btnChkOn.UseVisualStyleBackColor = False
        '
        'uscGyosya
        '
        Me.uscGyosya.BackColor = System.Drawing.Color.Transparent
        Me.uscGyosya.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscGyosya.Location = New System.Drawing.Point(154, 172)
        Me.uscGyosya.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGyosya.Name = "uscGyosya"
        Me.uscGyosya.Prp_Checked = True
        Me.uscGyosya.Prp_ChkTitle = " 業者マスタ"
        Me.uscGyosya.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscGyosya.Prp_LblFontSize = 12.0!
        Me.uscGyosya.Prp_VisibleLabel = False
        Me.uscGyosya.Size = New System.Drawing.Size(184, 24)
        Me.uscGyosya.TabIndex = 6
        '
        'uscShnGun
        '
        Me.uscShnGun.BackColor = System.Drawing.Color.Transparent
        Me.uscShnGun.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShnGun.Location = New System.Drawing.Point(154, 136)
        Me.uscShnGun.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnGun.Name = "uscShnGun"
        Me.uscShnGun.Prp_Checked = True
        Me.uscShnGun.Prp_ChkTitle = " 食品群マスタ"
        Me.uscShnGun.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShnGun.Prp_LblFontSize = 12.0!
        Me.uscShnGun.Prp_VisibleLabel = False
        Me.uscShnGun.Size = New System.Drawing.Size(184, 24)
        Me.uscShnGun.TabIndex = 5
        '
        'uscKirikata
        '
        Me.uscKirikata.BackColor = System.Drawing.Color.Transparent
        Me.uscKirikata.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKirikata.Location = New System.Drawing.Point(384, 34)
        Me.uscKirikata.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKirikata.Name = "uscKirikata"
        Me.uscKirikata.Prp_Checked = True
        Me.uscKirikata.Prp_ChkTitle = " 切り方マスタ"
        Me.uscKirikata.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKirikata.Prp_LblFontSize = 12.0!
        Me.uscKirikata.Prp_VisibleLabel = False
        Me.uscKirikata.Size = New System.Drawing.Size(184, 24)
        Me.uscKirikata.TabIndex = 7
        '
        'uscSanchi
        '
        Me.uscSanchi.BackColor = System.Drawing.Color.Transparent
        Me.uscSanchi.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSanchi.Location = New System.Drawing.Point(384, 69)
        Me.uscSanchi.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSanchi.Name = "uscSanchi"
        Me.uscSanchi.Prp_Checked = True
        Me.uscSanchi.Prp_ChkTitle = " 産地マスタ"
        Me.uscSanchi.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSanchi.Prp_LblFontSize = 12.0!
        Me.uscSanchi.Prp_VisibleLabel = False
        Me.uscSanchi.Size = New System.Drawing.Size(184, 24)
        Me.uscSanchi.TabIndex = 8
        '
        'uscKoduke
        '
        Me.uscKoduke.BackColor = System.Drawing.Color.Transparent
        Me.uscKoduke.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKoduke.Location = New System.Drawing.Point(384, 142)
        Me.uscKoduke.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKoduke.Name = "uscKoduke"
        Me.uscKoduke.Prp_Checked = True
        Me.uscKoduke.Prp_ChkTitle = " 個付単位マスタ"
        Me.uscKoduke.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKoduke.Prp_LblFontSize = 12.0!
        Me.uscKoduke.Prp_VisibleLabel = False
        Me.uscKoduke.Size = New System.Drawing.Size(184, 24)
        Me.uscKoduke.TabIndex = 10
        '
        'uscShuho
        '
        Me.uscShuho.BackColor = System.Drawing.Color.Transparent
        Me.uscShuho.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShuho.Location = New System.Drawing.Point(384, 174)
        Me.uscShuho.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShuho.Name = "uscShuho"
        Me.uscShuho.Prp_Checked = True
        Me.uscShuho.Prp_ChkTitle = " 週報分類マスタ"
        Me.uscShuho.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShuho.Prp_LblFontSize = 12.0!
        Me.uscShuho.Prp_VisibleLabel = False
        Me.uscShuho.Size = New System.Drawing.Size(184, 24)
        Me.uscShuho.TabIndex = 11
        '
        'uscSiharai
        '
        Me.uscSiharai.BackColor = System.Drawing.Color.Transparent
        Me.uscSiharai.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSiharai.Location = New System.Drawing.Point(623, 34)
        Me.uscSiharai.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSiharai.Name = "uscSiharai"
        Me.uscSiharai.Prp_Checked = True
        Me.uscSiharai.Prp_ChkTitle = " 支払分類マスタ"
        Me.uscSiharai.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSiharai.Prp_LblFontSize = 12.0!
        Me.uscSiharai.Prp_VisibleLabel = False
        Me.uscSiharai.Size = New System.Drawing.Size(184, 24)
        Me.uscSiharai.TabIndex = 12
        '
        'frmBaseDkSaveMst
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscSiharai)
        Me.Controls.Add(Me.uscShuho)
        Me.Controls.Add(Me.uscKoduke)
        Me.Controls.Add(Me.uscSanchi)
        Me.Controls.Add(Me.uscKirikata)
        Me.Controls.Add(Me.uscShnGun)
        Me.Controls.Add(Me.uscGyosya)
        Me.Controls.Add(Me.btnChkOff)
        Me.Controls.Add(Me.btnChkOn)
        Me.Controls.Add(Me.uscShokuryoKsi)
        Me.Controls.Add(Me.uscHoliday)
        Me.Controls.Add(Me.uscAlergy)
        Me.Controls.Add(Me.uscKijunti)
        Me.Name = "frmBaseDkSaveMst"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.btnSave, 0)
        Me.Controls.SetChildIndex(Me.uscFolderName, 0)
        Me.Controls.SetChildIndex(Me.uscKijunti, 0)
        Me.Controls.SetChildIndex(Me.uscAlergy, 0)
        Me.Controls.SetChildIndex(Me.uscHoliday, 0)
        Me.Controls.SetChildIndex(Me.uscFolderCreateChk, 0)
        Me.Controls.SetChildIndex(Me.uscSavePlace, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.uscShokuryoKsi, 0)
        Me.Controls.SetChildIndex(Me.btnChkOn, 0)
        Me.Controls.SetChildIndex(Me.btnChkOff, 0)
        Me.Controls.SetChildIndex(Me.uscGyosya, 0)
        Me.Controls.SetChildIndex(Me.uscShnGun, 0)
        Me.Controls.SetChildIndex(Me.uscKirikata, 0)
        Me.Controls.SetChildIndex(Me.uscSanchi, 0)
        Me.Controls.SetChildIndex(Me.uscKoduke, 0)
        Me.Controls.SetChildIndex(Me.uscShuho, 0)
        Me.Controls.SetChildIndex(Me.uscSiharai, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscHoliday As uscComChk
    Protected WithEvents uscAlergy As uscComChk
    Protected WithEvents uscKijunti As uscComChk
    Protected WithEvents uscShokuryoKsi As uscComChk
    Protected WithEvents btnChkOff As btnButton
    Protected WithEvents btnChkOn As btnButton
    Protected WithEvents uscGyosya As uscComChk
    Protected WithEvents uscShnGun As uscComChk
    Protected WithEvents uscKirikata As uscComChk
    Protected WithEvents uscSanchi As uscComChk
    Protected WithEvents uscKoduke As uscComChk
    Protected WithEvents uscShuho As uscComChk
    Protected WithEvents uscSiharai As uscComChk
End Class
