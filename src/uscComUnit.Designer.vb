<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComUnit
    Inherits uscBaseOrg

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

    ' メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    ' Windows フォーム デザイナーを使用して変更できます。  
    ' コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uscEn4 = New ComCalLib.uscComNum()
        Me.uscEn3 = New ComCalLib.uscComNum()
        Me.uscEn2 = New ComCalLib.uscComNum()
        Me.uscEn1 = New ComCalLib.uscComNum()
        Me.uscKanzan4 = New ComCalLib.uscComNum()
        Me.uscKanzan3 = New ComCalLib.uscComNum()
        Me.uscKanzan2 = New ComCalLib.uscComNum()
        Me.uscKanzan1 = New ComCalLib.uscComNum()
        Me.txtTani4 = New ComCalLib.txtLengthTxt()
        Me.txtTani3 = New ComCalLib.txtLengthTxt()
        Me.txtTani2 = New ComCalLib.txtLengthTxt()
        Me.txtTani1 = New ComCalLib.txtLengthTxt()
        Me.UcpCornerLabel18 = New ComCalLib.lblCornerLabel()
        Me.UcpCornerLabel17 = New ComCalLib.lblCornerLabel()
        Me.UcpCornerLabel16 = New ComCalLib.lblCornerLabel()
        Me.UcpCornerLabel15 = New ComCalLib.lblCornerLabel()
        Me.UcpCornerLabel14 = New ComCalLib.lblCornerLabel()
        Me.UcpCornerLabel13 = New ComCalLib.lblCornerLabel()
        Me.UcpCornerLabel12 = New ComCalLib.lblCornerLabel()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Text = ""
        '
        'slcPanel
        '
        Me.slcPanel.Panel1Collapsed = True
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.uscEn4)
        Me.slcPanel.Panel2.Controls.Add(Me.uscEn3)
        Me.slcPanel.Panel2.Controls.Add(Me.uscEn2)
        Me.slcPanel.Panel2.Controls.Add(Me.uscEn1)
        Me.slcPanel.Panel2.Controls.Add(Me.uscKanzan4)
        Me.slcPanel.Panel2.Controls.Add(Me.uscKanzan3)
        Me.slcPanel.Panel2.Controls.Add(Me.uscKanzan2)
        Me.slcPanel.Panel2.Controls.Add(Me.uscKanzan1)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTani4)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTani3)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTani2)
        Me.slcPanel.Panel2.Controls.Add(Me.txtTani1)
        Me.slcPanel.Panel2.Controls.Add(Me.UcpCornerLabel18)
        Me.slcPanel.Panel2.Controls.Add(Me.UcpCornerLabel17)
        Me.slcPanel.Panel2.Controls.Add(Me.UcpCornerLabel16)
        Me.slcPanel.Panel2.Controls.Add(Me.UcpCornerLabel15)
        Me.slcPanel.Panel2.Controls.Add(Me.UcpCornerLabel14)
        Me.slcPanel.Panel2.Controls.Add(Me.UcpCornerLabel13)
        Me.slcPanel.Panel2.Controls.Add(Me.UcpCornerLabel12)
        Me.slcPanel.Size = New System.Drawing.Size(337, 135)
        '
        'uscEn4
        '
        Me.uscEn4.BackColor = System.Drawing.Color.Transparent
        Me.uscEn4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEn4.Location = New System.Drawing.Point(221, 104)
        Me.uscEn4.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEn4.Name = "uscEn4"
        Me.uscEn4.Prp_DecimalPlaces = 2
        Me.uscEn4.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEn4.Prp_Increment = 0.0!
        Me.uscEn4.Prp_Kanma = True
        Me.uscEn4.Prp_LblFontSize = 12.0!
        Me.uscEn4.Prp_MaxValue = New Decimal(New Integer() {99999999, 0, 0, 131072})
        Me.uscEn4.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEn4.Prp_Text = "0.00"
        Me.uscEn4.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEn4.Prp_VisibleLabel = False
        Me.uscEn4.Size = New System.Drawing.Size(116, 27)
        Me.uscEn4.TabIndex = 11
        '
        'uscEn3
        '
        Me.uscEn3.BackColor = System.Drawing.Color.Transparent
        Me.uscEn3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEn3.Location = New System.Drawing.Point(221, 78)
        Me.uscEn3.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEn3.Name = "uscEn3"
        Me.uscEn3.Prp_DecimalPlaces = 2
        Me.uscEn3.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEn3.Prp_Increment = 0.0!
        Me.uscEn3.Prp_Kanma = True
        Me.uscEn3.Prp_LblFontSize = 12.0!
        Me.uscEn3.Prp_MaxValue = New Decimal(New Integer() {99999999, 0, 0, 131072})
        Me.uscEn3.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEn3.Prp_Text = "0.00"
        Me.uscEn3.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEn3.Prp_VisibleLabel = False
        Me.uscEn3.Size = New System.Drawing.Size(116, 27)
        Me.uscEn3.TabIndex = 8
        '
        'uscEn2
        '
        Me.uscEn2.BackColor = System.Drawing.Color.Transparent
        Me.uscEn2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEn2.Location = New System.Drawing.Point(221, 52)
        Me.uscEn2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEn2.Name = "uscEn2"
        Me.uscEn2.Prp_DecimalPlaces = 2
        Me.uscEn2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEn2.Prp_Increment = 0.0!
        Me.uscEn2.Prp_Kanma = True
        Me.uscEn2.Prp_LblFontSize = 12.0!
        Me.uscEn2.Prp_MaxValue = New Decimal(New Integer() {99999999, 0, 0, 131072})
        Me.uscEn2.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEn2.Prp_Text = "0.00"
        Me.uscEn2.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEn2.Prp_VisibleLabel = False
        Me.uscEn2.Size = New System.Drawing.Size(116, 27)
        Me.uscEn2.TabIndex = 5
        '
        'uscEn1
        '
        Me.uscEn1.BackColor = System.Drawing.Color.Transparent
        Me.uscEn1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEn1.Location = New System.Drawing.Point(221, 26)
        Me.uscEn1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEn1.Name = "uscEn1"
        Me.uscEn1.Prp_DecimalPlaces = 2
        Me.uscEn1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscEn1.Prp_Kanma = True
        Me.uscEn1.Prp_LblFontSize = 12.0!
        Me.uscEn1.Prp_MaxValue = New Decimal(New Integer() {99999999, 0, 0, 131072})
        Me.uscEn1.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEn1.Prp_Text = "0.00"
        Me.uscEn1.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscEn1.Prp_VisibleLabel = False
        Me.uscEn1.Size = New System.Drawing.Size(116, 27)
        Me.uscEn1.TabIndex = 2
        '
        'uscKanzan4
        '
        Me.uscKanzan4.BackColor = System.Drawing.Color.Transparent
        Me.uscKanzan4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscKanzan4.Location = New System.Drawing.Point(94, 104)
        Me.uscKanzan4.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKanzan4.Name = "uscKanzan4"
        Me.uscKanzan4.Prp_DecimalPlaces = 3
        Me.uscKanzan4.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKanzan4.Prp_Increment = 0.0!
        Me.uscKanzan4.Prp_Kanma = True
        Me.uscKanzan4.Prp_LblFontSize = 12.0!
        Me.uscKanzan4.Prp_MaxValue = New Decimal(New Integer() {999999999, 0, 0, 196608})
        Me.uscKanzan4.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscKanzan4.Prp_Text = "0.000"
        Me.uscKanzan4.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscKanzan4.Prp_VisibleLabel = False
        Me.uscKanzan4.Size = New System.Drawing.Size(128, 27)
        Me.uscKanzan4.TabIndex = 10
        '
        'uscKanzan3
        '
        Me.uscKanzan3.BackColor = System.Drawing.Color.Transparent
        Me.uscKanzan3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscKanzan3.Location = New System.Drawing.Point(94, 78)
        Me.uscKanzan3.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKanzan3.Name = "uscKanzan3"
        Me.uscKanzan3.Prp_DecimalPlaces = 3
        Me.uscKanzan3.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKanzan3.Prp_Increment = 0.0!
        Me.uscKanzan3.Prp_Kanma = True
        Me.uscKanzan3.Prp_LblFontSize = 12.0!
        Me.uscKanzan3.Prp_MaxValue = New Decimal(New Integer() {999999999, 0, 0, 196608})
        Me.uscKanzan3.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscKanzan3.Prp_Text = "0.000"
        Me.uscKanzan3.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscKanzan3.Prp_VisibleLabel = False
        Me.uscKanzan3.Size = New System.Drawing.Size(128, 27)
        Me.uscKanzan3.TabIndex = 7
        '
        'uscKanzan2
        '
        Me.uscKanzan2.BackColor = System.Drawing.Color.Transparent
        Me.uscKanzan2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscKanzan2.Location = New System.Drawing.Point(94, 52)
        Me.uscKanzan2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKanzan2.Name = "uscKanzan2"
        Me.uscKanzan2.Prp_DecimalPlaces = 3
        Me.uscKanzan2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKanzan2.Prp_Increment = 0.0!
        Me.uscKanzan2.Prp_Kanma = True
        Me.uscKanzan2.Prp_LblFontSize = 12.0!
        Me.uscKanzan2.Prp_MaxValue = New Decimal(New Integer() {999999999, 0, 0, 196608})
        Me.uscKanzan2.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscKanzan2.Prp_Text = "0.000"
        Me.uscKanzan2.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscKanzan2.Prp_VisibleLabel = False
        Me.uscKanzan2.Size = New System.Drawing.Size(128, 27)
        Me.uscKanzan2.TabIndex = 4
        '
        'uscKanzan1
        '
        Me.uscKanzan1.BackColor = System.Drawing.Color.Transparent
        Me.uscKanzan1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscKanzan1.Location = New System.Drawing.Point(94, 26)
        Me.uscKanzan1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscKanzan1.Name = "uscKanzan1"
        Me.uscKanzan1.Prp_DecimalPlaces = 3
        Me.uscKanzan1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscKanzan1.Prp_Increment = 0.0!
        Me.uscKanzan1.Prp_Kanma = True
        Me.uscKanzan1.Prp_LblFontSize = 12.0!
        Me.uscKanzan1.Prp_MaxValue = New Decimal(New Integer() {999999999, 0, 0, 196608})
        Me.uscKanzan1.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscKanzan1.Prp_Text = "0.000"
        Me.uscKanzan1.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscKanzan1.Prp_VisibleLabel = False
        Me.uscKanzan1.Size = New System.Drawing.Size(128, 27)
        Me.uscKanzan1.TabIndex = 1
        '
        'txtTani4
        '
        Me.txtTani4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTani4.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTani4.Location = New System.Drawing.Point(48, 106)
        Me.txtTani4.Name = "txtTani4"
        Me.txtTani4.Prp_MaxByteLength = 2
        Me.txtTani4.Size = New System.Drawing.Size(44, 23)
        Me.txtTani4.TabIndex = 9
        Me.txtTani4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTani3
        '
        Me.txtTani3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTani3.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTani3.Location = New System.Drawing.Point(48, 80)
        Me.txtTani3.Name = "txtTani3"
        Me.txtTani3.Prp_MaxByteLength = 2
        Me.txtTani3.Size = New System.Drawing.Size(44, 23)
        Me.txtTani3.TabIndex = 6
        Me.txtTani3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTani2
        '
        Me.txtTani2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTani2.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTani2.Location = New System.Drawing.Point(48, 54)
        Me.txtTani2.Name = "txtTani2"
        Me.txtTani2.Prp_MaxByteLength = 2
        Me.txtTani2.Size = New System.Drawing.Size(44, 23)
        Me.txtTani2.TabIndex = 3
        Me.txtTani2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTani1
        '
        Me.txtTani1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTani1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTani1.Location = New System.Drawing.Point(48, 28)
        Me.txtTani1.Name = "txtTani1"
        Me.txtTani1.Prp_MaxByteLength = 2
        Me.txtTani1.Size = New System.Drawing.Size(44, 23)
        Me.txtTani1.TabIndex = 0
        Me.txtTani1.Text = "Kg"
        Me.txtTani1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'UcpCornerLabel18
        '
        Me.UcpCornerLabel18.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel18.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel18.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel18.Location = New System.Drawing.Point(2, 104)
        Me.UcpCornerLabel18.Name = "UcpCornerLabel18"
        Me.UcpCornerLabel18.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.UcpCornerLabel18.Size = New System.Drawing.Size(40, 26)
        Me.UcpCornerLabel18.TabIndex = 31
        Me.UcpCornerLabel18.Text = "４"
        Me.UcpCornerLabel18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UcpCornerLabel17
        '
        Me.UcpCornerLabel17.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel17.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel17.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel17.Location = New System.Drawing.Point(2, 78)
        Me.UcpCornerLabel17.Name = "UcpCornerLabel17"
        Me.UcpCornerLabel17.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.UcpCornerLabel17.Size = New System.Drawing.Size(40, 26)
        Me.UcpCornerLabel17.TabIndex = 30
        Me.UcpCornerLabel17.Text = "３"
        Me.UcpCornerLabel17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UcpCornerLabel16
        '
        Me.UcpCornerLabel16.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel16.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel16.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel16.Location = New System.Drawing.Point(2, 52)
        Me.UcpCornerLabel16.Name = "UcpCornerLabel16"
        Me.UcpCornerLabel16.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.UcpCornerLabel16.Size = New System.Drawing.Size(40, 26)
        Me.UcpCornerLabel16.TabIndex = 29
        Me.UcpCornerLabel16.Text = "２"
        Me.UcpCornerLabel16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UcpCornerLabel15
        '
        Me.UcpCornerLabel15.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel15.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel15.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel15.Location = New System.Drawing.Point(2, 26)
        Me.UcpCornerLabel15.Name = "UcpCornerLabel15"
        Me.UcpCornerLabel15.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.UcpCornerLabel15.Size = New System.Drawing.Size(40, 26)
        Me.UcpCornerLabel15.TabIndex = 28
        Me.UcpCornerLabel15.Text = "１"
        Me.UcpCornerLabel15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UcpCornerLabel14
        '
        Me.UcpCornerLabel14.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel14.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel14.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel14.Location = New System.Drawing.Point(225, 0)
        Me.UcpCornerLabel14.Name = "UcpCornerLabel14"
        Me.UcpCornerLabel14.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.UcpCornerLabel14.Size = New System.Drawing.Size(112, 26)
        Me.UcpCornerLabel14.TabIndex = 27
        Me.UcpCornerLabel14.Text = "単価(円)"
        Me.UcpCornerLabel14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UcpCornerLabel13
        '
        Me.UcpCornerLabel13.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel13.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel13.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel13.Location = New System.Drawing.Point(97, 0)
        Me.UcpCornerLabel13.Name = "UcpCornerLabel13"
        Me.UcpCornerLabel13.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.UcpCornerLabel13.Size = New System.Drawing.Size(121, 26)
        Me.UcpCornerLabel13.TabIndex = 26
        Me.UcpCornerLabel13.Text = "換算(g)"
        Me.UcpCornerLabel13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UcpCornerLabel12
        '
        Me.UcpCornerLabel12.BackColor = System.Drawing.Color.Transparent
        Me.UcpCornerLabel12.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold)
        Me.UcpCornerLabel12.ForeColor = System.Drawing.Color.White
        Me.UcpCornerLabel12.Location = New System.Drawing.Point(2, 0)
        Me.UcpCornerLabel12.Name = "UcpCornerLabel12"
        Me.UcpCornerLabel12.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.UcpCornerLabel12.Size = New System.Drawing.Size(92, 26)
        Me.UcpCornerLabel12.TabIndex = 25
        Me.UcpCornerLabel12.Text = "単位"
        Me.UcpCornerLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscComUnit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComUnit"
        Me.Size = New System.Drawing.Size(337, 135)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        Me.slcPanel.Panel2.PerformLayout()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcpCornerLabel18 As ComCalLib.lblCornerLabel
    Friend WithEvents UcpCornerLabel17 As ComCalLib.lblCornerLabel
    Friend WithEvents UcpCornerLabel16 As ComCalLib.lblCornerLabel
    Friend WithEvents UcpCornerLabel15 As ComCalLib.lblCornerLabel
    Friend WithEvents UcpCornerLabel14 As ComCalLib.lblCornerLabel
    Friend WithEvents UcpCornerLabel13 As ComCalLib.lblCornerLabel
    Friend WithEvents UcpCornerLabel12 As ComCalLib.lblCornerLabel
    Public WithEvents txtTani1 As ComCalLib.txtLengthTxt
    Public WithEvents uscEn4 As ComCalLib.uscComNum
    Public WithEvents uscEn3 As ComCalLib.uscComNum
    Public WithEvents uscEn2 As ComCalLib.uscComNum
    Public WithEvents uscEn1 As ComCalLib.uscComNum
    Public WithEvents uscKanzan4 As ComCalLib.uscComNum
    Public WithEvents uscKanzan3 As ComCalLib.uscComNum
    Public WithEvents uscKanzan2 As ComCalLib.uscComNum
    Public WithEvents uscKanzan1 As ComCalLib.uscComNum
    Public WithEvents txtTani4 As ComCalLib.txtLengthTxt
    Public WithEvents txtTani3 As ComCalLib.txtLengthTxt
    Public WithEvents txtTani2 As ComCalLib.txtLengthTxt

End Class
