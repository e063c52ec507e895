<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseDkSaveGen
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
        Me.uscEdaCmb = New ComCalLib.uscComCmb
        Me.uscDate = New ComCalLib.uscComDateFromTo
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.TabIndex = 5
        '
        'uscFolderName
        '
        Me.uscFolderName.TabIndex = 2
        '
        'uscFolderCreateChk
        '
        Me.uscFolderCreateChk.TabIndex = 3
        '
        'uscComment
        '
        Me.uscComment.TabIndex = 6
        '
        'uscSavePlace
        '
        Me.uscSavePlace.TabIndex = 4
        '
        'btnExec
        '
        Me.btnExec.TabIndex = 7
        '
        'btnEnd
        '
        Me.btnEnd.TabIndex = 8
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscEdaCmb.Location = New System.Drawing.Point(30, 100)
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
        Me.uscDate.Location = New System.Drawing.Point(30, 30)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_DateRange = ComCalLib.clsEnum.e_date_range.year
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymm
        Me.uscDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_Genan = True
        Me.uscDate.Prp_InitDate = ComCalLib.clsEnum.e_init_date.this_m
        Me.uscDate.Prp_LblFontSize = 12.0!
        Me.uscDate.Prp_LblTitle = "年　月"
        Me.uscDate.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_VisibleTo = False
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDate.Prp_VisibleWeek = False
        Me.uscDate.Size = New System.Drawing.Size(378, 60)
        Me.uscDate.TabIndex = 0
        '
        'frmBaseDkSaveGen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscDate)
        Me.Controls.Add(Me.uscEdaCmb)
        Me.Name = "frmBaseDkSaveGen"
        Me.Controls.SetChildIndex(Me.btnExec, 0)
        Me.Controls.SetChildIndex(Me.uscProgress, 0)
        Me.Controls.SetChildIndex(Me.uscComment, 0)
        Me.Controls.SetChildIndex(Me.uscSavePlace, 0)
        Me.Controls.SetChildIndex(Me.uscFolderName, 0)
        Me.Controls.SetChildIndex(Me.uscFolderCreateChk, 0)
        Me.Controls.SetChildIndex(Me.btnSave, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscEdaCmb, 0)
        Me.Controls.SetChildIndex(Me.uscDate, 0)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscEdaCmb As ComCalLib.uscComCmb
    Protected WithEvents uscDate As ComCalLib.uscComDateFromTo
End Class
