Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComNum12
    Inherits ComCalLib.uscComBase12

    'Control は、Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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
        Me.pnlTani = New System.Windows.Forms.Panel
        Me.lblLine = New System.Windows.Forms.Label
        Me.lblTaniFrom = New System.Windows.Forms.Label
        Me.nudNum = New ComCalLib.nudNumericUpDown
        Me.pnlMain.SuspendLayout()
        Me.pnlTani.SuspendLayout()
        CType(Me.nudNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlTani)
        Me.pnlMain.Controls.Add(Me.nudNum)
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.pnlMain.Size = New System.Drawing.Size(122, 26)
        '
        'pnlTani
        '
        Me.pnlTani.Controls.Add(Me.lblLine)
        Me.pnlTani.Controls.Add(Me.lblTaniFrom)
        Me.pnlTani.Location = New System.Drawing.Point(55, 2)
        Me.pnlTani.Name = "pnlTani"
        Me.pnlTani.Size = New System.Drawing.Size(66, 23)
        Me.pnlTani.TabIndex = 136
        '
        'lblLine
        '
        Me.lblLine.BackColor = System.Drawing.Color.DarkGray
        Me.lblLine.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLine.Location = New System.Drawing.Point(0, 0)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(1, 23)
        Me.lblLine.TabIndex = 7
        '
        'lblTaniFrom
        '
        Me.lblTaniFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTaniFrom.Location = New System.Drawing.Point(0, 0)
        Me.lblTaniFrom.Name = "lblTaniFrom"
        Me.lblTaniFrom.Size = New System.Drawing.Size(65, 24)
        Me.lblTaniFrom.TabIndex = 139
        Me.lblTaniFrom.Text = "単位"
        Me.lblTaniFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudNum
        '
        Me.nudNum.Dock = System.Windows.Forms.DockStyle.Left
        Me.nudNum.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nudNum.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.nudNum.InterceptArrowKeys = False
        Me.nudNum.Location = New System.Drawing.Point(0, 2)
        Me.nudNum.Name = "nudNum"
        Me.nudNum.Size = New System.Drawing.Size(71, 23)
        Me.nudNum.TabIndex = 137
        Me.nudNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'uscComNum12
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Name = "uscComNum12"
        Me.Size = New System.Drawing.Size(254, 26)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlTani.ResumeLayout(False)
        CType(Me.nudNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTani As System.Windows.Forms.Panel
    Private WithEvents lblTaniFrom As System.Windows.Forms.Label
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Private WithEvents nudNum As ComCalLib.nudNumericUpDown

End Class
