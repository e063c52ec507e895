<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHListSelKojin
    Inherits ComCalLib.frmBaseListSelOrg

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
        Me.components = New System.ComponentModel.Container()
        Me.uscNyushosyaKbn = New ComCalLib.uscComCmb()
        Me.uscSisetuCmb = New ComCalLib.uscComCmb()
        Me.uscSerchOpt = New ComCalLib.uscRadioGrpEx12()
        Me.txtSerchText = New ComCalLib.rxtRichTextBox()
        Me.uscHeya = New ComCalLib.uscComCmb()
        Me.LblCornerLabel9 = New ComCalLib.lblCornerLabel()
        Me.LblCornerLabel8 = New ComCalLib.lblCornerLabel()
        Me.uscByoutou = New ComCalLib.uscComCmb()
        Me.uscDate = New ComCalLib.uscComDate()
        Me.LblLabel1 = New ComCalLib.lblLabel()
        Me.chkTaisyo = New ComCalLib.uscComChk()
        Me.LblCornerLabel2 = New ComCalLib.lblCornerLabel()
        Me.uscShokusyu = New ComCalLib.uscComCmb()
        Me.uscCmbTime = New ComCalLib.uscComCmb()
        Me.SuspendLayout()
        '
        'lblCnt
        '
        Me.lblCnt.Location = New System.Drawing.Point(924, 79)
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(13, 109)
        Me.spdList.Size = New System.Drawing.Size(991, 585)
        Me.spdList.TabIndex = 11
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(883, 10)
        Me.btnEnd.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnEnd.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnEnd.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnEnd.Size = New System.Drawing.Size(120, 30)
        Me.btnEnd.TabIndex = 10
        '
        'uscNyushosyaKbn
        '
        Me.uscNyushosyaKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscNyushosyaKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscNyushosyaKbn.Location = New System.Drawing.Point(513, 73)
        Me.uscNyushosyaKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscNyushosyaKbn.Name = "uscNyushosyaKbn"
        Me.uscNyushosyaKbn.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.nyushosya_nm
        Me.uscNyushosyaKbn.Prp_LblTitle = "入所区分"
        Me.uscNyushosyaKbn.Prp_VisibleLabel = False
        Me.uscNyushosyaKbn.Size = New System.Drawing.Size(120, 29)
        Me.uscNyushosyaKbn.TabIndex = 4
        '
        'uscSisetuCmb
        '
        Me.uscSisetuCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuCmb.Location = New System.Drawing.Point(10, 7)
        Me.uscSisetuCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuCmb.Name = "uscSisetuCmb"
        Me.uscSisetuCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_rnm2
        Me.uscSisetuCmb.Prp_LblTitle = "施　設"
        Me.uscSisetuCmb.Size = New System.Drawing.Size(571, 27)
        Me.uscSisetuCmb.TabIndex = 0
        '
        'uscSerchOpt
        '
        Me.uscSerchOpt.BackColor = System.Drawing.Color.Transparent
        Me.uscSerchOpt.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSerchOpt.Location = New System.Drawing.Point(623, 73)
        Me.uscSerchOpt.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSerchOpt.Name = "uscSerchOpt"
        Me.uscSerchOpt.Prp_BtnSelectedIdx = 1
        Me.uscSerchOpt.Prp_BtnSize = New System.Drawing.Size(90, 23)
        Me.uscSerchOpt.Prp_BtnTitle1 = "ID検索"
        Me.uscSerchOpt.Prp_BtnTitle2 = "名前検索"
        Me.uscSerchOpt.Prp_BtnTitle3 = ""
        Me.uscSerchOpt.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscSerchOpt.Size = New System.Drawing.Size(224, 26)
        Me.uscSerchOpt.TabIndex = 8
        '
        'txtSerchText
        '
        Me.txtSerchText.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSerchText.Location = New System.Drawing.Point(834, 75)
        Me.txtSerchText.MaxLength = 22
        Me.txtSerchText.Multiline = False
        Me.txtSerchText.Name = "txtSerchText"
        Me.txtSerchText.Size = New System.Drawing.Size(107, 25)
        Me.txtSerchText.TabIndex = 9
        Me.txtSerchText.Text = "123456789012"
        '
        'uscHeya
        '
        Me.uscHeya.BackColor = System.Drawing.Color.Transparent
        Me.uscHeya.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscHeya.Location = New System.Drawing.Point(247, 72)
        Me.uscHeya.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHeya.Name = "uscHeya"
        Me.uscHeya.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.byoutou_heya
        Me.uscHeya.Prp_VisibleLabel = False
        Me.uscHeya.Size = New System.Drawing.Size(162, 29)
        Me.uscHeya.TabIndex = 3
        '
        'LblCornerLabel9
        '
        Me.LblCornerLabel9.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel9.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel9.Location = New System.Drawing.Point(195, 73)
        Me.LblCornerLabel9.Name = "LblCornerLabel9"
        Me.LblCornerLabel9.Size = New System.Drawing.Size(49, 27)
        Me.LblCornerLabel9.TabIndex = 230
        Me.LblCornerLabel9.Text = "部屋"
        Me.LblCornerLabel9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblCornerLabel8
        '
        Me.LblCornerLabel8.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel8.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel8.Location = New System.Drawing.Point(14, 73)
        Me.LblCornerLabel8.Name = "LblCornerLabel8"
        Me.LblCornerLabel8.Size = New System.Drawing.Size(37, 27)
        Me.LblCornerLabel8.TabIndex = 229
        Me.LblCornerLabel8.Text = "棟"
        Me.LblCornerLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscByoutou
        '
        Me.uscByoutou.BackColor = System.Drawing.Color.Transparent
        Me.uscByoutou.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscByoutou.Location = New System.Drawing.Point(55, 73)
        Me.uscByoutou.Margin = New System.Windows.Forms.Padding(4)
        Me.uscByoutou.Name = "uscByoutou"
        Me.uscByoutou.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.byoutou_byo
        Me.uscByoutou.Prp_VisibleLabel = False
        Me.uscByoutou.Size = New System.Drawing.Size(130, 29)
        Me.uscByoutou.TabIndex = 2
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscDate.Location = New System.Drawing.Point(575, 42)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 31, 0, 0, 0, 0)
        Me.uscDate.Prp_LblTitle = "日　付"
        Me.uscDate.Prp_VisibleLabel = False
        Me.uscDate.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscDate.Prp_VisibleWeek = False
        Me.uscDate.Size = New System.Drawing.Size(229, 30)
        Me.uscDate.TabIndex = 5
        '
        'LblLabel1
        '
        Me.LblLabel1.Location = New System.Drawing.Point(886, 47)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(46, 23)
        Me.LblLabel1.TabIndex = 235
        Me.LblLabel1.Text = "現在"
        '
        'chkTaisyo
        '
        Me.chkTaisyo.BackColor = System.Drawing.Color.Transparent
        Me.chkTaisyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkTaisyo.Location = New System.Drawing.Point(604, 7)
        Me.chkTaisyo.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTaisyo.Name = "chkTaisyo"
        Me.chkTaisyo.Prp_ChkTitle = "退所者を含めて表示"
        Me.chkTaisyo.Prp_VisibleLabel = False
        Me.chkTaisyo.Size = New System.Drawing.Size(200, 23)
        Me.chkTaisyo.TabIndex = 6
        '
        'LblCornerLabel2
        '
        Me.LblCornerLabel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblCornerLabel2.ForeColor = System.Drawing.Color.White
        Me.LblCornerLabel2.Location = New System.Drawing.Point(416, 73)
        Me.LblCornerLabel2.Name = "LblCornerLabel2"
        Me.LblCornerLabel2.Size = New System.Drawing.Size(90, 27)
        Me.LblCornerLabel2.TabIndex = 239
        Me.LblCornerLabel2.Text = "入所区分"
        Me.LblCornerLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscShokusyu
        '
        Me.uscShokusyu.BackColor = System.Drawing.Color.Transparent
        Me.uscShokusyu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShokusyu.Location = New System.Drawing.Point(10, 40)
        Me.uscShokusyu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShokusyu.Name = "uscShokusyu"
        Me.uscShokusyu.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.shokusyu
        Me.uscShokusyu.Prp_LblTitle = "食　種"
        Me.uscShokusyu.Size = New System.Drawing.Size(350, 27)
        Me.uscShokusyu.TabIndex = 1
        '
        'uscCmbTime
        '
        Me.uscCmbTime.BackColor = System.Drawing.Color.Transparent
        Me.uscCmbTime.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscCmbTime.Location = New System.Drawing.Point(789, 41)
        Me.uscCmbTime.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCmbTime.Name = "uscCmbTime"
        Me.uscCmbTime.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.time_kbn
        Me.uscCmbTime.Prp_LblTitle = "時　間"
        Me.uscCmbTime.Prp_VisibleLabel = False
        Me.uscCmbTime.Size = New System.Drawing.Size(90, 27)
        Me.uscCmbTime.TabIndex = 240
        '
        'frmHListSelKojin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscCmbTime)
        Me.Controls.Add(Me.uscShokusyu)
        Me.Controls.Add(Me.LblCornerLabel2)
        Me.Controls.Add(Me.txtSerchText)
        Me.Controls.Add(Me.chkTaisyo)
        Me.Controls.Add(Me.LblLabel1)
        Me.Controls.Add(Me.uscDate)
        Me.Controls.Add(Me.uscNyushosyaKbn)
        Me.Controls.Add(Me.uscSerchOpt)
        Me.Controls.Add(Me.uscHeya)
        Me.Controls.Add(Me.LblCornerLabel9)
        Me.Controls.Add(Me.LblCornerLabel8)
        Me.Controls.Add(Me.uscByoutou)
        Me.Controls.Add(Me.uscSisetuCmb)
        Me.Name = "frmHListSelKojin"
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.uscSisetuCmb, 0)
        Me.Controls.SetChildIndex(Me.uscByoutou, 0)
        Me.Controls.SetChildIndex(Me.LblCornerLabel8, 0)
        Me.Controls.SetChildIndex(Me.LblCornerLabel9, 0)
        Me.Controls.SetChildIndex(Me.uscHeya, 0)
        Me.Controls.SetChildIndex(Me.uscSerchOpt, 0)
        Me.Controls.SetChildIndex(Me.uscNyushosyaKbn, 0)
        Me.Controls.SetChildIndex(Me.uscDate, 0)
        Me.Controls.SetChildIndex(Me.LblLabel1, 0)
        Me.Controls.SetChildIndex(Me.chkTaisyo, 0)
        Me.Controls.SetChildIndex(Me.txtSerchText, 0)
        Me.Controls.SetChildIndex(Me.LblCornerLabel2, 0)
        Me.Controls.SetChildIndex(Me.uscShokusyu, 0)
        Me.Controls.SetChildIndex(Me.uscCmbTime, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uscNyushosyaKbn As ComCalLib.uscComCmb
    Protected WithEvents uscSisetuCmb As ComCalLib.uscComCmb
    Friend WithEvents uscSerchOpt As ComCalLib.uscRadioGrpEx12
    Protected WithEvents txtSerchText As ComCalLib.rxtRichTextBox
    Friend WithEvents uscHeya As ComCalLib.uscComCmb
    Friend WithEvents LblCornerLabel9 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel8 As ComCalLib.lblCornerLabel
    Friend WithEvents uscByoutou As ComCalLib.uscComCmb
    Protected WithEvents uscDate As ComCalLib.uscComDate
    Friend WithEvents LblLabel1 As ComCalLib.lblLabel
    Friend WithEvents chkTaisyo As ComCalLib.uscComChk
    Friend WithEvents LblCornerLabel2 As ComCalLib.lblCornerLabel
    Friend WithEvents uscShokusyu As ComCalLib.uscComCmb
    Protected WithEvents uscCmbTime As ComCalLib.uscComCmb
End Class
