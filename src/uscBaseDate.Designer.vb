<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscBaseDate
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscBaseDate))
        Me.lblWeek = New System.Windows.Forms.Label
        Me.lblWareki = New System.Windows.Forms.Label
        Me.lblY = New System.Windows.Forms.Label
        Me.lblM = New System.Windows.Forms.Label
        Me.lblD = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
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
        'lblWeek
        '
        Me.lblWeek.AutoSize = True
        Me.lblWeek.Location = New System.Drawing.Point(206, 5)
        Me.lblWeek.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWeek.Name = "lblWeek"
        Me.lblWeek.Size = New System.Drawing.Size(40, 16)
        Me.lblWeek.TabIndex = 153
        Me.lblWeek.Text = "月曜"
        '
        'lblWareki
        '
        Me.lblWareki.AutoSize = True
        Me.lblWareki.Location = New System.Drawing.Point(0, 31)
        Me.lblWareki.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWareki.Name = "lblWareki"
        Me.lblWareki.Size = New System.Drawing.Size(88, 16)
        Me.lblWareki.TabIndex = 152
        Me.lblWareki.Text = "(平成XX年)"
        '
        'lblY
        '
        Me.lblY.Location = New System.Drawing.Point(61, 5)
        Me.lblY.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(20, 16)
        Me.lblY.TabIndex = 158
        Me.lblY.Text = "年"
        '
        'lblM
        '
        Me.lblM.Location = New System.Drawing.Point(122, 5)
        Me.lblM.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblM.Name = "lblM"
        Me.lblM.Size = New System.Drawing.Size(20, 16)
        Me.lblM.TabIndex = 159
        Me.lblM.Text = "月"
        '
        'lblD
        '
        Me.lblD.Location = New System.Drawing.Point(183, 5)
        Me.lblD.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblD.Name = "lblD"
        Me.lblD.Size = New System.Drawing.Size(20, 16)
        Me.lblD.TabIndex = 160
        Me.lblD.Text = "日"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(61, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 16)
        Me.Label1.TabIndex = 158
        Me.Label1.Text = "年"
        '
        'nudD
        '
        Me.nudD.BackColor = System.Drawing.Color.White
        Me.nudD.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.nudD.InterceptArrowKeys = False
        Me.nudD.Location = New System.Drawing.Point(167, 0)
        Me.nudD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudD.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudD.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nudD.Name = "nudD"
        Me.nudD.Prp_SelectedEvent = False
        Me.nudD.Size = New System.Drawing.Size(17, 26)
        Me.nudD.TabIndex = 5
        Me.nudD.TabStop = False
        Me.nudD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudM
        '
        Me.nudM.BackColor = System.Drawing.Color.White
        Me.nudM.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.nudM.InterceptArrowKeys = False
        Me.nudM.Location = New System.Drawing.Point(105, 0)
        Me.nudM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudM.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudM.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.nudM.Name = "nudM"
        Me.nudM.Prp_SelectedEvent = False
        Me.nudM.Size = New System.Drawing.Size(17, 26)
        Me.nudM.TabIndex = 3
        Me.nudM.TabStop = False
        Me.nudM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudY
        '
        Me.nudY.BackColor = System.Drawing.Color.White
        Me.nudY.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.nudY.InterceptArrowKeys = False
        Me.nudY.Location = New System.Drawing.Point(44, 0)
        Me.nudY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudY.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudY.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.nudY.Name = "nudY"
        Me.nudY.Prp_SelectedEvent = False
        Me.nudY.Size = New System.Drawing.Size(17, 26)
        Me.nudY.TabIndex = 1
        Me.nudY.TabStop = False
        Me.nudY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnList
        '
        Me.btnList.BackColor = System.Drawing.Color.Linen
        Me.btnList.BackgroundImage = CType(resources.GetObject("btnList.BackgroundImage"), System.Drawing.Image)
        Me.btnList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnList.Location = New System.Drawing.Point(119, 26)
        Me.btnList.MaximumSize = New System.Drawing.Size(120, 27)
        Me.btnList.MinimumSize = New System.Drawing.Size(120, 27)
        Me.btnList.Name = "btnList"
        Me.btnList.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h27
        Me.btnList.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnList.Size = New System.Drawing.Size(120, 27)
        Me.btnList.TabIndex = 6
        Me.btnList.Text = "献立一覧 ▼"
        Me.btnList.UseVisualStyleBackColor = False
        '
        'nudDText
        '
        Me.nudDText.BackColor = System.Drawing.Color.White
        Me.nudDText.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.nudDText.InterceptArrowKeys = False
        Me.nudDText.Location = New System.Drawing.Point(142, 0)
        Me.nudDText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudDText.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudDText.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDText.Name = "nudDText"
        Me.nudDText.Size = New System.Drawing.Size(41, 26)
        Me.nudDText.TabIndex = 4
        Me.nudDText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudDText.Value = New Decimal(New Integer() {31, 0, 0, 0})
        '
        'nudMText
        '
        Me.nudMText.BackColor = System.Drawing.Color.White
        Me.nudMText.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.nudMText.InterceptArrowKeys = False
        Me.nudMText.Location = New System.Drawing.Point(81, 0)
        Me.nudMText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudMText.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudMText.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMText.Name = "nudMText"
        Me.nudMText.Size = New System.Drawing.Size(41, 26)
        Me.nudMText.TabIndex = 2
        Me.nudMText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudMText.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'nudYText
        '
        Me.nudYText.BackColor = System.Drawing.Color.White
        Me.nudYText.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.nudYText.InterceptArrowKeys = False
        Me.nudYText.Location = New System.Drawing.Point(0, 0)
        Me.nudYText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nudYText.Maximum = New Decimal(New Integer() {2030, 0, 0, 0})
        Me.nudYText.Minimum = New Decimal(New Integer() {1995, 0, 0, 0})
        Me.nudYText.Name = "nudYText"
        Me.nudYText.Size = New System.Drawing.Size(61, 26)
        Me.nudYText.TabIndex = 0
        Me.nudYText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudYText.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'uscBaseDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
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
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "uscBaseDateEx"
        Me.Size = New System.Drawing.Size(331, 52)
        CType(Me.nudD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudYText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnList As ComCalLib.btnButton
    Public WithEvents lblWeek As System.Windows.Forms.Label
    Public WithEvents lblWareki As System.Windows.Forms.Label
    Public WithEvents lblY As System.Windows.Forms.Label
    Public WithEvents lblM As System.Windows.Forms.Label
    Public WithEvents lblD As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudY As ComCalLib.nudNumericUpDown
    Friend WithEvents nudM As ComCalLib.nudNumericUpDown
    Friend WithEvents nudD As ComCalLib.nudNumericUpDown
    Public WithEvents nudDText As ComCalLib.nudNumericUpDown
    Public WithEvents nudMText As ComCalLib.nudNumericUpDown
    Public WithEvents nudYText As ComCalLib.nudNumericUpDown

End Class
