<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComDateLarge
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.uscDateFrom = New ComCalLib.uscBaseDateLarge()
        Me.SuspendLayout()
        '
        'uscDateFrom
        '
        Me.uscDateFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscDateFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.uscDateFrom.Location = New System.Drawing.Point(0, 0)
        Me.uscDateFrom.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.uscDateFrom.Name = "uscDateFrom"
        Me.uscDateFrom.Prp_Date = New Date(2013, 7, 29, 0, 0, 0, 0)
        Me.uscDateFrom.Prp_FmtYmd = Global.ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.uscDateFrom.Prp_VisibleListBtn = Global.ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDateFrom.Prp_VisibleWareki = Global.ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDateFrom.Prp_VisibleWeek = False
        Me.uscDateFrom.Size = New System.Drawing.Size(549, 60)
        Me.uscDateFrom.TabIndex = 0
        '
        'uscComDateLarge
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.uscDateFrom)
        Me.Name = "uscComDateLarge"
        Me.Size = New System.Drawing.Size(674, 59)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uscDateFrom As uscBaseDateLarge

End Class
