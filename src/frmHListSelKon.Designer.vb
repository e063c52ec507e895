<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHListSelKon
    Inherits ComCalLib.frmBaseListSelKon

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
        Me.uscTimeKbn = New ComCalLib.uscComCmb
        Me.uscDate = New ComCalLib.uscComDate
        Me.LblLabel3 = New ComCalLib.lblLabel
        Me.uscMonthTerm = New ComCalLib.uscComNum12
        Me.LblLabel2 = New ComCalLib.lblLabel
        Me.uscShokusyu = New ComCalLib.uscComCmb
        Me.SuspendLayout()
        '
        'uscSisetuCmb
        '
        Me.uscSisetuCmb.Prp_LblTitle = "施　設"
        '
        'uscKonKind
        '
        Me.uscKonKind.Location = New System.Drawing.Point(15, 88)
        Me.uscKonKind.Size = New System.Drawing.Size(376, 26)
        Me.uscKonKind.TabIndex = 4
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.Location = New System.Drawing.Point(368, 48)
        Me.uscEdaCmb.Prp_LblTitle = "選択ﾒﾆｭｰ"
        Me.uscEdaCmb.Size = New System.Drawing.Size(272, 27)
        Me.uscEdaCmb.TabIndex = 2
        '
        'lblComment
        '
        Me.lblComment.Location = New System.Drawing.Point(12, 688)
        Me.lblComment.Visible = False
        '
        'lblCnt
        '
        Me.lblCnt.Location = New System.Drawing.Point(923, 105)
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(13, 126)
        Me.spdList.TabIndex = 8
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(883, 10)
        Me.btnEnd.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnEnd.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnEnd.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnEnd.Size = New System.Drawing.Size(120, 30)
        Me.btnEnd.TabIndex = 7
        '
        'uscTimeKbn
        '
        Me.uscTimeKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscTimeKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscTimeKbn.Location = New System.Drawing.Point(648, 48)
        Me.uscTimeKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscTimeKbn.Name = "uscTimeKbn"
        Me.uscTimeKbn.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.time_kbn
        Me.uscTimeKbn.Prp_LblTitle = "時　間"
        Me.uscTimeKbn.Size = New System.Drawing.Size(272, 27)
        Me.uscTimeKbn.TabIndex = 3
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscDate.Location = New System.Drawing.Point(415, 88)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymm
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 31, 0, 0, 0, 0)
        Me.uscDate.Prp_LblTitle = "日　付"
        Me.uscDate.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscDate.Prp_VisibleWeek = False
        Me.uscDate.Size = New System.Drawing.Size(286, 30)
        Me.uscDate.TabIndex = 5
        '
        'LblLabel3
        '
        Me.LblLabel3.Location = New System.Drawing.Point(812, 93)
        Me.LblLabel3.Name = "LblLabel3"
        Me.LblLabel3.Size = New System.Drawing.Size(46, 18)
        Me.LblLabel3.TabIndex = 2
        Me.LblLabel3.Text = "ヶ月"
        '
        'uscMonthTerm
        '
        Me.uscMonthTerm.BackColor = System.Drawing.Color.Transparent
        Me.uscMonthTerm.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscMonthTerm.Location = New System.Drawing.Point(763, 88)
        Me.uscMonthTerm.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.uscMonthTerm.Name = "uscMonthTerm"
        Me.uscMonthTerm.Prp_LblFontSize = 10.0!
        Me.uscMonthTerm.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscMonthTerm.Prp_MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscMonthTerm.Prp_Text = "1"
        Me.uscMonthTerm.Prp_Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.uscMonthTerm.Prp_VisibleLabel = False
        Me.uscMonthTerm.Prp_VisibleSpin = True
        Me.uscMonthTerm.Size = New System.Drawing.Size(62, 26)
        Me.uscMonthTerm.TabIndex = 6
        '
        'LblLabel2
        '
        Me.LblLabel2.Location = New System.Drawing.Point(692, 93)
        Me.LblLabel2.Name = "LblLabel2"
        Me.LblLabel2.Size = New System.Drawing.Size(84, 18)
        Me.LblLabel2.TabIndex = 0
        Me.LblLabel2.Text = "～　前後"
        '
        'uscShokusyu
        '
        Me.uscShokusyu.BackColor = System.Drawing.Color.Transparent
        Me.uscShokusyu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShokusyu.Location = New System.Drawing.Point(13, 47)
        Me.uscShokusyu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShokusyu.Name = "uscShokusyu"
        Me.uscShokusyu.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.shokusyu
        Me.uscShokusyu.Prp_LblTitle = "食　種"
        Me.uscShokusyu.Size = New System.Drawing.Size(347, 27)
        Me.uscShokusyu.TabIndex = 1
        '
        'frmHListSelKon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.LblLabel3)
        Me.Controls.Add(Me.uscMonthTerm)
        Me.Controls.Add(Me.LblLabel2)
        Me.Controls.Add(Me.uscShokusyu)
        Me.Controls.Add(Me.uscDate)
        Me.Controls.Add(Me.uscTimeKbn)
        Me.Name = "frmListSelKon"
        Me.Controls.SetChildIndex(Me.uscTimeKbn, 0)
        Me.Controls.SetChildIndex(Me.uscDate, 0)
        Me.Controls.SetChildIndex(Me.uscShokusyu, 0)
        Me.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.Controls.SetChildIndex(Me.lblComment, 0)
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.LblLabel2, 0)
        Me.Controls.SetChildIndex(Me.uscSisetuCmb, 0)
        Me.Controls.SetChildIndex(Me.uscMonthTerm, 0)
        Me.Controls.SetChildIndex(Me.uscKonKind, 0)
        Me.Controls.SetChildIndex(Me.LblLabel3, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uscTimeKbn As ComCalLib.uscComCmb
    Protected WithEvents uscDate As ComCalLib.uscComDate
    Friend WithEvents LblLabel2 As ComCalLib.lblLabel
    Friend WithEvents LblLabel3 As ComCalLib.lblLabel
    Friend WithEvents uscMonthTerm As ComCalLib.uscComNum12
    Friend WithEvents uscShokusyu As ComCalLib.uscComCmb
End Class
