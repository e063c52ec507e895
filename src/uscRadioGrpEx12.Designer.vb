<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscRadioGrpEx12
    Inherits uscComBaseNoTitle12

    'Control は Dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscRadioGrpEx12))
        Me.flpFlpPnl = New ComCalLib.flpFlowLayoutPanel()
        Me.tbnBtn1 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace1 = New ComCalLib.pnlPanel()
        Me.tbnBtn2 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace2 = New ComCalLib.pnlPanel()
        Me.tbnBtn3 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace3 = New ComCalLib.pnlPanel()
        Me.tbnBtn4 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace4 = New ComCalLib.pnlPanel()
        Me.tbnBtn5 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace5 = New ComCalLib.pnlPanel()
        Me.tbnBtn6 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace6 = New ComCalLib.pnlPanel()
        Me.tbnBtn7 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace7 = New ComCalLib.pnlPanel()
        Me.tbnBtn8 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace8 = New ComCalLib.pnlPanel()
        Me.tbnBtn9 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace9 = New ComCalLib.pnlPanel()
        Me.tbnBtn10 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace10 = New ComCalLib.pnlPanel()
        Me.tbnBtn11 = New ComCalLib.tbnToggleBtn()
        Me.pnlSpace11 = New ComCalLib.pnlPanel()
        Me.tbnBtn12 = New ComCalLib.tbnToggleBtn()
        Me.rdoBtn1 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn2 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn3 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn4 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn5 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn6 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn7 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn8 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn9 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn10 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn11 = New ComCalLib.rdoRadioButton()
        Me.rdoBtn12 = New ComCalLib.rdoRadioButton()
        Me.flpFlpPnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'flpFlpPnl
        '
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn1)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace1)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn2)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace2)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn3)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace3)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn4)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace4)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn5)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace5)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn6)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace6)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn7)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace7)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn8)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace8)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn9)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace9)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn10)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace10)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn11)
        Me.flpFlpPnl.Controls.Add(Me.pnlSpace11)
        Me.flpFlpPnl.Controls.Add(Me.tbnBtn12)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn1)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn2)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn3)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn4)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn5)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn6)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn7)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn8)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn9)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn10)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn11)
        Me.flpFlpPnl.Controls.Add(Me.rdoBtn12)
        Me.flpFlpPnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpFlpPnl.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.flpFlpPnl.Location = New System.Drawing.Point(0, 0)
        Me.flpFlpPnl.Name = "flpFlpPnl"
        Me.flpFlpPnl.Size = New System.Drawing.Size(433, 202)
        Me.flpFlpPnl.TabIndex = 1
        '
        'tbnBtn1
        '
        Me.tbnBtn1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tbnBtn1.BackgroundImage = CType(resources.GetObject("tbnBtn1.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn1.Location = New System.Drawing.Point(0, 0)
        Me.tbnBtn1.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn1.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn1.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn1.Name = "tbnBtn1"
        Me.tbnBtn1.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn1.Prp_GrdEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tbnBtn1.Prp_Selected = True
        Me.tbnBtn1.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn1.TabIndex = 11
        Me.tbnBtn1.Text = "Btn1"
        Me.tbnBtn1.UseVisualStyleBackColor = False
        '
        'pnlSpace1
        '
        Me.pnlSpace1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace1.Location = New System.Drawing.Point(100, 0)
        Me.pnlSpace1.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace1.Name = "pnlSpace1"
        Me.pnlSpace1.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace1.TabIndex = 243
        Me.pnlSpace1.Visible = False
        '
        'tbnBtn2
        '
        Me.tbnBtn2.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn2.BackgroundImage = CType(resources.GetObject("tbnBtn2.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn2.Location = New System.Drawing.Point(105, 0)
        Me.tbnBtn2.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn2.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn2.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn2.Name = "tbnBtn2"
        Me.tbnBtn2.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn2.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn2.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn2.TabIndex = 12
        Me.tbnBtn2.TabStop = False
        Me.tbnBtn2.Text = "Btn2"
        Me.tbnBtn2.UseVisualStyleBackColor = False
        '
        'pnlSpace2
        '
        Me.pnlSpace2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace2.Location = New System.Drawing.Point(205, 0)
        Me.pnlSpace2.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace2.Name = "pnlSpace2"
        Me.pnlSpace2.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace2.TabIndex = 241
        Me.pnlSpace2.Visible = False
        '
        'tbnBtn3
        '
        Me.tbnBtn3.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn3.BackgroundImage = CType(resources.GetObject("tbnBtn3.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn3.Location = New System.Drawing.Point(210, 0)
        Me.tbnBtn3.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn3.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn3.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn3.Name = "tbnBtn3"
        Me.tbnBtn3.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn3.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn3.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn3.TabIndex = 13
        Me.tbnBtn3.TabStop = False
        Me.tbnBtn3.Text = "Btn3"
        Me.tbnBtn3.UseVisualStyleBackColor = False
        '
        'pnlSpace3
        '
        Me.pnlSpace3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace3.Location = New System.Drawing.Point(310, 0)
        Me.pnlSpace3.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace3.Name = "pnlSpace3"
        Me.pnlSpace3.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace3.TabIndex = 239
        Me.pnlSpace3.Visible = False
        '
        'tbnBtn4
        '
        Me.tbnBtn4.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn4.BackgroundImage = CType(resources.GetObject("tbnBtn4.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn4.Location = New System.Drawing.Point(315, 0)
        Me.tbnBtn4.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn4.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn4.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn4.Name = "tbnBtn4"
        Me.tbnBtn4.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn4.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn4.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn4.TabIndex = 14
        Me.tbnBtn4.TabStop = False
        Me.tbnBtn4.Text = "Btn4"
        Me.tbnBtn4.UseVisualStyleBackColor = False
        '
        'pnlSpace4
        '
        Me.pnlSpace4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace4.Location = New System.Drawing.Point(415, 0)
        Me.pnlSpace4.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace4.Name = "pnlSpace4"
        Me.pnlSpace4.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace4.TabIndex = 237
        Me.pnlSpace4.Visible = False
        '
        'tbnBtn5
        '
        Me.tbnBtn5.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn5.BackgroundImage = CType(resources.GetObject("tbnBtn5.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn5.Location = New System.Drawing.Point(0, 30)
        Me.tbnBtn5.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn5.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn5.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn5.Name = "tbnBtn5"
        Me.tbnBtn5.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn5.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn5.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn5.TabIndex = 15
        Me.tbnBtn5.TabStop = False
        Me.tbnBtn5.Text = "Btn5"
        Me.tbnBtn5.UseVisualStyleBackColor = False
        '
        'pnlSpace5
        '
        Me.pnlSpace5.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace5.Location = New System.Drawing.Point(100, 30)
        Me.pnlSpace5.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace5.Name = "pnlSpace5"
        Me.pnlSpace5.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace5.TabIndex = 235
        Me.pnlSpace5.Visible = False
        '
        'tbnBtn6
        '
        Me.tbnBtn6.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn6.BackgroundImage = CType(resources.GetObject("tbnBtn6.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn6.Location = New System.Drawing.Point(105, 30)
        Me.tbnBtn6.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn6.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn6.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn6.Name = "tbnBtn6"
        Me.tbnBtn6.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn6.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn6.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn6.TabIndex = 16
        Me.tbnBtn6.TabStop = False
        Me.tbnBtn6.Text = "Btn6"
        Me.tbnBtn6.UseVisualStyleBackColor = False
        '
        'pnlSpace6
        '
        Me.pnlSpace6.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace6.Location = New System.Drawing.Point(205, 30)
        Me.pnlSpace6.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace6.Name = "pnlSpace6"
        Me.pnlSpace6.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace6.TabIndex = 233
        Me.pnlSpace6.Visible = False
        '
        'tbnBtn7
        '
        Me.tbnBtn7.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn7.BackgroundImage = CType(resources.GetObject("tbnBtn7.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn7.Location = New System.Drawing.Point(210, 30)
        Me.tbnBtn7.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn7.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn7.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn7.Name = "tbnBtn7"
        Me.tbnBtn7.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn7.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn7.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn7.TabIndex = 17
        Me.tbnBtn7.TabStop = False
        Me.tbnBtn7.Text = "Btn7"
        Me.tbnBtn7.UseVisualStyleBackColor = False
        '
        'pnlSpace7
        '
        Me.pnlSpace7.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace7.Location = New System.Drawing.Point(310, 30)
        Me.pnlSpace7.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace7.Name = "pnlSpace7"
        Me.pnlSpace7.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace7.TabIndex = 231
        Me.pnlSpace7.Visible = False
        '
        'tbnBtn8
        '
        Me.tbnBtn8.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn8.BackgroundImage = CType(resources.GetObject("tbnBtn8.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn8.Location = New System.Drawing.Point(315, 30)
        Me.tbnBtn8.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn8.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn8.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn8.Name = "tbnBtn8"
        Me.tbnBtn8.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn8.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn8.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn8.TabIndex = 18
        Me.tbnBtn8.TabStop = False
        Me.tbnBtn8.Text = "Btn8"
        Me.tbnBtn8.UseVisualStyleBackColor = False
        '
        'pnlSpace8
        '
        Me.pnlSpace8.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace8.Location = New System.Drawing.Point(415, 30)
        Me.pnlSpace8.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace8.Name = "pnlSpace8"
        Me.pnlSpace8.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace8.TabIndex = 229
        Me.pnlSpace8.Visible = False
        '
        'tbnBtn9
        '
        Me.tbnBtn9.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn9.BackgroundImage = CType(resources.GetObject("tbnBtn9.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn9.Location = New System.Drawing.Point(0, 60)
        Me.tbnBtn9.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn9.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn9.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn9.Name = "tbnBtn9"
        Me.tbnBtn9.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn9.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn9.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn9.TabIndex = 19
        Me.tbnBtn9.TabStop = False
        Me.tbnBtn9.Text = "Btn9"
        Me.tbnBtn9.UseVisualStyleBackColor = False
        '
        'pnlSpace9
        '
        Me.pnlSpace9.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace9.Location = New System.Drawing.Point(100, 60)
        Me.pnlSpace9.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace9.Name = "pnlSpace9"
        Me.pnlSpace9.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace9.TabIndex = 227
        Me.pnlSpace9.Visible = False
        '
        'tbnBtn10
        '
        Me.tbnBtn10.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn10.BackgroundImage = CType(resources.GetObject("tbnBtn10.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn10.Location = New System.Drawing.Point(105, 60)
        Me.tbnBtn10.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn10.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn10.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn10.Name = "tbnBtn10"
        Me.tbnBtn10.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn10.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn10.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn10.TabIndex = 20
        Me.tbnBtn10.TabStop = False
        Me.tbnBtn10.Text = "Btn10"
        Me.tbnBtn10.UseVisualStyleBackColor = False
        '
        'pnlSpace10
        '
        Me.pnlSpace10.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace10.Location = New System.Drawing.Point(205, 60)
        Me.pnlSpace10.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace10.Name = "pnlSpace10"
        Me.pnlSpace10.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace10.TabIndex = 225
        Me.pnlSpace10.Visible = False
        '
        'tbnBtn11
        '
        Me.tbnBtn11.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn11.BackgroundImage = CType(resources.GetObject("tbnBtn11.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn11.Location = New System.Drawing.Point(210, 60)
        Me.tbnBtn11.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn11.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn11.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn11.Name = "tbnBtn11"
        Me.tbnBtn11.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn11.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn11.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn11.TabIndex = 21
        Me.tbnBtn11.TabStop = False
        Me.tbnBtn11.Text = "Btn11"
        Me.tbnBtn11.UseVisualStyleBackColor = False
        '
        'pnlSpace11
        '
        Me.pnlSpace11.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlSpace11.Location = New System.Drawing.Point(310, 60)
        Me.pnlSpace11.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSpace11.Name = "pnlSpace11"
        Me.pnlSpace11.Size = New System.Drawing.Size(5, 30)
        Me.pnlSpace11.TabIndex = 223
        Me.pnlSpace11.Visible = False
        '
        'tbnBtn12
        '
        Me.tbnBtn12.BackColor = System.Drawing.Color.Linen
        Me.tbnBtn12.BackgroundImage = CType(resources.GetObject("tbnBtn12.BackgroundImage"), System.Drawing.Image)
        Me.tbnBtn12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbnBtn12.Location = New System.Drawing.Point(315, 60)
        Me.tbnBtn12.Margin = New System.Windows.Forms.Padding(0)
        Me.tbnBtn12.MaximumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn12.MinimumSize = New System.Drawing.Size(100, 30)
        Me.tbnBtn12.Name = "tbnBtn12"
        Me.tbnBtn12.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.tbnBtn12.Prp_GrdEndColor = System.Drawing.Color.White
        Me.tbnBtn12.Size = New System.Drawing.Size(100, 30)
        Me.tbnBtn12.TabIndex = 22
        Me.tbnBtn12.TabStop = False
        Me.tbnBtn12.Text = "Btn12"
        Me.tbnBtn12.UseVisualStyleBackColor = False
        '
        'rdoBtn1
        '
        Me.rdoBtn1.Checked = True
        Me.rdoBtn1.Location = New System.Drawing.Point(3, 93)
        Me.rdoBtn1.Name = "rdoBtn1"
        Me.rdoBtn1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn1.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn1.TabIndex = 111
        Me.rdoBtn1.TabStop = True
        Me.rdoBtn1.Text = "Radio1"
        '
        'rdoBtn2
        '
        Me.rdoBtn2.Location = New System.Drawing.Point(109, 93)
        Me.rdoBtn2.Name = "rdoBtn2"
        Me.rdoBtn2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn2.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn2.TabIndex = 112
        Me.rdoBtn2.Text = "Radio2"
        '
        'rdoBtn3
        '
        Me.rdoBtn3.Location = New System.Drawing.Point(215, 93)
        Me.rdoBtn3.Name = "rdoBtn3"
        Me.rdoBtn3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn3.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn3.TabIndex = 113
        Me.rdoBtn3.Text = "Radio3"
        '
        'rdoBtn4
        '
        Me.rdoBtn4.Location = New System.Drawing.Point(321, 93)
        Me.rdoBtn4.Name = "rdoBtn4"
        Me.rdoBtn4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn4.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn4.TabIndex = 114
        Me.rdoBtn4.Text = "Radio4"
        '
        'rdoBtn5
        '
        Me.rdoBtn5.Location = New System.Drawing.Point(3, 129)
        Me.rdoBtn5.Name = "rdoBtn5"
        Me.rdoBtn5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn5.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn5.TabIndex = 115
        Me.rdoBtn5.Text = "Radio5"
        '
        'rdoBtn6
        '
        Me.rdoBtn6.Location = New System.Drawing.Point(109, 129)
        Me.rdoBtn6.Name = "rdoBtn6"
        Me.rdoBtn6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn6.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn6.TabIndex = 116
        Me.rdoBtn6.Text = "Radio6"
        '
        'rdoBtn7
        '
        Me.rdoBtn7.Location = New System.Drawing.Point(215, 129)
        Me.rdoBtn7.Name = "rdoBtn7"
        Me.rdoBtn7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn7.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn7.TabIndex = 117
        Me.rdoBtn7.Text = "Radio7"
        '
        'rdoBtn8
        '
        Me.rdoBtn8.Checked = False
        Me.rdoBtn8.Location = New System.Drawing.Point(321, 129)
        Me.rdoBtn8.Name = "rdoBtn8"
        Me.rdoBtn8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn8.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn8.TabIndex = 118
        Me.rdoBtn8.TabStop = True
        Me.rdoBtn8.Text = "Radio8"
        '
        'rdoBtn9
        '
        Me.rdoBtn9.Location = New System.Drawing.Point(3, 165)
        Me.rdoBtn9.Name = "rdoBtn9"
        Me.rdoBtn9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn9.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn9.TabIndex = 119
        Me.rdoBtn9.Text = "Radio9"
        '
        'rdoBtn10
        '
        Me.rdoBtn10.Location = New System.Drawing.Point(109, 165)
        Me.rdoBtn10.Name = "rdoBtn10"
        Me.rdoBtn10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn10.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn10.TabIndex = 120
        Me.rdoBtn10.Text = "Radio10"
        '
        'rdoBtn11
        '
        Me.rdoBtn11.Location = New System.Drawing.Point(215, 165)
        Me.rdoBtn11.Name = "rdoBtn11"
        Me.rdoBtn11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn11.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn11.TabIndex = 121
        Me.rdoBtn11.Text = "Radio11"
        '
        'rdoBtn12
        '
        Me.rdoBtn12.Location = New System.Drawing.Point(321, 165)
        Me.rdoBtn12.Name = "rdoBtn12"
        Me.rdoBtn12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoBtn12.Size = New System.Drawing.Size(100, 30)
        Me.rdoBtn12.TabIndex = 122
        Me.rdoBtn12.Text = "Radio12"
        '
        'uscRadioGrpEx12
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.flpFlpPnl)
        Me.Name = "uscRadioGrpEx12"
        Me.Size = New System.Drawing.Size(433, 202)
        Me.flpFlpPnl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flpFlpPnl As flpFlowLayoutPanel
    Friend WithEvents tbnBtn1 As tbnToggleBtn
    Friend WithEvents pnlSpace1 As pnlPanel
    Friend WithEvents tbnBtn2 As tbnToggleBtn
    Friend WithEvents pnlSpace2 As pnlPanel
    Friend WithEvents tbnBtn3 As tbnToggleBtn
    Friend WithEvents pnlSpace3 As pnlPanel
    Friend WithEvents tbnBtn4 As tbnToggleBtn
    Friend WithEvents pnlSpace4 As pnlPanel
    Friend WithEvents tbnBtn5 As tbnToggleBtn
    Friend WithEvents pnlSpace5 As pnlPanel
    Friend WithEvents tbnBtn6 As tbnToggleBtn
    Friend WithEvents pnlSpace6 As pnlPanel
    Friend WithEvents tbnBtn7 As tbnToggleBtn
    Friend WithEvents pnlSpace7 As pnlPanel
    Friend WithEvents tbnBtn8 As tbnToggleBtn
    Friend WithEvents pnlSpace8 As pnlPanel
    Friend WithEvents tbnBtn9 As tbnToggleBtn
    Friend WithEvents pnlSpace9 As pnlPanel
    Friend WithEvents tbnBtn10 As tbnToggleBtn
    Friend WithEvents pnlSpace10 As pnlPanel
    Friend WithEvents tbnBtn11 As tbnToggleBtn
    Friend WithEvents pnlSpace11 As pnlPanel
    Friend WithEvents tbnBtn12 As tbnToggleBtn
    Friend WithEvents rdoBtn1 As rdoRadioButton
    Friend WithEvents rdoBtn2 As rdoRadioButton
    Friend WithEvents rdoBtn3 As rdoRadioButton
    Friend WithEvents rdoBtn4 As rdoRadioButton
    Friend WithEvents rdoBtn5 As rdoRadioButton
    Friend WithEvents rdoBtn6 As rdoRadioButton
    Friend WithEvents rdoBtn7 As rdoRadioButton
    Friend WithEvents rdoBtn8 As rdoRadioButton
    Friend WithEvents rdoBtn9 As rdoRadioButton
    Friend WithEvents rdoBtn10 As rdoRadioButton
    Friend WithEvents rdoBtn11 As rdoRadioButton
    Friend WithEvents rdoBtn12 As rdoRadioButton
End Class
