<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkReclGen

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
        Me.uscReclChk = New ComCalLib.uscComChk
        Me.uscEdaMoto = New ComCalLib.uscComText
        Me.uscEdaSaki = New ComCalLib.uscComCmb
        Me.uscDateSaki = New ComCalLib.uscComDateFromTo
        Me.grpUwagakiGen = New ComCalLib.grpGroupBox
        Me.lblGuideTani = New ComCalLib.lblLabel
        Me.lblGuideHacTani = New ComCalLib.lblLabel
        Me.uscChkUwagakiShnTani = New ComCalLib.uscComChk
        Me.uscChkUwagakiShnHac = New ComCalLib.uscComChk
        Me.lblReclChkGuide = New ComCalLib.lblLabel
        Me.uscUwagakiGen = New ComCalLib.uscRadioGrpEx
        Me.uscUwagakiShn = New ComCalLib.uscRadioGrpEx
        Me.uscDateMoto = New ComCalLib.uscComDateFromTo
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
        Me.uscComment.TabIndex = 1
        '
        'grpRecl
        '
        Me.grpRecl.Controls.Add(Me.uscEdaSaki)
        Me.grpRecl.Controls.Add(Me.uscDateSaki)
        Me.grpRecl.Location = New System.Drawing.Point(21, 398)
        Me.grpRecl.Size = New System.Drawing.Size(972, 156)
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
        'uscReclChk
        '
        Me.uscReclChk.BackColor = System.Drawing.Color.Transparent
        Me.uscReclChk.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscReclChk.Location = New System.Drawing.Point(12, 139)
        Me.uscReclChk.Margin = New System.Windows.Forms.Padding(4)
        Me.uscReclChk.Name = "uscReclChk"
        Me.uscReclChk.Prp_ChkTitle = "変更する"
        Me.uscReclChk.Prp_LblTitle = "再利用先"
        Me.uscReclChk.Size = New System.Drawing.Size(288, 26)
        Me.uscReclChk.TabIndex = 4
        '
        'uscEdaMoto
        '
        Me.uscEdaMoto.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaMoto.Enabled = False
        Me.uscEdaMoto.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEdaMoto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.uscEdaMoto.Location = New System.Drawing.Point(30, 153)
        Me.uscEdaMoto.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaMoto.Name = "uscEdaMoto"
        Me.uscEdaMoto.Prp_LblTitle = "枝　番"
        Me.uscEdaMoto.Size = New System.Drawing.Size(269, 26)
        Me.uscEdaMoto.TabIndex = 3
        '
        'uscEdaSaki
        '
        Me.uscEdaSaki.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaSaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscEdaSaki.Location = New System.Drawing.Point(12, 100)
        Me.uscEdaSaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaSaki.Name = "uscEdaSaki"
        Me.uscEdaSaki.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscEdaSaki.Prp_LblTitle = "枝　番"
        Me.uscEdaSaki.Size = New System.Drawing.Size(276, 28)
        Me.uscEdaSaki.TabIndex = 1
        '
        'uscDateSaki
        '
        Me.uscDateSaki.BackColor = System.Drawing.Color.Transparent
        Me.uscDateSaki.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDateSaki.Location = New System.Drawing.Point(12, 32)
        Me.uscDateSaki.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDateSaki.Name = "uscDateSaki"
        Me.uscDateSaki.Prp_DateRange = ComCalLib.clsEnum.e_date_range.year
        Me.uscDateSaki.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymm
        Me.uscDateSaki.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDateSaki.Prp_Genan = True
        Me.uscDateSaki.Prp_LblTitle = "年　月"
        Me.uscDateSaki.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDateSaki.Prp_VisibleTo = False
        Me.uscDateSaki.Prp_VisibleWeek = False
        Me.uscDateSaki.Size = New System.Drawing.Size(378, 60)
        Me.uscDateSaki.TabIndex = 0
        '
        'grpUwagakiGen
        '
        Me.grpUwagakiGen.Controls.Add(Me.lblGuideTani)
        Me.grpUwagakiGen.Controls.Add(Me.lblGuideHacTani)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiShnTani)
        Me.grpUwagakiGen.Controls.Add(Me.uscChkUwagakiShnHac)
        Me.grpUwagakiGen.Controls.Add(Me.lblReclChkGuide)
        Me.grpUwagakiGen.Controls.Add(Me.uscUwagakiGen)
        Me.grpUwagakiGen.Controls.Add(Me.uscUwagakiShn)
        Me.grpUwagakiGen.Controls.Add(Me.uscReclChk)
        Me.grpUwagakiGen.Location = New System.Drawing.Point(21, 216)
        Me.grpUwagakiGen.Name = "grpUwagakiGen"
        Me.grpUwagakiGen.Size = New System.Drawing.Size(972, 176)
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
        Me.lblGuideTani.TabIndex = 107
        Me.lblGuideTani.Text = "※発注単位は「単位設定を再利用する」にチェックした場合に限り再利用されます"
        Me.lblGuideTani.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGuideHacTani
        '
        Me.lblGuideHacTani.ForeColor = System.Drawing.Color.Blue
        Me.lblGuideHacTani.Location = New System.Drawing.Point(610, 85)
        Me.lblGuideHacTani.Name = "lblGuideHacTani"
        Me.lblGuideHacTani.Size = New System.Drawing.Size(250, 26)
        Me.lblGuideHacTani.TabIndex = 11
        Me.lblGuideHacTani.Text = "※発注単位を再利用します"
        Me.lblGuideHacTani.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblGuideHacTani.Visible = False
        '
        'uscChkUwagakiShnTani
        '
        Me.uscChkUwagakiShnTani.BackColor = System.Drawing.Color.Transparent
        Me.uscChkUwagakiShnTani.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscChkUwagakiShnTani.Location = New System.Drawing.Point(183, 85)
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
        Me.uscChkUwagakiShnHac.Location = New System.Drawing.Point(383, 85)
        Me.uscChkUwagakiShnHac.Margin = New System.Windows.Forms.Padding(4)
        Me.uscChkUwagakiShnHac.Name = "uscChkUwagakiShnHac"
        Me.uscChkUwagakiShnHac.Prp_ChkTitle = "発注設定を再利用する"
        Me.uscChkUwagakiShnHac.Prp_LblTitle = ""
        Me.uscChkUwagakiShnHac.Prp_VisibleLabel = False
        Me.uscChkUwagakiShnHac.Size = New System.Drawing.Size(242, 26)
        Me.uscChkUwagakiShnHac.TabIndex = 3
        '
        'lblReclChkGuide
        '
        Me.lblReclChkGuide.ForeColor = System.Drawing.Color.Blue
        Me.lblReclChkGuide.Location = New System.Drawing.Point(305, 139)
        Me.lblReclChkGuide.Name = "lblReclChkGuide"
        Me.lblReclChkGuide.Size = New System.Drawing.Size(640, 26)
        Me.lblReclChkGuide.TabIndex = 4
        Me.lblReclChkGuide.Text = "※再利用元の枝番が再利用先に存在しない為、再利用先が変更の扱いになります。"
        Me.lblReclChkGuide.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblReclChkGuide.Visible = False
        '
        'uscUwagakiGen
        '
        Me.uscUwagakiGen.BackColor = System.Drawing.Color.Transparent
        Me.uscUwagakiGen.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscUwagakiGen.Location = New System.Drawing.Point(12, 23)
        Me.uscUwagakiGen.Margin = New System.Windows.Forms.Padding(4)
        Me.uscUwagakiGen.Name = "uscUwagakiGen"
        Me.uscUwagakiGen.Prp_BtnSize = New System.Drawing.Size(260, 23)
        Me.uscUwagakiGen.Prp_BtnTitle1 = "未登録の原案のみを追加する"
        Me.uscUwagakiGen.Prp_BtnTitle2 = "登録済の原案を上書きする"
        Me.uscUwagakiGen.Prp_BtnTitle3 = ""
        Me.uscUwagakiGen.Prp_LblTitle = "原案再利用"
        Me.uscUwagakiGen.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscUwagakiGen.Size = New System.Drawing.Size(778, 28)
        Me.uscUwagakiGen.TabIndex = 0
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
        Me.uscUwagakiShn.Size = New System.Drawing.Size(755, 28)
        Me.uscUwagakiShn.TabIndex = 1
        '
        'uscDateMoto
        '
        Me.uscDateMoto.BackColor = System.Drawing.Color.Transparent
        Me.uscDateMoto.Enabled = False
        Me.uscDateMoto.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDateMoto.Location = New System.Drawing.Point(30, 95)
        Me.uscDateMoto.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDateMoto.Name = "uscDateMoto"
        Me.uscDateMoto.Prp_DateRange = ComCalLib.clsEnum.e_date_range.year
        Me.uscDateMoto.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymm
        Me.uscDateMoto.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDateMoto.Prp_Genan = True
        Me.uscDateMoto.Prp_LblTitle = "年　月"
        Me.uscDateMoto.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDateMoto.Prp_VisibleListBtn = False
        Me.uscDateMoto.Prp_VisibleWeek = False
        Me.uscDateMoto.Size = New System.Drawing.Size(291, 57)
        Me.uscDateMoto.TabIndex = 2
        '
        'frmBaseDkReclGen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscDateMoto)
        Me.Controls.Add(Me.grpUwagakiGen)
        Me.Controls.Add(Me.uscEdaMoto)
        Me.Name = "frmBaseDkReclGen"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.grpRecl, 0)
        Me.Controls.SetChildIndex(Me.ucpRecl, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.btnRecl, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscEdaMoto, 0)
        Me.Controls.SetChildIndex(Me.grpUwagakiGen, 0)
        Me.Controls.SetChildIndex(Me.uscDateMoto, 0)
        Me.grpRecl.ResumeLayout(False)
        Me.grpUwagakiGen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscReclChk As ComCalLib.uscComChk
    Protected WithEvents uscEdaMoto As ComCalLib.uscComText
    Protected WithEvents uscEdaSaki As ComCalLib.uscComCmb
    Protected WithEvents uscDateSaki As ComCalLib.uscComDateFromTo
    Friend WithEvents grpUwagakiGen As ComCalLib.grpGroupBox
    Protected WithEvents uscUwagakiShn As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscUwagakiGen As ComCalLib.uscRadioGrpEx
    Protected WithEvents uscDateMoto As ComCalLib.uscComDateFromTo
    Protected WithEvents lblReclChkGuide As ComCalLib.lblLabel
    Protected WithEvents lblGuideHacTani As ComCalLib.lblLabel
    Protected WithEvents uscChkUwagakiShnTani As ComCalLib.uscComChk
    Protected WithEvents uscChkUwagakiShnHac As ComCalLib.uscComChk
    Protected WithEvents lblGuideTani As ComCalLib.lblLabel
End Class
