Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditOrgTl
    Inherits ComCalLib.frmBaseEditOrg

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
        Me.tlsToolStrip = New ComCalLib.tlsToolStrip
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Location = New System.Drawing.Point(0, 65)
        Me.pnlEdit.Size = New System.Drawing.Size(1016, 570)
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(850, 52)
        '
        'tlsToolStrip
        '
        Me.tlsToolStrip.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.tlsToolStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tlsToolStrip.Location = New System.Drawing.Point(0, 24)
        Me.tlsToolStrip.Name = "tlsToolStrip"
        Me.tlsToolStrip.Prp_IconBtnSize = ComCalLib.clsEnum.e_icon_btn_size.w32h32
        Me.tlsToolStrip.Size = New System.Drawing.Size(1016, 25)
        Me.tlsToolStrip.TabIndex = 104
        '
        'frmBaseEditOrgTl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.tlsToolStrip)
        Me.Name = "frmBaseEditOrgTl"
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.tlsToolStrip, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents tlsToolStrip As ComCalLib.tlsToolStrip
End Class
