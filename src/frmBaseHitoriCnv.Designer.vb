<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseHitoriCnv
    Inherits ComCalLib.frmBaseOrgSub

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseHitoriCnv))
        Me.lblComment1 = New ComCalLib.lblLabel()
        Me.lblComment2 = New ComCalLib.lblLabel()
        Me.lblComment3 = New ComCalLib.lblLabel()
        Me.LblLabel1 = New ComCalLib.lblLabel()
        Me.grpCnv = New ComCalLib.grpGroupBox()
        Me.btnInit = New ComCalLib.btnButton()
        Me.uscRiruRyo = New ComCalLib.uscComNum()
        Me.uscRiruAll = New ComCalLib.uscComNum()
        Me.uscRdoCnv = New ComCalLib.uscRadioGrpEx()
        Me.spdList = New ComCalLib.uscComList()
        Me.lblRyo = New ComCalLib.lblCornerLabel()
        Me.grpCnv.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(120, 455)
        Me.btnExecute.TabIndex = 2
        Me.btnExecute.Text = "反　映"
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(246, 455)
        Me.btnEnd.TabIndex = 3
        Me.btnEnd.Text = "閉じる"
        '
        'lblComment1
        '
        Me.lblComment1.Location = New System.Drawing.Point(173, 9)
        Me.lblComment1.Name = "lblComment1"
        Me.lblComment1.Size = New System.Drawing.Size(109, 23)
        Me.lblComment1.TabIndex = 102
        Me.lblComment1.Text = "一人分量ｇ"
        '
        'lblComment2
        '
        Me.lblComment2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment2.Location = New System.Drawing.Point(259, 9)
        Me.lblComment2.Name = "lblComment2"
        Me.lblComment2.Size = New System.Drawing.Size(23, 23)
        Me.lblComment2.TabIndex = 103
        Me.lblComment2.Text = "×"
        '
        'lblComment3
        '
        Me.lblComment3.ForeColor = System.Drawing.Color.Red
        Me.lblComment3.Location = New System.Drawing.Point(288, 9)
        Me.lblComment3.Name = "lblComment3"
        Me.lblComment3.Size = New System.Drawing.Size(92, 23)
        Me.lblComment3.TabIndex = 104
        Me.lblComment3.Text = "乗率（倍）"
        '
        'LblLabel1
        '
        Me.LblLabel1.ForeColor = System.Drawing.Color.Red
        Me.LblLabel1.Location = New System.Drawing.Point(19, 420)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(296, 23)
        Me.LblLabel1.TabIndex = 106
        Me.LblLabel1.Text = "※個付食品には乗率は反映されません"
        '
        'grpCnv
        '
        Me.grpCnv.Controls.Add(Me.btnInit)
        Me.grpCnv.Controls.Add(Me.uscRiruRyo)
        Me.grpCnv.Controls.Add(Me.uscRiruAll)
        Me.grpCnv.Controls.Add(Me.uscRdoCnv)
        Me.grpCnv.Location = New System.Drawing.Point(12, 33)
        Me.grpCnv.Name = "grpCnv"
        Me.grpCnv.Size = New System.Drawing.Size(354, 79)
        Me.grpCnv.TabIndex = 0
        Me.grpCnv.TabStop = False
        Me.grpCnv.Text = "変換単位"
        '
        'btnInit
        '
        Me.btnInit.BackgroundImage = CType(resources.GetObject("btnInit.BackgroundImage"), System.Drawing.Image)
        Me.btnInit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInit.Location = New System.Drawing.Point(248, 49)
        Me.btnInit.MaximumSize = New System.Drawing.Size(100, 25)
        Me.btnInit.MinimumSize = New System.Drawing.Size(100, 25)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h25
        Me.btnInit.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnInit.Size = New System.Drawing.Size(100, 25)
        Me.btnInit.TabIndex = 3
        Me.btnInit.Text = "初期値設定"
        Me.btnInit.UseVisualStyleBackColor = True
        '
        'uscRiruRyo
        '
        Me.uscRiruRyo.BackColor = System.Drawing.Color.Transparent
        Me.uscRiruRyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRiruRyo.Location = New System.Drawing.Point(179, 48)
        Me.uscRiruRyo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRiruRyo.Name = "uscRiruRyo"
        Me.uscRiruRyo.Prp_DecimalPlaces = 2
        Me.uscRiruRyo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRiruRyo.Prp_LblFontSize = 12.0!
        Me.uscRiruRyo.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 131072})
        Me.uscRiruRyo.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscRiruRyo.Prp_Text = "1.00"
        Me.uscRiruRyo.Prp_Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscRiruRyo.Prp_VisibleLabel = False
        Me.uscRiruRyo.Size = New System.Drawing.Size(72, 25)
        Me.uscRiruRyo.TabIndex = 2
        '
        'uscRiruAll
        '
        Me.uscRiruAll.BackColor = System.Drawing.Color.Transparent
        Me.uscRiruAll.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscRiruAll.Location = New System.Drawing.Point(179, 18)
        Me.uscRiruAll.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRiruAll.Name = "uscRiruAll"
        Me.uscRiruAll.Prp_DecimalPlaces = 2
        Me.uscRiruAll.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRiruAll.Prp_LblFontSize = 12.0!
        Me.uscRiruAll.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 131072})
        Me.uscRiruAll.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscRiruAll.Prp_Text = "1.00"
        Me.uscRiruAll.Prp_Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscRiruAll.Prp_VisibleLabel = False
        Me.uscRiruAll.Size = New System.Drawing.Size(72, 25)
        Me.uscRiruAll.TabIndex = 1
        '
        'uscRdoCnv
        '
        Me.uscRdoCnv.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoCnv.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoCnv.Location = New System.Drawing.Point(0, 18)
        Me.uscRdoCnv.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoCnv.Name = "uscRdoCnv"
        Me.uscRdoCnv.Prp_BtnSize = New System.Drawing.Size(170, 22)
        Me.uscRdoCnv.Prp_BtnTitle1 = "献立全体"
        Me.uscRdoCnv.Prp_BtnTitle2 = "料理毎に設定"
        Me.uscRdoCnv.Prp_BtnTitle3 = ""
        Me.uscRdoCnv.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRdoCnv.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscRdoCnv.Prp_LblFontSize = 12.0!
        Me.uscRdoCnv.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoCnv.Prp_VisibleLabel = False
        Me.uscRdoCnv.Size = New System.Drawing.Size(197, 54)
        Me.uscRdoCnv.TabIndex = 0
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(12, 148)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList.Size = New System.Drawing.Size(354, 264)
        Me.spdList.TabIndex = 1
        '
        'lblRyo
        '
        Me.lblRyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblRyo.ForeColor = System.Drawing.Color.White
        Me.lblRyo.Location = New System.Drawing.Point(12, 121)
        Me.lblRyo.Name = "lblRyo"
        Me.lblRyo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.lblRyo.Size = New System.Drawing.Size(146, 23)
        Me.lblRyo.TabIndex = 109
        Me.lblRyo.Text = "料理毎に設定"
        Me.lblRyo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmBaseHitoriCnv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(380, 516)
        Me.Controls.Add(Me.lblRyo)
        Me.Controls.Add(Me.spdList)
        Me.Controls.Add(Me.grpCnv)
        Me.Controls.Add(Me.LblLabel1)
        Me.Controls.Add(Me.lblComment3)
        Me.Controls.Add(Me.lblComment2)
        Me.Controls.Add(Me.lblComment1)
        Me.Name = "frmBaseHitoriCnv"
        Me.Controls.SetChildIndex(Me.lblComment1, 0)
        Me.Controls.SetChildIndex(Me.btnExecute, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.lblComment2, 0)
        Me.Controls.SetChildIndex(Me.lblComment3, 0)
        Me.Controls.SetChildIndex(Me.LblLabel1, 0)
        Me.Controls.SetChildIndex(Me.grpCnv, 0)
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.lblRyo, 0)
        Me.grpCnv.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents lblComment1 As ComCalLib.lblLabel
    Protected WithEvents lblComment2 As ComCalLib.lblLabel
    Protected WithEvents lblComment3 As ComCalLib.lblLabel
    Protected WithEvents LblLabel1 As ComCalLib.lblLabel
    Protected WithEvents grpCnv As ComCalLib.grpGroupBox
    Protected WithEvents spdList As ComCalLib.uscComList
    Protected WithEvents uscRiruRyo As ComCalLib.uscComNum
    Protected WithEvents uscRiruAll As ComCalLib.uscComNum
    Protected WithEvents uscRdoCnv As ComCalLib.uscRadioGrpEx
    Protected WithEvents lblRyo As ComCalLib.lblCornerLabel
    Protected WithEvents btnInit As ComCalLib.btnButton
End Class
