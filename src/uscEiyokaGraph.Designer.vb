<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscEiyokaGraph
    Inherits uscGraphImgBar

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "デザイナー定義"
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData10 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData9 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData8 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData7 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData6 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData5 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData4 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData3 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData2 As ComCalLib.lblLabel
    ''' <summary>
    ''' データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblData1 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase10 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase9 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase8 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase7 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase6 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase5 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase4 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase3 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase2 As ComCalLib.lblLabel
    ''' <summary>
    ''' 比較データラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblBase1 As ComCalLib.lblLabel
    ''' <summary>
    ''' グラフ説明ラベル（緑）
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblGraph_G As ComCalLib.lblLabel
    ''' <summary>
    ''' グラフ説明ラベル（赤）
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblGraph_R As ComCalLib.lblLabel
    ''' <summary>
    ''' グラフ説明ラベル（黄）
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblGraph_Y As ComCalLib.lblLabel
    ''' <summary>
    ''' 単位表示ラベル
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents lblPercent As ComCalLib.lblLabel
#End Region

    ' コンポーネント デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使用して変更できます。  
    ' コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblData10 = New ComCalLib.lblLabel
        Me.lblData9 = New ComCalLib.lblLabel
        Me.lblData8 = New ComCalLib.lblLabel
        Me.lblData7 = New ComCalLib.lblLabel
        Me.lblData6 = New ComCalLib.lblLabel
        Me.lblData5 = New ComCalLib.lblLabel
        Me.lblData4 = New ComCalLib.lblLabel
        Me.lblData3 = New ComCalLib.lblLabel
        Me.lblData2 = New ComCalLib.lblLabel
        Me.lblData1 = New ComCalLib.lblLabel
        Me.lblBase10 = New ComCalLib.lblLabel
        Me.lblBase9 = New ComCalLib.lblLabel
        Me.lblBase8 = New ComCalLib.lblLabel
        Me.lblBase7 = New ComCalLib.lblLabel
        Me.lblBase6 = New ComCalLib.lblLabel
        Me.lblBase5 = New ComCalLib.lblLabel
        Me.lblBase4 = New ComCalLib.lblLabel
        Me.lblBase3 = New ComCalLib.lblLabel
        Me.lblBase2 = New ComCalLib.lblLabel
        Me.lblBase1 = New ComCalLib.lblLabel
        Me.lblGraph_Y = New ComCalLib.lblLabel
        Me.lblGraph_R = New ComCalLib.lblLabel
        Me.lblGraph_G = New ComCalLib.lblLabel
        Me.lblPercent = New ComCalLib.lblLabel
        CType(Me.spdListImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'spdListImg
        '
        Me.spdListImg.Size = New System.Drawing.Size(800, 133)
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.lblPercent)
        Me.pnlPanel.Controls.Add(Me.lblGraph_G)
        Me.pnlPanel.Controls.Add(Me.lblGraph_R)
        Me.pnlPanel.Controls.Add(Me.lblGraph_Y)
        Me.pnlPanel.Controls.Add(Me.lblData10)
        Me.pnlPanel.Controls.Add(Me.lblData9)
        Me.pnlPanel.Controls.Add(Me.lblData8)
        Me.pnlPanel.Controls.Add(Me.lblData7)
        Me.pnlPanel.Controls.Add(Me.lblData6)
        Me.pnlPanel.Controls.Add(Me.lblData5)
        Me.pnlPanel.Controls.Add(Me.lblData4)
        Me.pnlPanel.Controls.Add(Me.lblData3)
        Me.pnlPanel.Controls.Add(Me.lblData2)
        Me.pnlPanel.Controls.Add(Me.lblData1)
        Me.pnlPanel.Controls.Add(Me.lblBase10)
        Me.pnlPanel.Controls.Add(Me.lblBase9)
        Me.pnlPanel.Controls.Add(Me.lblBase8)
        Me.pnlPanel.Controls.Add(Me.lblBase7)
        Me.pnlPanel.Controls.Add(Me.lblBase6)
        Me.pnlPanel.Controls.Add(Me.lblBase5)
        Me.pnlPanel.Controls.Add(Me.lblBase4)
        Me.pnlPanel.Controls.Add(Me.lblBase3)
        Me.pnlPanel.Controls.Add(Me.lblBase2)
        Me.pnlPanel.Controls.Add(Me.lblBase1)
        Me.pnlPanel.Size = New System.Drawing.Size(800, 133)
        Me.pnlPanel.Controls.SetChildIndex(Me.spdListImg, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase1, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase2, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase3, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase4, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase5, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase6, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase7, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase8, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase9, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblBase10, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData1, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData2, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData3, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData4, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData5, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData6, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData7, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData8, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData9, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblData10, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblGraph_Y, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblGraph_R, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblGraph_G, 0)
        Me.pnlPanel.Controls.SetChildIndex(Me.lblPercent, 0)
        '
        'lblData10
        '
        Me.lblData10.BackColor = System.Drawing.Color.White
        Me.lblData10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData10.Location = New System.Drawing.Point(598, 55)
        Me.lblData10.Name = "lblData10"
        Me.lblData10.Size = New System.Drawing.Size(41, 12)
        Me.lblData10.TabIndex = 254
        Me.lblData10.Text = "100.1%"
        Me.lblData10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData9
        '
        Me.lblData9.BackColor = System.Drawing.Color.White
        Me.lblData9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData9.Location = New System.Drawing.Point(551, 55)
        Me.lblData9.Name = "lblData9"
        Me.lblData9.Size = New System.Drawing.Size(41, 12)
        Me.lblData9.TabIndex = 253
        Me.lblData9.Text = "100.1%"
        Me.lblData9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData8
        '
        Me.lblData8.BackColor = System.Drawing.Color.White
        Me.lblData8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData8.Location = New System.Drawing.Point(504, 55)
        Me.lblData8.Name = "lblData8"
        Me.lblData8.Size = New System.Drawing.Size(41, 12)
        Me.lblData8.TabIndex = 252
        Me.lblData8.Text = "100.1%"
        Me.lblData8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData7
        '
        Me.lblData7.BackColor = System.Drawing.Color.White
        Me.lblData7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData7.Location = New System.Drawing.Point(457, 55)
        Me.lblData7.Name = "lblData7"
        Me.lblData7.Size = New System.Drawing.Size(41, 12)
        Me.lblData7.TabIndex = 251
        Me.lblData7.Text = "100.1%"
        Me.lblData7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData6
        '
        Me.lblData6.BackColor = System.Drawing.Color.White
        Me.lblData6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData6.Location = New System.Drawing.Point(409, 55)
        Me.lblData6.Name = "lblData6"
        Me.lblData6.Size = New System.Drawing.Size(41, 12)
        Me.lblData6.TabIndex = 250
        Me.lblData6.Text = "100.1%"
        Me.lblData6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData5
        '
        Me.lblData5.BackColor = System.Drawing.Color.White
        Me.lblData5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData5.Location = New System.Drawing.Point(356, 55)
        Me.lblData5.Name = "lblData5"
        Me.lblData5.Size = New System.Drawing.Size(41, 12)
        Me.lblData5.TabIndex = 249
        Me.lblData5.Text = "100.1%"
        Me.lblData5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData4
        '
        Me.lblData4.BackColor = System.Drawing.Color.White
        Me.lblData4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData4.Location = New System.Drawing.Point(302, 55)
        Me.lblData4.Name = "lblData4"
        Me.lblData4.Size = New System.Drawing.Size(41, 12)
        Me.lblData4.TabIndex = 248
        Me.lblData4.Text = "100.1%"
        Me.lblData4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData3
        '
        Me.lblData3.BackColor = System.Drawing.Color.White
        Me.lblData3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData3.Location = New System.Drawing.Point(255, 55)
        Me.lblData3.Name = "lblData3"
        Me.lblData3.Size = New System.Drawing.Size(41, 12)
        Me.lblData3.TabIndex = 247
        Me.lblData3.Text = "100.1%"
        Me.lblData3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData2
        '
        Me.lblData2.BackColor = System.Drawing.Color.White
        Me.lblData2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData2.Location = New System.Drawing.Point(208, 55)
        Me.lblData2.Name = "lblData2"
        Me.lblData2.Size = New System.Drawing.Size(41, 12)
        Me.lblData2.TabIndex = 246
        Me.lblData2.Text = "100.1%"
        Me.lblData2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblData1
        '
        Me.lblData1.BackColor = System.Drawing.Color.White
        Me.lblData1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblData1.Location = New System.Drawing.Point(161, 55)
        Me.lblData1.Name = "lblData1"
        Me.lblData1.Size = New System.Drawing.Size(41, 12)
        Me.lblData1.TabIndex = 245
        Me.lblData1.Text = "100.1%"
        Me.lblData1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase10
        '
        Me.lblBase10.BackColor = System.Drawing.Color.White
        Me.lblBase10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase10.Location = New System.Drawing.Point(598, 33)
        Me.lblBase10.Name = "lblBase10"
        Me.lblBase10.Size = New System.Drawing.Size(41, 12)
        Me.lblBase10.TabIndex = 244
        Me.lblBase10.Text = "100.1%"
        Me.lblBase10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase9
        '
        Me.lblBase9.BackColor = System.Drawing.Color.White
        Me.lblBase9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase9.Location = New System.Drawing.Point(551, 33)
        Me.lblBase9.Name = "lblBase9"
        Me.lblBase9.Size = New System.Drawing.Size(41, 12)
        Me.lblBase9.TabIndex = 243
        Me.lblBase9.Text = "100.1%"
        Me.lblBase9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase8
        '
        Me.lblBase8.BackColor = System.Drawing.Color.White
        Me.lblBase8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase8.Location = New System.Drawing.Point(504, 33)
        Me.lblBase8.Name = "lblBase8"
        Me.lblBase8.Size = New System.Drawing.Size(41, 12)
        Me.lblBase8.TabIndex = 242
        Me.lblBase8.Text = "100.1%"
        Me.lblBase8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase7
        '
        Me.lblBase7.BackColor = System.Drawing.Color.White
        Me.lblBase7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase7.Location = New System.Drawing.Point(457, 33)
        Me.lblBase7.Name = "lblBase7"
        Me.lblBase7.Size = New System.Drawing.Size(41, 12)
        Me.lblBase7.TabIndex = 241
        Me.lblBase7.Text = "100.1%"
        Me.lblBase7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase6
        '
        Me.lblBase6.BackColor = System.Drawing.Color.White
        Me.lblBase6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase6.Location = New System.Drawing.Point(409, 33)
        Me.lblBase6.Name = "lblBase6"
        Me.lblBase6.Size = New System.Drawing.Size(41, 12)
        Me.lblBase6.TabIndex = 240
        Me.lblBase6.Text = "100.1%"
        Me.lblBase6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase5
        '
        Me.lblBase5.BackColor = System.Drawing.Color.White
        Me.lblBase5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase5.Location = New System.Drawing.Point(356, 33)
        Me.lblBase5.Name = "lblBase5"
        Me.lblBase5.Size = New System.Drawing.Size(41, 12)
        Me.lblBase5.TabIndex = 239
        Me.lblBase5.Text = "100.1%"
        Me.lblBase5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase4
        '
        Me.lblBase4.BackColor = System.Drawing.Color.White
        Me.lblBase4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase4.Location = New System.Drawing.Point(302, 33)
        Me.lblBase4.Name = "lblBase4"
        Me.lblBase4.Size = New System.Drawing.Size(41, 12)
        Me.lblBase4.TabIndex = 238
        Me.lblBase4.Text = "100.1%"
        Me.lblBase4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase3
        '
        Me.lblBase3.BackColor = System.Drawing.Color.White
        Me.lblBase3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase3.Location = New System.Drawing.Point(255, 33)
        Me.lblBase3.Name = "lblBase3"
        Me.lblBase3.Size = New System.Drawing.Size(41, 12)
        Me.lblBase3.TabIndex = 237
        Me.lblBase3.Text = "100.1%"
        Me.lblBase3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2
        '
        Me.lblBase2.BackColor = System.Drawing.Color.White
        Me.lblBase2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2.Location = New System.Drawing.Point(208, 33)
        Me.lblBase2.Name = "lblBase2"
        Me.lblBase2.Size = New System.Drawing.Size(41, 12)
        Me.lblBase2.TabIndex = 236
        Me.lblBase2.Text = "100.1%"
        Me.lblBase2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1
        '
        Me.lblBase1.BackColor = System.Drawing.Color.White
        Me.lblBase1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1.Location = New System.Drawing.Point(161, 33)
        Me.lblBase1.Name = "lblBase1"
        Me.lblBase1.Size = New System.Drawing.Size(41, 12)
        Me.lblBase1.TabIndex = 235
        Me.lblBase1.Text = "100.1%"
        Me.lblBase1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGraph_Y
        '
        Me.lblGraph_Y.BackColor = System.Drawing.Color.White
        Me.lblGraph_Y.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGraph_Y.ForeColor = System.Drawing.Color.Goldenrod
        Me.lblGraph_Y.Location = New System.Drawing.Point(161, 84)
        Me.lblGraph_Y.Name = "lblGraph_Y"
        Me.lblGraph_Y.Size = New System.Drawing.Size(142, 18)
        Me.lblGraph_Y.TabIndex = 255
        Me.lblGraph_Y.Text = "(黄)熱や力の元になる"
        Me.lblGraph_Y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGraph_R
        '
        Me.lblGraph_R.BackColor = System.Drawing.Color.White
        Me.lblGraph_R.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGraph_R.ForeColor = System.Drawing.Color.Red
        Me.lblGraph_R.Location = New System.Drawing.Point(334, 84)
        Me.lblGraph_R.Name = "lblGraph_R"
        Me.lblGraph_R.Size = New System.Drawing.Size(142, 18)
        Me.lblGraph_R.TabIndex = 256
        Me.lblGraph_R.Text = "(赤)血や肉になる"
        Me.lblGraph_R.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGraph_G
        '
        Me.lblGraph_G.BackColor = System.Drawing.Color.White
        Me.lblGraph_G.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGraph_G.ForeColor = System.Drawing.Color.Green
        Me.lblGraph_G.Location = New System.Drawing.Point(497, 84)
        Me.lblGraph_G.Name = "lblGraph_G"
        Me.lblGraph_G.Size = New System.Drawing.Size(142, 18)
        Me.lblGraph_G.TabIndex = 257
        Me.lblGraph_G.Text = "(緑)体の調子を整える"
        Me.lblGraph_G.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPercent
        '
        Me.lblPercent.BackColor = System.Drawing.Color.White
        Me.lblPercent.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPercent.Location = New System.Drawing.Point(3, 12)
        Me.lblPercent.Name = "lblPercent"
        Me.lblPercent.Size = New System.Drawing.Size(29, 15)
        Me.lblPercent.TabIndex = 258
        Me.lblPercent.Text = "(％)"
        Me.lblPercent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscEiyokaGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscEiyokaGraph"
        Me.Size = New System.Drawing.Size(800, 133)
        CType(Me.spdListImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
