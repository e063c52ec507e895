<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComDate
    Inherits ComCalLib.uscBaseOrg

    'UserControl は コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.uscDateFrom = New ComCalLib.uscBaseDate()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Text = "日　付"
        '
        'slcPanel
        '
        Me.slcPanel.Panel2.Controls.Add(Me.uscDateFrom)
        Me.slcPanel.Size = New System.Drawing.Size(392, 56)
        '
        'uscDateFrom
        '
        Me.uscDateFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscDateFrom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uscDateFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDateFrom.Location = New System.Drawing.Point(0, 0)
        Me.uscDateFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDateFrom.Name = "uscDateFrom"
        Me.uscDateFrom.Prp_Date = New Date(2012, 1, 1, 0, 0, 0, 0)
        Me.uscDateFrom.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.uscDateFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscDateFrom.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDateFrom.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscDateFrom.Size = New System.Drawing.Size(263, 56)
        Me.uscDateFrom.TabIndex = 2
        '
        'uscComDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComDate"
        Me.Size = New System.Drawing.Size(392, 56)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents uscDateFrom As uscBaseDate
End Class
