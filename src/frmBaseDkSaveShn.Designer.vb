<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkSaveShn
    Inherits frmBaseDkSaveOrg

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
        Me.GrpGroupBox1 = New ComCalLib.grpGroupBox()
        Me.uscSaveSitei = New ComCalLib.uscRadioGrpEx()
        Me.uscShnCode = New ComCalLib.uscShnCodeFromTo()
        Me.lblGuide2 = New ComCalLib.lblLabel()
        Me.GrpGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.TabIndex = 4
        '
        'uscFolderName
        '
        Me.uscFolderName.TabIndex = 1
        '
        'uscFolderCreateChk
        '
        Me.uscFolderCreateChk.TabIndex = 2
        '
        'uscComment
        '
        Me.uscComment.TabIndex = 5
        '
        'uscSavePlace
        '
        Me.uscSavePlace.TabIndex = 3
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 6
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 7
        '
        'GrpGroupBox1
        '
        Me.GrpGroupBox1.Controls.Add(Me.lblGuide2)
        Me.GrpGroupBox1.Controls.Add(Me.uscSaveSitei)
        Me.GrpGroupBox1.Controls.Add(Me.uscShnCode)
        Me.GrpGroupBox1.Location = New System.Drawing.Point(26, 27)
        Me.GrpGroupBox1.Name = "GrpGroupBox1"
        Me.GrpGroupBox1.Size = New System.Drawing.Size(952, 175)
        Me.GrpGroupBox1.TabIndex = 0
        Me.GrpGroupBox1.TabStop = False
        Me.GrpGroupBox1.Text = "保存対象指定"
        '
        'uscSaveSitei
        '
        Me.uscSaveSitei.BackColor = System.Drawing.Color.Transparent
        Me.uscSaveSitei.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSaveSitei.Location = New System.Drawing.Point(13, 23)
        Me.uscSaveSitei.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSaveSitei.Name = "uscSaveSitei"
        Me.uscSaveSitei.Prp_BtnSize = New System.Drawing.Size(160, 50)
        Me.uscSaveSitei.Prp_BtnTitle1 = "食品コード指定"
        Me.uscSaveSitei.Prp_BtnTitle2 = ""
        Me.uscSaveSitei.Prp_BtnTitle3 = "全ての食品"
        Me.uscSaveSitei.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSaveSitei.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSaveSitei.Prp_LblFontSize = 12.0!
        Me.uscSaveSitei.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscSaveSitei.Prp_VisibleLabel = False
        Me.uscSaveSitei.Size = New System.Drawing.Size(197, 150)
        Me.uscSaveSitei.TabIndex = 0
        '
        'uscShnCode
        '
        Me.uscShnCode.BackColor = System.Drawing.Color.Transparent
        Me.uscShnCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShnCode.Location = New System.Drawing.Point(218, 36)
        Me.uscShnCode.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShnCode.Name = "uscShnCode"
        Me.uscShnCode.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscShnCode.Prp_LblFontSize = 12.0!
        Me.uscShnCode.Prp_VisibleEda = False
        Me.uscShnCode.Prp_VisibleLabel = False
        Me.uscShnCode.Size = New System.Drawing.Size(519, 68)
        Me.uscShnCode.TabIndex = 1
        '
        'lblGuide2
        '
        Me.lblGuide2.ForeColor = System.Drawing.Color.Blue
        Me.lblGuide2.Location = New System.Drawing.Point(54, 121)
        Me.lblGuide2.Name = "lblGuide2"
        Me.lblGuide2.Size = New System.Drawing.Size(499, 26)
        Me.lblGuide2.TabIndex = 8
        Me.lblGuide2.Text = "※再利用時に、再利用先に存在する食品は全て入れ替わります"
        Me.lblGuide2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmBaseDkSaveShn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.GrpGroupBox1)
        Me.Name = "frmBaseDkSaveShn"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.uscSavePlace, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnSave, 0)
        Me.Controls.SetChildIndex(Me.uscFolderName, 0)
        Me.Controls.SetChildIndex(Me.uscFolderCreateChk, 0)
        Me.Controls.SetChildIndex(Me.GrpGroupBox1, 0)
        Me.GrpGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GrpGroupBox1 As ComCalLib.grpGroupBox
    Protected WithEvents uscSaveSitei As ComCalLib.uscRadioGrpEx
    Friend WithEvents uscShnCode As ComCalLib.uscShnCodeFromTo
    Protected WithEvents lblGuide2 As ComCalLib.lblLabel
End Class
