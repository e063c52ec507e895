<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscGraphImg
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
        Me.spdListImg_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.spdListImg = New FarPoint.Win.Spread.FpSpread
        Me.pnlPanel.SuspendLayout()
        CType(Me.spdListImg_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spdListImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.spdListImg)
        Me.pnlPanel.Size = New System.Drawing.Size(189, 113)
        '
        'spdListImg_Sheet1
        '
        Me.spdListImg_Sheet1.Reset()
        Me.spdListImg_Sheet1.SheetName = "Sheet1"
        '
        'spdListImg
        '
        Me.spdListImg.AccessibleDescription = "SpdList1, Sheet1, Row 0, Column 0, "
        Me.spdListImg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdListImg.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.spdListImg.Location = New System.Drawing.Point(0, 0)
        Me.spdListImg.Name = "spdListImg"
        Me.spdListImg.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdListImg_Sheet1})
        Me.spdListImg.Size = New System.Drawing.Size(189, 113)
        Me.spdListImg.TabIndex = 0
        '
        'uscGraphImg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscGraphImg"
        Me.Size = New System.Drawing.Size(189, 113)
        Me.pnlPanel.ResumeLayout(False)
        CType(Me.spdListImg_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spdListImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents spdListImg_Sheet1 As FarPoint.Win.Spread.SheetView
    Protected WithEvents spdListImg As FarPoint.Win.Spread.FpSpread

End Class
