<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscPFCGraph
    Inherits ComCalLib.uscBaseOrgPnl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.uscGraph_Sesshu = New ComCalLib.uscGraphImgRadar
        Me.uscGraph_PFC = New ComCalLib.uscGraphImgRadar
        Me.spdList_Sesshu = New ComCalLib.uscComList
        Me.spdList_PFC = New ComCalLib.uscComList
        Me.lblSesshu = New ComCalLib.lblLabel
        Me.lblPFC = New ComCalLib.lblLabel
        Me.pnlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.BackColor = System.Drawing.Color.White
        Me.pnlPanel.Controls.Add(Me.uscGraph_Sesshu)
        Me.pnlPanel.Controls.Add(Me.uscGraph_PFC)
        Me.pnlPanel.Controls.Add(Me.lblPFC)
        Me.pnlPanel.Controls.Add(Me.spdList_PFC)
        Me.pnlPanel.Controls.Add(Me.spdList_Sesshu)
        Me.pnlPanel.Controls.Add(Me.lblSesshu)
        Me.pnlPanel.Size = New System.Drawing.Size(835, 590)
        '
        'uscGraph_Sesshu
        '
        Me.uscGraph_Sesshu.BackColor = System.Drawing.Color.Transparent
        Me.uscGraph_Sesshu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscGraph_Sesshu.Location = New System.Drawing.Point(15, 28)
        Me.uscGraph_Sesshu.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGraph_Sesshu.Name = "uscGraph_Sesshu"
        Me.uscGraph_Sesshu.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscGraph_Sesshu.Size = New System.Drawing.Size(443, 350)
        Me.uscGraph_Sesshu.TabIndex = 0
        '
        'uscGraph_PFC
        '
        Me.uscGraph_PFC.BackColor = System.Drawing.Color.Transparent
        Me.uscGraph_PFC.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscGraph_PFC.Location = New System.Drawing.Point(235, 407)
        Me.uscGraph_PFC.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGraph_PFC.Name = "uscGraph_PFC"
        Me.uscGraph_PFC.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscGraph_PFC.Size = New System.Drawing.Size(281, 173)
        Me.uscGraph_PFC.TabIndex = 1
        '
        'spdList_Sesshu
        '
        Me.spdList_Sesshu.BackColor = System.Drawing.Color.Transparent
        Me.spdList_Sesshu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList_Sesshu.Location = New System.Drawing.Point(476, 60)
        Me.spdList_Sesshu.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList_Sesshu.Name = "spdList_Sesshu"
        Me.spdList_Sesshu.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList_Sesshu.Size = New System.Drawing.Size(344, 278)
        Me.spdList_Sesshu.TabIndex = 2
        '
        'spdList_PFC
        '
        Me.spdList_PFC.BackColor = System.Drawing.Color.Transparent
        Me.spdList_PFC.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList_PFC.Location = New System.Drawing.Point(533, 450)
        Me.spdList_PFC.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList_PFC.Name = "spdList_PFC"
        Me.spdList_PFC.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList_PFC.Size = New System.Drawing.Size(264, 80)
        Me.spdList_PFC.TabIndex = 3
        '
        'lblSesshu
        '
        Me.lblSesshu.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu.Location = New System.Drawing.Point(115, 4)
        Me.lblSesshu.Name = "lblSesshu"
        Me.lblSesshu.Size = New System.Drawing.Size(219, 20)
        Me.lblSesshu.TabIndex = 4
        Me.lblSesshu.Text = "一人あたり平均栄養摂取量"
        Me.lblSesshu.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblPFC
        '
        Me.lblPFC.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPFC.Location = New System.Drawing.Point(357, 384)
        Me.lblPFC.Name = "lblPFC"
        Me.lblPFC.Size = New System.Drawing.Size(68, 20)
        Me.lblPFC.TabIndex = 5
        Me.lblPFC.Text = "ＰＦＣ"
        Me.lblPFC.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'uscPFCGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscPFCGraph"
        Me.Size = New System.Drawing.Size(835, 590)
        Me.pnlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uscGraph_PFC As ComCalLib.uscGraphImgRadar
    Friend WithEvents uscGraph_Sesshu As ComCalLib.uscGraphImgRadar
    Friend WithEvents spdList_PFC As ComCalLib.uscComList
    Friend WithEvents spdList_Sesshu As ComCalLib.uscComList
    Friend WithEvents lblSesshu As ComCalLib.lblLabel
    Friend WithEvents lblPFC As ComCalLib.lblLabel
End Class
