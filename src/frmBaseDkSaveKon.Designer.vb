<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkSaveKon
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
        Me.uscSisetuCmb = New ComCalLib.uscComCmb
        Me.uscEdaCmb = New ComCalLib.uscComCmb
        Me.uscDate = New ComCalLib.uscComDateFromTo
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.TabIndex = 6
        '
        'uscFolderName
        '
        Me.uscFolderName.TabIndex = 3
        '
        'uscFolderCreateChk
        '
        Me.uscFolderCreateChk.TabIndex = 4
        '
        'uscComment
        '
        Me.uscComment.TabIndex = 7
        '
        'uscSavePlace
        '
        Me.uscSavePlace.TabIndex = 5
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 8
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 9
        '
        'uscSisetuCmb
        '
        Me.uscSisetuCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscSisetuCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscSisetuCmb.Location = New System.Drawing.Point(30, 30)
        Me.uscSisetuCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscSisetuCmb.Name = "uscSisetuCmb"
        Me.uscSisetuCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.sisetu_nm
        Me.uscSisetuCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscSisetuCmb.Prp_LblFontSize = 12.0!
        Me.uscSisetuCmb.Prp_LblTitle = "学　校"
        Me.uscSisetuCmb.Size = New System.Drawing.Size(584, 28)
        Me.uscSisetuCmb.TabIndex = 0
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscEdaCmb.Location = New System.Drawing.Point(30, 80)
        Me.uscEdaCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEdaCmb.Name = "uscEdaCmb"
        Me.uscEdaCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscEdaCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEdaCmb.Prp_LblFontSize = 12.0!
        Me.uscEdaCmb.Prp_LblTitle = "枝　番"
        Me.uscEdaCmb.Size = New System.Drawing.Size(276, 28)
        Me.uscEdaCmb.TabIndex = 1
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(30, 136)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_DateRange = ComCalLib.clsEnum.e_date_range.none
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.uscDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_InitDate = ComCalLib.clsEnum.e_init_date.this_m
        Me.uscDate.Prp_LblFontSize = 12.0!
        Me.uscDate.Prp_LblTitle = "日　付"
        Me.uscDate.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDate.Size = New System.Drawing.Size(684, 60)
        Me.uscDate.TabIndex = 2
        '
        'frmBaseDkSaveKon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscDate)
        Me.Controls.Add(Me.uscEdaCmb)
        Me.Controls.Add(Me.uscSisetuCmb)
        Me.Name = "frmBaseDkSaveKon"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.uscSavePlace, 0)
        Me.Controls.SetChildIndex(Me.uscFolderName, 0)
        Me.Controls.SetChildIndex(Me.uscFolderCreateChk, 0)
        Me.Controls.SetChildIndex(Me.btnSave, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscSisetuCmb, 0)
        Me.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.Controls.SetChildIndex(Me.uscDate, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscSisetuCmb As ComCalLib.uscComCmb
    Protected WithEvents uscEdaCmb As ComCalLib.uscComCmb
    Protected WithEvents uscDate As ComCalLib.uscComDateFromTo
End Class
