<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkReclRyo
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
        Me.uscUwagaki = New ComCalLib.uscRadioGrpEx()
        Me.uscUwagakiShn = New ComCalLib.uscRadioGrpEx()
        Me.uscSaveObj = New ComCalLib.uscComText()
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
        Me.grpRecl.Location = New System.Drawing.Point(21, 505)
        Me.grpRecl.Size = New System.Drawing.Size(972, 64)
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
        Me.LblLabel1.Location = New System.Drawing.Point(396, 19)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(141, 36)
        Me.LblLabel1.TabIndex = 2
        Me.LblLabel1.Text = "非表示"
        '
        'grpUwagakiGen
        '
        Me.grpUwagakiGen.Controls.Add(Me.lblGuideTani)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiShnTani)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiShnHac)
        Me.grpUwagakiGen.Controls.Add(Me.uscUwagaki)
        Me.grpUwagakiGen.Controls.Add(Me.uscUwagakiShn)
        Me.grpUwagakiGen.Location = New System.Drawing.Point(21, 230)
        Me.grpUwagakiGen.Name = "grpUwagakiGen"
        Me.grpUwagakiGen.Size = New System.Drawing.Size(972, 145)
        Me.grpUwagakiGen.TabIndex = 4
        Me.grpUwagakiGen.TabStop = False
        Me.grpUwagakiGen.Text = "再利用オプション"
        '
        'lblGuideTani
        '
        Me.lblGuideTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGuideTani.ForeColor = System.Drawing.Color.Blue
        Me.lblGuideTani.Location = New System.Drawing.Point(348, 111)
        Me.lblGuideTani.Name = "lblGuideTani"
        Me.lblGuideTani.Size = New System.Drawing.Size(609, 26)
        Me.lblGuideTani.TabIndex = 12
        Me.lblGuideTani.Text = "※発注単位は「単位設定を再利用する」にチェックした場合に限り再利用されます"
        Me.lblGuideTani.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uscChkUwagakiShnTani
        '
        Me.uscChkUwagakiShnTani.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiShnTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiShnTani.Location = New System.Drawing.Point(182, 85)
        Me.uscChkUwagakiShnTani.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiShnTani.Name = "uscChkUwagakiShnTani"
        Me.uscChkUwagakiShnTani.Prp_ChkTitle = "単位設定を再利用する"
        Me.uscChkUwagakiShnTani.Prp_LblTitle = ""
        Me.uscChkUwagakiShnTani.Prp_VisibleLabel = False
        Me.uscChkUwagakiShnTani.Size = New System.Drawing.Size(224, 26)
        Me.uscChkUwagakiShnTani.TabIndex = 2
        '
        'uscChkUwagakiShnHac
        '
        Me.uscChkUwagakiShnHac.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiShnHac.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiShnHac.Location = New System.Drawing.Point(382, 85)
        Me.uscChkUwagakiShnHac.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiShnHac.Name = "uscChkUwagakiShnHac"
        Me.uscChkUwagakiShnHac.Prp_ChkTitle = "発注設定を再利用する"
        Me.uscChkUwagakiShnHac.Prp_LblTitle = ""
        Me.uscChkUwagakiShnHac.Prp_VisibleLabel = False
        Me.uscChkUwagakiShnHac.Size = New System.Drawing.Size(242, 26)
        Me.uscChkUwagakiShnHac.TabIndex = 3
        '
        'uscUwagaki
        '
        Me.uscUwagaki.BackColor = System.Drawing.Color.Transparent
        Me.uscUwagaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscUwagaki.Location = New System.Drawing.Point(12, 23)
        Me.uscUwagaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscUwagaki.Name = "uscUwagaki"
        Me.uscUwagaki.Prp_BtnSize = New System.Drawing.Size(260, 23)
        Me.uscUwagaki.Prp_BtnTitle1 = "未登録の料理のみを追加する"
        Me.uscUwagaki.Prp_BtnTitle2 = "登録済の料理を上書きする"
        Me.uscUwagaki.Prp_BtnTitle3 = "個々に確認する"
        Me.uscUwagaki.Prp_LblTitle = "料理再利用"
        Me.uscUwagaki.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscUwagaki.Size = New System.Drawing.Size(953, 28)
        Me.uscUwagaki.TabIndex = 0
        '
        'uscUwagakiShn
        '
        Me.uscUwagakiShn.BackColor = System.Drawing.Color.Transparent
        Me.uscUwagakiShn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscUwagakiShn.Location = New System.Drawing.Point(12, 59)
        Me.uscUwagakiShn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscUwagakiShn.Name = "uscUwagakiShn"
        Me.uscUwagakiShn.Prp_BtnSize = New System.Drawing.Size(260, 23)
        Me.uscUwagakiShn.Prp_BtnTitle1 = "未登録の食品のみを追加する"
        Me.uscUwagakiShn.Prp_BtnTitle2 = "登録済の食品を上書きする"
        Me.uscUwagakiShn.Prp_BtnTitle3 = ""
        Me.uscUwagakiShn.Prp_LblTitle = "食品再利用"
        Me.uscUwagakiShn.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscUwagakiShn.Size = New System.Drawing.Size(679, 28)
        Me.uscUwagakiShn.TabIndex = 1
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
        Me.uscSaveObj.Size = New System.Drawing.Size(850, 26)
        Me.uscSaveObj.TabIndex = 3
        '
        'frmBaseDkReclRyo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscSaveObj)
        Me.Controls.Add(Me.grpUwagakiGen)
        Me.Name = "frmBaseDkReclRyo"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.ucpRecl, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.grpRecl, 0)
        Me.Controls.SetChildIndex(Me.btnRecl, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.grpUwagakiGen, 0)
        Me.Controls.SetChildIndex(Me.uscSaveObj, 0)
        Me.grpRecl.ResumeLayout(False)
        Me.grpUwagakiGen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblLabel1 As ComCalLib.lblLabel
    Friend WithEvents grpUwagakiGen As ComCalLib.grpGroupBox
    Protected WithEvents uscUwagakiShn As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscUwagaki As ComCalLib.uscRadioGrpEx
    Friend WithEvents uscSaveObj As ComCalLib.uscComText
    Protected WithEvents uscChkUwagakiShnTani As ComCalLib.uscComChk
    Protected WithEvents uscChkUwagakiShnHac As ComCalLib.uscComChk
    Protected WithEvents lblGuideTani As ComCalLib.lblLabel
End Class
