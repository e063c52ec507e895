Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHPrintBaseKon
    Inherits ComCalLib.frmHPrintBaseItem

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uscRdoShurui = New ComCalLib.uscRadioGrpEx
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscRdoShurui
        '
        Me.uscRdoShurui.BackColor = System.Drawing.Color.Transparent
        Me.uscRdoShurui.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscRdoShurui.Location = New System.Drawing.Point(20, 200)
        Me.uscRdoShurui.Margin = New System.Windows.Forms.Padding(4)
        Me.uscRdoShurui.Name = "uscRdoShurui"
        Me.uscRdoShurui.Prp_BtnSize = New System.Drawing.Size(140, 23)
        Me.uscRdoShurui.Prp_BtnTitle1 = "予定献立"
        Me.uscRdoShurui.Prp_BtnTitle2 = "実績献立"
        Me.uscRdoShurui.Prp_BtnTitle3 = ""
        Me.uscRdoShurui.Prp_FlpFontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoShurui.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscRdoShurui.Prp_LblFontSize = 14.0!
        Me.uscRdoShurui.Prp_LblTitle = "種  別"
        Me.uscRdoShurui.Prp_PaddingLeft = 16
        Me.uscRdoShurui.Prp_SpaceSize = New System.Drawing.Size(0, 0)
        Me.uscRdoShurui.Size = New System.Drawing.Size(466, 28)
        Me.uscRdoShurui.TabIndex = 30
        '
        'frmHPrintBaseKon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.uscRdoShurui)
        Me.Name = "frmHPrintBaseKon"
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.uscRdoShurui, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents uscRdoShurui As ComCalLib.uscRadioGrpEx
End Class
