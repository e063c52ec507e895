<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkReclShn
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
        Me.LblLabel1 = New ComCalLib.lblLabel()
        Me.grpUwagakiGen = New ComCalLib.grpGroupBox()
        Me.lblGuideTani = New ComCalLib.lblLabel()
        Me.uscChkUwagakiShnTani = New ComCalLib.uscComChk()
        Me.uscChkUwagakiShnHac = New ComCalLib.uscComChk()
        Me.lblInfo2 = New ComCalLib.lblLabel()
        Me.lblGuide2 = New ComCalLib.lblLabel()
        Me.uscAlrgyChk = New ComCalLib.uscComChk()
        Me.uscUwagaki = New ComCalLib.uscRadioGrpEx()
        Me.uscSaveObj = New ComCalLib.uscComText()
        Me.lblInfo1 = New ComCalLib.lblLabel()
        Me.grpRecl.SuspendLayout()
        Me.grpUwagakiGen.SuspendLayout()
        Me.SuspendLayout()
        '
        'ucpRecl
        '
        Me.ucpRecl.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        '
        'uscComment
        '
        Me.uscComment.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        '
        'grpRecl
        '
        Me.grpRecl.Controls.Add(Me.LblLabel1)
        Me.grpRecl.Location = New System.Drawing.Point(21, 511)
        Me.grpRecl.Size = New System.Drawing.Size(972, 58)
        Me.grpRecl.TabIndex = 5
        Me.grpRecl.Visible = False
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 6
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 7
        '
        'LblLabel1
        '
        Me.LblLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel1.Location = New System.Drawing.Point(305, 19)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(141, 36)
        Me.LblLabel1.TabIndex = 1
        Me.LblLabel1.Text = "非表示"
        '
        'grpUwagakiGen
        '
        Me.grpUwagakiGen.Controls.Add(Me.lblGuideTani)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiShnTani)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiShnHac)
        Me.grpUwagakiGen.Controls.Add(Me.lblInfo2)
        Me.grpUwagakiGen.Controls.Add(Me.lblGuide2)
        Me.grpUwagakiGen.Controls.Add(Me.uscAlrgyChk)
        Me.grpUwagakiGen.Controls.Add(Me.uscUwagaki)
        Me.grpUwagakiGen.Location = New System.Drawing.Point(21, 190)
        Me.grpUwagakiGen.Name = "grpUwagakiGen"
        Me.grpUwagakiGen.Size = New System.Drawing.Size(972, 204)
        Me.grpUwagakiGen.TabIndex = 4
        Me.grpUwagakiGen.TabStop = False
        Me.grpUwagakiGen.Text = "再利用オプション"
        '
        'lblGuideTani
        '
        Me.lblGuideTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGuideTani.ForeColor = System.Drawing.Color.Blue
        Me.lblGuideTani.Location = New System.Drawing.Point(348, 83)
        Me.lblGuideTani.Name = "lblGuideTani"
        Me.lblGuideTani.Size = New System.Drawing.Size(609, 26)
        Me.lblGuideTani.TabIndex = 106
        Me.lblGuideTani.Text = "※発注単位は「単位設定を再利用する」にチェックした場合に限り再利用されます"
        Me.lblGuideTani.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uscChkUwagakiShnTani
        '
        Me.uscChkUwagakiShnTani.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiShnTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiShnTani.Location = New System.Drawing.Point(174, 57)
        Me.uscChkUwagakiShnTani.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiShnTani.Name = "uscChkUwagakiShnTani"
        Me.uscChkUwagakiShnTani.Prp_ChkTitle = "単位設定を再利用する"
        Me.uscChkUwagakiShnTani.Prp_LblTitle = ""
        Me.uscChkUwagakiShnTani.Prp_VisibleLabel = False
        Me.uscChkUwagakiShnTani.Size = New System.Drawing.Size(224, 26)
        Me.uscChkUwagakiShnTani.TabIndex = 1
        '
        'uscChkUwagakiShnHac
        '
        Me.uscChkUwagakiShnHac.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiShnHac.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiShnHac.Location = New System.Drawing.Point(374, 57)
        Me.uscChkUwagakiShnHac.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiShnHac.Name = "uscChkUwagakiShnHac"
        Me.uscChkUwagakiShnHac.Prp_ChkTitle = "発注設定を再利用する"
        Me.uscChkUwagakiShnHac.Prp_LblTitle = ""
        Me.uscChkUwagakiShnHac.Prp_VisibleLabel = False
        Me.uscChkUwagakiShnHac.Size = New System.Drawing.Size(242, 26)
        Me.uscChkUwagakiShnHac.TabIndex = 2
        '
        'lblInfo2
        '
        Me.lblInfo2.ForeColor = System.Drawing.Color.Blue
        Me.lblInfo2.Location = New System.Drawing.Point(159, 158)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.Size = New System.Drawing.Size(464, 26)
        Me.lblInfo2.TabIndex = 8
        Me.lblInfo2.Text = "※アレルギー項目マスタも同時に入れ替わります"
        Me.lblInfo2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblInfo2.Visible = False
        '
        'lblGuide2
        '
        Me.lblGuide2.ForeColor = System.Drawing.Color.Blue
        Me.lblGuide2.Location = New System.Drawing.Point(158, 132)
        Me.lblGuide2.Name = "lblGuide2"
        Me.lblGuide2.Size = New System.Drawing.Size(782, 26)
        Me.lblGuide2.TabIndex = 7
        Me.lblGuide2.Text = "※保存対象指定が「全ての食品」の場合、またはアレルギー項目マスタが一致している" &
    "場合に指定可能です"
        Me.lblGuide2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uscAlrgyChk
        '
        Me.uscAlrgyChk.BackColor = System.Drawing.Color.Transparent
        Me.uscAlrgyChk.Enabled = False
        Me.uscAlrgyChk.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscAlrgyChk.Location = New System.Drawing.Point(12, 101)
        Me.uscAlrgyChk.Margin = New System.Windows.Forms.Padding(4)
        Me.uscAlrgyChk.Name = "uscAlrgyChk"
        Me.uscAlrgyChk.Prp_ChkTitle = "再利用する"
        Me.uscAlrgyChk.Prp_LblFontSize = 10.0!
        Me.uscAlrgyChk.Prp_LblTitle = "アレルギー食品"
        Me.uscAlrgyChk.Size = New System.Drawing.Size(258, 26)
        Me.uscAlrgyChk.TabIndex = 3
        '
        'uscUwagaki
        '
        Me.uscUwagaki.BackColor = System.Drawing.Color.Transparent
        Me.uscUwagaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscUwagaki.Location = New System.Drawing.Point(12, 29)
        Me.uscUwagaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscUwagaki.Name = "uscUwagaki"
        Me.uscUwagaki.Prp_BtnSize = New System.Drawing.Size(260, 23)
        Me.uscUwagaki.Prp_BtnTitle1 = "登録済の食品を上書きする"
        Me.uscUwagaki.Prp_BtnTitle2 = "未登録の食品のみを追加する"
        Me.uscUwagaki.Prp_BtnTitle3 = "栄養価のみを上書きする"
        Me.uscUwagaki.Prp_LblTitle = "食品再利用"
        Me.uscUwagaki.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscUwagaki.Size = New System.Drawing.Size(945, 28)
        Me.uscUwagaki.TabIndex = 0
        '
        'uscSaveObj
        '
        Me.uscSaveObj.BackColor = System.Drawing.Color.Transparent
        Me.uscSaveObj.Enabled = False
        Me.uscSaveObj.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSaveObj.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSaveObj.Location = New System.Drawing.Point(30, 95)
        Me.uscSaveObj.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSaveObj.Name = "uscSaveObj"
        Me.uscSaveObj.Prp_LblTitle = "保存対象指定"
        Me.uscSaveObj.Size = New System.Drawing.Size(540, 26)
        Me.uscSaveObj.TabIndex = 3
        '
        'lblInfo1
        '
        Me.lblInfo1.ForeColor = System.Drawing.Color.Blue
        Me.lblInfo1.Location = New System.Drawing.Point(159, 125)
        Me.lblInfo1.Name = "lblInfo1"
        Me.lblInfo1.Size = New System.Drawing.Size(758, 26)
        Me.lblInfo1.TabIndex = 9
        Me.lblInfo1.Text = "※保存対象指定が「全ての食品」の場合、再利用先に存在する食品は全て入れ替わります"
        Me.lblInfo1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblInfo1.Visible = False
        '
        'frmBaseDkReclShn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblInfo1)
        Me.Controls.Add(Me.uscSaveObj)
        Me.Controls.Add(Me.grpUwagakiGen)
        Me.Name = "frmBaseDkReclShn"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.ucpRecl, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.grpRecl, 0)
        Me.Controls.SetChildIndex(Me.btnRecl, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.grpUwagakiGen, 0)
        Me.Controls.SetChildIndex(Me.uscSaveObj, 0)
        Me.Controls.SetChildIndex(Me.lblInfo1, 0)
        Me.grpRecl.ResumeLayout(False)
        Me.grpUwagakiGen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblLabel1 As lblLabel
    Friend WithEvents grpUwagakiGen As grpGroupBox
    Friend WithEvents uscSaveObj As uscComText
    Protected WithEvents uscAlrgyChk As uscComChk
    Protected WithEvents uscUwagaki As uscRadioGrpEx
    Protected WithEvents lblGuide2 As lblLabel
    Protected WithEvents lblInfo1 As lblLabel
    Protected WithEvents lblInfo2 As lblLabel
    Protected WithEvents uscChkUwagakiShnTani As uscComChk
    Protected WithEvents uscChkUwagakiShnHac As uscComChk
    Protected WithEvents lblGuideTani As lblLabel
End Class
