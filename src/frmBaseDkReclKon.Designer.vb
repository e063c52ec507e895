<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkReclKon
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

    '注意: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uscKonDtFTSaki = New ComCalLib.uscComDateFromTo
        Me.grpUwagakiGen = New ComCalLib.grpGroupBox
        Me.lblGuideTani = New ComCalLib.lblLabel
        Me.uscChkUwagakiShnTani = New ComCalLib.uscComChk
        Me.uscChkUwagakiShnHac = New ComCalLib.uscComChk
        Me.uscChkUwagakiKonGyo = New ComCalLib.uscComChk
        Me.uscChkUwagakiKonTanka = New ComCalLib.uscComChk
        Me.lblGuide = New ComCalLib.lblLabel
        Me.uscUwagaki = New ComCalLib.uscRadioGrpEx
        Me.uscUwagakiShn = New ComCalLib.uscRadioGrpEx
        Me.uscReclChk = New ComCalLib.uscComChk
        Me.uscKonDtFTMoto = New ComCalLib.uscComDateFromTo
        Me.uscSisetuMoto = New ComCalLib.uscComText
        Me.uscEdaMoto = New ComCalLib.uscComText
        Me.uscEdaSaki = New ComCalLib.uscComCmb
        Me.uscSisetuSaki = New ComCalLib.uscComCmb
        Me.lblGuide2 = New ComCalLib.lblLabel
        Me.grpRecl.SuspendLayout()
        Me.grpUwagakiGen.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRecl
        '
        Me.btnRecl.Location = New System.Drawing.Point(886, 10)
        '
        'ucpRecl
        '
        Me.ucpRecl.Location = New System.Drawing.Point(30, 12)
        Me.ucpRecl.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        '
        'uscComment
        '
        Me.uscComment.Location = New System.Drawing.Point(30, 46)
        Me.uscComment.Prp_ImeMode = System.Windows.Forms.ImeMode.NoControl
        '
        'grpRecl
        '
        Me.grpRecl.Controls.Add(Me.lblGuide2)
        Me.grpRecl.Controls.Add(Me.uscSisetuSaki)
        Me.grpRecl.Controls.Add(Me.uscEdaSaki)
        Me.grpRecl.Controls.Add(Me.uscKonDtFTSaki)
        Me.grpRecl.Location = New System.Drawing.Point(21, 389)
        Me.grpRecl.Size = New System.Drawing.Size(972, 183)
        Me.grpRecl.TabIndex = 7
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 8
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 9
        '
        'uscKonDtFTSaki
        '
        Me.uscKonDtFTSaki.BackColor = System.Drawing.Color.Transparent
        Me.uscKonDtFTSaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKonDtFTSaki.Location = New System.Drawing.Point(9, 98)
        Me.uscKonDtFTSaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKonDtFTSaki.Name = "uscKonDtFTSaki"
        Me.uscKonDtFTSaki.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscKonDtFTSaki.Prp_LblTitle = "日　付"
        Me.uscKonDtFTSaki.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscKonDtFTSaki.Size = New System.Drawing.Size(678, 54)
        Me.uscKonDtFTSaki.TabIndex = 2
        '
        'grpUwagakiGen
        '
        Me.grpUwagakiGen.Controls.Add(Me.lblGuideTani)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiShnTani)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiShnHac)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiKonGyo)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiKonTanka)
        Me.grpUwagakiGen.Controls.Add(Me.lblGuide)
        Me.grpUwagakiGen.Controls.Add(Me.uscUwagaki)
        Me.grpUwagakiGen.Controls.Add(Me.uscUwagakiShn)
        Me.grpUwagakiGen.Controls.Add(Me.uscReclChk)
        Me.grpUwagakiGen.Location = New System.Drawing.Point(21, 202)
        Me.grpUwagakiGen.Name = "grpUwagakiGen"
        Me.grpUwagakiGen.Size = New System.Drawing.Size(972, 183)
        Me.grpUwagakiGen.TabIndex = 6
        Me.grpUwagakiGen.TabStop = False
        Me.grpUwagakiGen.Text = "再利用オプション"
        '
        'lblGuideTani
        '
        Me.lblGuideTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGuideTani.ForeColor = System.Drawing.Color.Blue
        Me.lblGuideTani.Location = New System.Drawing.Point(348, 126)
        Me.lblGuideTani.Name = "lblGuideTani"
        Me.lblGuideTani.Size = New System.Drawing.Size(609, 26)
        Me.lblGuideTani.TabIndex = 9
        Me.lblGuideTani.Text = "※発注単位は「単位設定を再利用する」にチェックした場合に限り再利用されます"
        Me.lblGuideTani.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uscChkUwagakiShnTani
        '
        Me.uscChkUwagakiShnTani.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiShnTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiShnTani.Location = New System.Drawing.Point(180, 104)
        Me.uscChkUwagakiShnTani.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiShnTani.Name = "uscChkUwagakiShnTani"
        Me.uscChkUwagakiShnTani.Prp_ChkTitle = "単位設定を再利用する"
        Me.uscChkUwagakiShnTani.Prp_LblTitle = ""
        Me.uscChkUwagakiShnTani.Prp_VisibleLabel = False
        Me.uscChkUwagakiShnTani.Size = New System.Drawing.Size(224, 26)
        Me.uscChkUwagakiShnTani.TabIndex = 4
        '
        'uscChkUwagakiShnHac
        '
        Me.uscChkUwagakiShnHac.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiShnHac.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiShnHac.Location = New System.Drawing.Point(380, 104)
        Me.uscChkUwagakiShnHac.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiShnHac.Name = "uscChkUwagakiShnHac"
        Me.uscChkUwagakiShnHac.Prp_ChkTitle = "発注設定を再利用する"
        Me.uscChkUwagakiShnHac.Prp_LblTitle = ""
        Me.uscChkUwagakiShnHac.Prp_VisibleLabel = False
        Me.uscChkUwagakiShnHac.Size = New System.Drawing.Size(242, 26)
        Me.uscChkUwagakiShnHac.TabIndex = 5
        '
        'uscChkUwagakiKonGyo
        '
        Me.uscChkUwagakiKonGyo.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiKonGyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiKonGyo.Location = New System.Drawing.Point(380, 49)
        Me.uscChkUwagakiKonGyo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiKonGyo.Name = "uscChkUwagakiKonGyo"
        Me.uscChkUwagakiKonGyo.Prp_ChkTitle = "業者コードを再利用する"
        Me.uscChkUwagakiKonGyo.Prp_LblTitle = ""
        Me.uscChkUwagakiKonGyo.Prp_VisibleLabel = False
        Me.uscChkUwagakiKonGyo.Size = New System.Drawing.Size(242, 26)
        Me.uscChkUwagakiKonGyo.TabIndex = 2
        '
        'uscChkUwagakiKonTanka
        '
        Me.uscChkUwagakiKonTanka.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiKonTanka.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiKonTanka.Location = New System.Drawing.Point(180, 49)
        Me.uscChkUwagakiKonTanka.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiKonTanka.Name = "uscChkUwagakiKonTanka"
        Me.uscChkUwagakiKonTanka.Prp_ChkTitle = "単価を再利用する"
        Me.uscChkUwagakiKonTanka.Prp_LblTitle = ""
        Me.uscChkUwagakiKonTanka.Prp_VisibleLabel = False
        Me.uscChkUwagakiKonTanka.Size = New System.Drawing.Size(188, 26)
        Me.uscChkUwagakiKonTanka.TabIndex = 1
        '
        'lblGuide
        '
        Me.lblGuide.ForeColor = System.Drawing.Color.Blue
        Me.lblGuide.Location = New System.Drawing.Point(302, 148)
        Me.lblGuide.Name = "lblGuide"
        Me.lblGuide.Size = New System.Drawing.Size(460, 26)
        Me.lblGuide.TabIndex = 7
        Me.lblGuide.Text = "※再利用先の@が存在しない為、再利用先が変更されます。"
        Me.lblGuide.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblGuide.Visible = False
        '
        'uscUwagaki
        '
        Me.uscUwagaki.BackColor = System.Drawing.Color.Transparent
        Me.uscUwagaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscUwagaki.Location = New System.Drawing.Point(9, 23)
        Me.uscUwagaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscUwagaki.Name = "uscUwagaki"
        Me.uscUwagaki.Prp_BtnSize = New System.Drawing.Size(260, 23)
        Me.uscUwagaki.Prp_BtnTitle1 = "未登録の献立のみを追加する"
        Me.uscUwagaki.Prp_BtnTitle2 = "登録済の献立を上書きする"
        Me.uscUwagaki.Prp_BtnTitle3 = "個々に確認"
        Me.uscUwagaki.Prp_LblTitle = "献立再利用"
        Me.uscUwagaki.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscUwagaki.Size = New System.Drawing.Size(850, 28)
        Me.uscUwagaki.TabIndex = 0
        '
        'uscUwagakiShn
        '
        Me.uscUwagakiShn.BackColor = System.Drawing.Color.Transparent
        Me.uscUwagakiShn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscUwagakiShn.Location = New System.Drawing.Point(9, 78)
        Me.uscUwagakiShn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscUwagakiShn.Name = "uscUwagakiShn"
        Me.uscUwagakiShn.Prp_BtnSize = New System.Drawing.Size(260, 23)
        Me.uscUwagakiShn.Prp_BtnTitle1 = "未登録の食品のみを追加する"
        Me.uscUwagakiShn.Prp_BtnTitle2 = "登録済の食品を上書きする"
        Me.uscUwagakiShn.Prp_BtnTitle3 = ""
        Me.uscUwagakiShn.Prp_LblTitle = "食品再利用"
        Me.uscUwagakiShn.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscUwagakiShn.Size = New System.Drawing.Size(698, 28)
        Me.uscUwagakiShn.TabIndex = 3
        '
        'uscReclChk
        '
        Me.uscReclChk.BackColor = System.Drawing.Color.Transparent
        Me.uscReclChk.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscReclChk.Location = New System.Drawing.Point(9, 148)
        Me.uscReclChk.Margin = New System.Windows.Forms.Padding(4)
        Me.uscReclChk.Name = "uscReclChk"
        Me.uscReclChk.Prp_ChkTitle = "変更する"
        Me.uscReclChk.Prp_LblTitle = "再利用先"
        Me.uscReclChk.Size = New System.Drawing.Size(298, 26)
        Me.uscReclChk.TabIndex = 6
        '
        'uscKonDtFTMoto
        '
        Me.uscKonDtFTMoto.BackColor = System.Drawing.Color.Transparent
        Me.uscKonDtFTMoto.Enabled = False
        Me.uscKonDtFTMoto.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKonDtFTMoto.Location = New System.Drawing.Point(30, 148)
        Me.uscKonDtFTMoto.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKonDtFTMoto.Name = "uscKonDtFTMoto"
        Me.uscKonDtFTMoto.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscKonDtFTMoto.Prp_LblTitle = "日　付"
        Me.uscKonDtFTMoto.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscKonDtFTMoto.Prp_VisibleListBtn = False
        Me.uscKonDtFTMoto.Size = New System.Drawing.Size(678, 54)
        Me.uscKonDtFTMoto.TabIndex = 5
        '
        'uscSisetuMoto
        '
        Me.uscSisetuMoto.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuMoto.Enabled = False
        Me.uscSisetuMoto.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscSisetuMoto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscSisetuMoto.Location = New System.Drawing.Point(30, 80)
        Me.uscSisetuMoto.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuMoto.Name = "uscSisetuMoto"
        Me.uscSisetuMoto.Prp_LblTitle = "学　校"
        Me.uscSisetuMoto.Size = New System.Drawing.Size(580, 26)
        Me.uscSisetuMoto.TabIndex = 3
        '
        'uscEdaMoto
        '
        Me.uscEdaMoto.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaMoto.Enabled = False
        Me.uscEdaMoto.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEdaMoto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscEdaMoto.Location = New System.Drawing.Point(30, 114)
        Me.uscEdaMoto.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaMoto.Name = "uscEdaMoto"
        Me.uscEdaMoto.Prp_LblTitle = "枝  番"
        Me.uscEdaMoto.Size = New System.Drawing.Size(270, 26)
        Me.uscEdaMoto.TabIndex = 4
        '
        'uscEdaSaki
        '
        Me.uscEdaSaki.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaSaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscEdaSaki.Location = New System.Drawing.Point(9, 60)
        Me.uscEdaSaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaSaki.Name = "uscEdaSaki"
        Me.uscEdaSaki.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscEdaSaki.Prp_LblTitle = "枝　番"
        Me.uscEdaSaki.Size = New System.Drawing.Size(276, 28)
        Me.uscEdaSaki.TabIndex = 1
        '
        'uscSisetuSaki
        '
        Me.uscSisetuSaki.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuSaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuSaki.Location = New System.Drawing.Point(9, 24)
        Me.uscSisetuSaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuSaki.Name = "uscSisetuSaki"
        Me.uscSisetuSaki.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSisetuSaki.Prp_LblTitle = "学　校"
        Me.uscSisetuSaki.Size = New System.Drawing.Size(600, 28)
        Me.uscSisetuSaki.TabIndex = 0
        '
        'lblGuide2
        '
        Me.lblGuide2.ForeColor = System.Drawing.Color.Blue
        Me.lblGuide2.Location = New System.Drawing.Point(132, 151)
        Me.lblGuide2.Name = "lblGuide2"
        Me.lblGuide2.Size = New System.Drawing.Size(712, 26)
        Me.lblGuide2.TabIndex = 6
        Me.lblGuide2.Text = "※再利用先の開始日を変更する場合は、土日休日を除いて献立を登録します"
        Me.lblGuide2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmBaseDkReclKon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscEdaMoto)
        Me.Controls.Add(Me.uscSisetuMoto)
        Me.Controls.Add(Me.uscKonDtFTMoto)
        Me.Controls.Add(Me.grpUwagakiGen)
        Me.Name = "frmBaseDkReclKon"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.grpRecl, 0)
        Me.Controls.SetChildIndex(Me.ucpRecl, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.btnRecl, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.grpUwagakiGen, 0)
        Me.Controls.SetChildIndex(Me.uscKonDtFTMoto, 0)
        Me.Controls.SetChildIndex(Me.uscSisetuMoto, 0)
        Me.Controls.SetChildIndex(Me.uscEdaMoto, 0)
        Me.grpRecl.ResumeLayout(False)
        Me.grpUwagakiGen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscKonDtFTSaki As ComCalLib.uscComDateFromTo
    Friend WithEvents grpUwagakiGen As ComCalLib.grpGroupBox
    Protected WithEvents uscReclChk As ComCalLib.uscComChk
    Protected WithEvents uscKonDtFTMoto As ComCalLib.uscComDateFromTo
    Protected WithEvents uscUwagaki As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscUwagakiShn As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscSisetuMoto As ComCalLib.uscComText
    Protected WithEvents uscEdaMoto As ComCalLib.uscComText
    Friend WithEvents uscEdaSaki As ComCalLib.uscComCmb
    Protected WithEvents uscSisetuSaki As ComCalLib.uscComCmb
    Protected WithEvents lblGuide As ComCalLib.lblLabel
    Protected WithEvents lblGuide2 As ComCalLib.lblLabel
    Protected WithEvents uscChkUwagakiKonGyo As ComCalLib.uscComChk
    Protected WithEvents uscChkUwagakiKonTanka As ComCalLib.uscComChk
    Protected WithEvents uscChkUwagakiShnHac As ComCalLib.uscComChk
    Protected WithEvents uscChkUwagakiShnTani As ComCalLib.uscComChk
    Protected WithEvents lblGuideTani As ComCalLib.lblLabel

End Class
