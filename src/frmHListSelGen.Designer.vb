<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHListSelGen
    Inherits ComCalLib.frmBaseListSelGen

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
        Me.uscShokusyu = New ComCalLib.uscComCmb()
        Me.uscTimeKbn = New ComCalLib.uscComCmb()
        Me.uscKonBaseNo = New ComCalLib.uscComCmb()
        Me.lblBaseKonName = New ComCalLib.lblLabel()
        Me.SuspendLayout()
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.Location = New System.Drawing.Point(550, -3)
        Me.uscEdaCmb.Size = New System.Drawing.Size(259, 28)
        Me.uscEdaCmb.Visible = False
        '
        'LblLabel1
        '
        Me.LblLabel1.Location = New System.Drawing.Point(449, -3)
        Me.LblLabel1.Visible = False
        '
        'lblCnt
        '
        Me.lblCnt.Location = New System.Drawing.Point(923, 61)
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(12, 87)
        Me.spdList.Size = New System.Drawing.Size(991, 606)
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(883, 10)
        Me.btnEnd.MaximumSize = New System.Drawing.Size(120, 30)
        Me.btnEnd.MinimumSize = New System.Drawing.Size(120, 30)
        Me.btnEnd.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h30
        Me.btnEnd.Size = New System.Drawing.Size(120, 30)
        '
        'uscShokusyu
        '
        Me.uscShokusyu.BackColor = System.Drawing.Color.Transparent
        Me.uscShokusyu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShokusyu.Location = New System.Drawing.Point(13, 50)
        Me.uscShokusyu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShokusyu.Name = "uscShokusyu"
        Me.uscShokusyu.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.shokusyu_mst
        Me.uscShokusyu.Prp_LblTitle = "食　種"
        Me.uscShokusyu.Size = New System.Drawing.Size(350, 28)
        Me.uscShokusyu.TabIndex = 159
        '
        'uscTimeKbn
        '
        Me.uscTimeKbn.BackColor = System.Drawing.Color.Transparent
        Me.uscTimeKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscTimeKbn.Location = New System.Drawing.Point(376, 50)
        Me.uscTimeKbn.Margin = New System.Windows.Forms.Padding(4)
        Me.uscTimeKbn.Name = "uscTimeKbn"
        Me.uscTimeKbn.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.time_kbn
        Me.uscTimeKbn.Prp_LblTitle = "時　間"
        Me.uscTimeKbn.Size = New System.Drawing.Size(285, 28)
        Me.uscTimeKbn.TabIndex = 160
        '
        'uscKonBaseNo
        '
        Me.uscKonBaseNo.BackColor = System.Drawing.Color.Transparent
        Me.uscKonBaseNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscKonBaseNo.Location = New System.Drawing.Point(13, 15)
        Me.uscKonBaseNo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKonBaseNo.Name = "uscKonBaseNo"
        Me.uscKonBaseNo.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.base_kon_no
        Me.uscKonBaseNo.Prp_LblTitle = "基本番号"
        Me.uscKonBaseNo.Size = New System.Drawing.Size(200, 28)
        Me.uscKonBaseNo.TabIndex = 186
        '
        'lblBaseKonName
        '
        Me.lblBaseKonName.BackColor = System.Drawing.Color.White
        Me.lblBaseKonName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBaseKonName.Location = New System.Drawing.Point(383, 17)
        Me.lblBaseKonName.Name = "lblBaseKonName"
        Me.lblBaseKonName.Size = New System.Drawing.Size(181, 23)
        Me.lblBaseKonName.TabIndex = 187
        Me.lblBaseKonName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBaseKonName.Visible = False
        '
        'frmListSelGen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.lblBaseKonName)
        Me.Controls.Add(Me.uscKonBaseNo)
        Me.Controls.Add(Me.uscTimeKbn)
        Me.Controls.Add(Me.uscShokusyu)
        Me.Name = "frmListSelGen"
        Me.Controls.SetChildIndex(Me.spdList, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.lblCnt, 0)
        Me.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.Controls.SetChildIndex(Me.LblLabel1, 0)
        Me.Controls.SetChildIndex(Me.uscShokusyu, 0)
        Me.Controls.SetChildIndex(Me.uscTimeKbn, 0)
        Me.Controls.SetChildIndex(Me.uscKonBaseNo, 0)
        Me.Controls.SetChildIndex(Me.lblBaseKonName, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uscShokusyu As ComCalLib.uscComCmb
    Friend WithEvents uscTimeKbn As ComCalLib.uscComCmb
    Friend WithEvents uscKonBaseNo As ComCalLib.uscComCmb
    Friend WithEvents lblBaseKonName As ComCalLib.lblLabel
End Class
