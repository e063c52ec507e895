<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseCalen
    Inherits ComCalLib.frmBaseOrg

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uscCalender = New ComCalLib.uscCalender
        Me.uscDate = New ComCalLib.uscComDate
        Me.pnlDate = New ComCalLib.pnlPanel
        Me.pnlDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(113, 237)
        Me.btnEnd.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnEnd.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnEnd.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnEnd.Size = New System.Drawing.Size(100, 30)
        Me.btnEnd.Text = "閉じる"
        Me.btnEnd.Visible = False
        '
        'uscCalender
        '
        Me.uscCalender.BackColor = System.Drawing.Color.Transparent
        Me.uscCalender.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscCalender.Location = New System.Drawing.Point(13, 40)
        Me.uscCalender.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCalender.Name = "uscCalender"
        Me.uscCalender.Prp_BtnSize = ComCalLib.clsEnum.e_com_size.small
        Me.uscCalender.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscCalender.Prp_Select = False
        Me.uscCalender.Prp_ThisMonth = True
        Me.uscCalender.Size = New System.Drawing.Size(200, 195)
        Me.uscCalender.TabIndex = 102
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(21, 2)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymm
        Me.uscDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_LblFontSize = 12.0!
        Me.uscDate.Prp_VisibleLabel = False
        Me.uscDate.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscDate.Size = New System.Drawing.Size(157, 29)
        Me.uscDate.TabIndex = 0
        '
        'pnlDate
        '
        Me.pnlDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDate.Controls.Add(Me.uscDate)
        Me.pnlDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlDate.Location = New System.Drawing.Point(14, 4)
        Me.pnlDate.Name = "pnlDate"
        Me.pnlDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.pnlDate.Size = New System.Drawing.Size(200, 32)
        Me.pnlDate.TabIndex = 104
        '
        'frmBaseCalen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(226, 241)
        Me.Controls.Add(Me.uscCalender)
        Me.Controls.Add(Me.pnlDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "frmBaseCalen"
        Me.Text = "frmBaseCalen"
        Me.Controls.SetChildIndex(Me.pnlDate, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscCalender, 0)
        Me.pnlDate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>カレンダーコンポーネント</summary>
    Friend WithEvents uscCalender As ComCalLib.uscCalender
    ''' <summary>空白解消</summary>
    Protected WithEvents uscDate As ComCalLib.uscComDate
    ''' <summary>パネル :ユーザーコントロール</summary>
    Protected WithEvents pnlDate As ComCalLib.pnlPanel
End Class
