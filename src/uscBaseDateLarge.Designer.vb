<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscBaseDateLarge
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscBaseDateLarge))
        Me.lblD = New System.Windows.Forms.Label
        Me.lblM = New System.Windows.Forms.Label
        Me.lblY = New System.Windows.Forms.Label
        Me.lblWeek = New System.Windows.Forms.Label
        Me.lblWareki = New System.Windows.Forms.Label
        Me.nudD = New ComCalLib.nudNumericUpDown
        Me.nudM = New ComCalLib.nudNumericUpDown
        Me.nudY = New ComCalLib.nudNumericUpDown
        Me.btnList = New ComCalLib.btnButton
        Me.nudDText = New ComCalLib.nudNumericUpDown
        Me.nudMText = New ComCalLib.nudNumericUpDown
        Me.nudYText = New ComCalLib.nudNumericUpDown
        CType(Me.nudD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudYText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblD
        '
        Me.lblD.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.lblD.Location = New System.Drawing.Point(251, 2)
        Me.lblD.Margin = New System.Windows.Forms.Padding(7, 0, 7, 0)
        Me.lblD.Name = "lblD"
        Me.lblD.Size = New System.Drawing.Size(37, 24)
        Me.lblD.TabIndex = 169
        Me.lblD.Text = "日"
        '
        'lblM
        '
        Me.lblM.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.lblM.Location = New System.Drawing.Point(165, 3)
        Me.lblM.Margin = New System.Windows.Forms.Padding(7, 0, 7, 0)
        Me.lblM.Name = "lblM"
        Me.lblM.Size = New System.Drawing.Size(31, 23)
        Me.lblM.TabIndex = 168
        Me.lblM.Text = "月"
        '
        'lblY
        '
        Me.lblY.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.lblY.Location = New System.Drawing.Point(81, 2)
        Me.lblY.Margin = New System.Windows.Forms.Padding(7, 0, 7, 0)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(27, 23)
        Me.lblY.TabIndex = 167
        Me.lblY.Text = "年"
        '
        'lblWeek
        '
        Me.lblWeek.AutoSize = True
        Me.lblWeek.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.lblWeek.Location = New System.Drawing.Point(290, 3)
        Me.lblWeek.Margin = New System.Windows.Forms.Padding(7, 0, 7, 0)
        Me.lblWeek.Name = "lblWeek"
        Me.lblWeek.Size = New System.Drawing.Size(54, 22)
        Me.lblWeek.TabIndex = 166
        Me.lblWeek.Text = "月曜"
        '
        'lblWareki
        '
        Me.lblWareki.AutoSize = True
        Me.lblWareki.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.lblWareki.Location = New System.Drawing.Point(0, 33)
        Me.lblWareki.Margin = New System.Windows.Forms.Padding(7, 0, 7, 0)
        Me.lblWareki.Name = "lblWareki"
        Me.lblWareki.Size = New System.Drawing.Size(120, 22)
        Me.lblWareki.TabIndex = 165
        Me.lblWareki.Text = "(平成XX年)"
        '
        'nudD
        '
        Me.nudD.BackColor = System.Drawing.Color.White
        Me.nudD.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.nudD.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudD.InterceptArrowKeys = False
        Me.nudD.Location = New System.Drawing.Point(230, 0)
        Me.nudD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudD.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudD.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nudD.Name = "nudD"
        Me.nudD.Prp_SelectedEvent = False
        Me.nudD.Size = New System.Drawing.Size(17, 29)
        Me.nudD.TabIndex = 172
        Me.nudD.TabStop = False
        Me.nudD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudM
        '
        Me.nudM.BackColor = System.Drawing.Color.White
        Me.nudM.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.nudM.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudM.InterceptArrowKeys = False
        Me.nudM.Location = New System.Drawing.Point(146, 0)
        Me.nudM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudM.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudM.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.nudM.Name = "nudM"
        Me.nudM.Prp_SelectedEvent = False
        Me.nudM.Size = New System.Drawing.Size(17, 29)
        Me.nudM.TabIndex = 171
        Me.nudM.TabStop = False
        Me.nudM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudY
        '
        Me.nudY.BackColor = System.Drawing.Color.White
        Me.nudY.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.nudY.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudY.InterceptArrowKeys = False
        Me.nudY.Location = New System.Drawing.Point(61, 0)
        Me.nudY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudY.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudY.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.nudY.Name = "nudY"
        Me.nudY.Prp_SelectedEvent = False
        Me.nudY.Size = New System.Drawing.Size(17, 29)
        Me.nudY.TabIndex = 170
        Me.nudY.TabStop = False
        Me.nudY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnList
        '
        Me.btnList.BackColor = System.Drawing.Color.Linen
        Me.btnList.BackgroundImage = CType(resources.GetObject("btnList.BackgroundImage"), System.Drawing.Image)
        Me.btnList.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.btnList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnList.Location = New System.Drawing.Point(199, 30)
        Me.btnList.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.btnList.MaximumSize = New System.Drawing.Size(150, 30)
        Me.btnList.MinimumSize = New System.Drawing.Size(150, 30)
        Me.btnList.Name = "btnList"
        Me.btnList.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w150h30
        Me.btnList.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnList.Size = New System.Drawing.Size(150, 30)
        Me.btnList.TabIndex = 164
        Me.btnList.Text = "献立一覧 ▼"
        Me.btnList.UseVisualStyleBackColor = False
        '
        'nudDText
        '
        Me.nudDText.BackColor = System.Drawing.Color.White
        Me.nudDText.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.nudDText.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudDText.InterceptArrowKeys = False
        Me.nudDText.Location = New System.Drawing.Point(199, 0)
        Me.nudDText.Margin = New System.Windows.Forms.Padding(6, 7, 6, 7)
        Me.nudDText.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudDText.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDText.Name = "nudDText"
        Me.nudDText.Size = New System.Drawing.Size(48, 29)
        Me.nudDText.TabIndex = 163
        Me.nudDText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudDText.Value = New Decimal(New Integer() {31, 0, 0, 0})
        '
        'nudMText
        '
        Me.nudMText.BackColor = System.Drawing.Color.White
        Me.nudMText.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.nudMText.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudMText.InterceptArrowKeys = False
        Me.nudMText.Location = New System.Drawing.Point(114, 0)
        Me.nudMText.Margin = New System.Windows.Forms.Padding(6, 7, 6, 7)
        Me.nudMText.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudMText.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMText.Name = "nudMText"
        Me.nudMText.Size = New System.Drawing.Size(49, 29)
        Me.nudMText.TabIndex = 162
        Me.nudMText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudMText.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'nudYText
        '
        Me.nudYText.BackColor = System.Drawing.Color.White
        Me.nudYText.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.nudYText.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudYText.InterceptArrowKeys = False
        Me.nudYText.Location = New System.Drawing.Point(0, 0)
        Me.nudYText.Margin = New System.Windows.Forms.Padding(6, 7, 6, 7)
        Me.nudYText.Maximum = New Decimal(New Integer() {2030, 0, 0, 0})
        Me.nudYText.Minimum = New Decimal(New Integer() {1995, 0, 0, 0})
        Me.nudYText.Name = "nudYText"
        Me.nudYText.Size = New System.Drawing.Size(78, 29)
        Me.nudYText.TabIndex = 161
        Me.nudYText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudYText.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'uscBaseDateLarge
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.nudD)
        Me.Controls.Add(Me.nudM)
        Me.Controls.Add(Me.nudY)
        Me.Controls.Add(Me.lblD)
        Me.Controls.Add(Me.lblM)
        Me.Controls.Add(Me.lblY)
        Me.Controls.Add(Me.btnList)
        Me.Controls.Add(Me.nudDText)
        Me.Controls.Add(Me.nudMText)
        Me.Controls.Add(Me.nudYText)
        Me.Controls.Add(Me.lblWeek)
        Me.Controls.Add(Me.lblWareki)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 16.0!)
        Me.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.Name = "uscBaseDateLarge"
        Me.Size = New System.Drawing.Size(600, 62)
        CType(Me.nudD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudYText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lblD As System.Windows.Forms.Label
    Public WithEvents lblM As System.Windows.Forms.Label
    Public WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents btnList As btnButton
    Public WithEvents nudDText As nudNumericUpDown
    Public WithEvents nudMText As nudNumericUpDown
    Public WithEvents nudYText As nudNumericUpDown
    Public WithEvents lblWeek As System.Windows.Forms.Label
    Public WithEvents lblWareki As System.Windows.Forms.Label
    Friend WithEvents nudD As nudNumericUpDown
    Friend WithEvents nudM As nudNumericUpDown
    Friend WithEvents nudY As nudNumericUpDown

End Class
