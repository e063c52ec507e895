<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintHoukoku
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
        Me.LblLabel1 = New ComCalLib.lblLabel
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscDate
        '
        Me.uscDate.Prp_DateRange = ComCalLib.clsEnum.e_date_range.week
        Me.uscDate.Prp_InitDate = ComCalLib.clsEnum.e_init_date.today
        '
        'LblLabel1
        '
        Me.LblLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel1.Location = New System.Drawing.Point(723, 132)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(142, 29)
        Me.LblLabel1.TabIndex = 907
        Me.LblLabel1.Text = "までの１週間"
        Me.LblLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmBasePrintHoukoku
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.LblLabel1)
        Me.Name = "frmBasePrintHoukoku"
        Me.Prp_VisibleBtnEiy = False
        Me.Prp_VisibleBtnOin = False
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.LblLabel1, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents LblLabel1 As ComCalLib.lblLabel

End Class
