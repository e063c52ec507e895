<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintSStkin
    Inherits ComCalLib.frmBasePrintKon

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
        Me.uscShiharaiCmb = New ComCalLib.uscComCmbFromTo()
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscDate
        '
        Me.uscDate.Prp_DateRange = ComCalLib.clsEnum.e_date_range.year
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymm
        Me.uscDate.Prp_VisibleTo = False
        Me.uscDate.Prp_VisibleWeek = False
        Me.uscDate.Size = New System.Drawing.Size(432, 65)
        '
        'uscShiharaiCmb
        '
        Me.uscShiharaiCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscShiharaiCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscShiharaiCmb.Location = New System.Drawing.Point(20, 210)
        Me.uscShiharaiCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscShiharaiCmb.Name = "uscShiharaiCmb"
        Me.uscShiharaiCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.shiharaibun
        Me.uscShiharaiCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscShiharaiCmb.Prp_LblFontSize = 14.0!
        Me.uscShiharaiCmb.Prp_LblTitle = "支払分類"
        Me.uscShiharaiCmb.Size = New System.Drawing.Size(648, 31)
        Me.uscShiharaiCmb.TabIndex = 2
        '
        'frmBasePrintSStkin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscShiharaiCmb)
        Me.Name = "frmBasePrintSStkin"
        Me.Prp_VisibleBtnEiy = False
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscShiharaiCmb, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents uscShiharaiCmb As uscComCmbFromTo
End Class
