<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscShnKsiGraph
    Inherits ComCalLib.uscBaseOrgPnl

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.uscGraph_1 = New ComCalLib.uscGraphImgBar()
        Me.uscGraph_2 = New ComCalLib.uscGraphImgBar()
        Me.lblPercent_1 = New ComCalLib.lblLabel()
        Me.lblPercent_2 = New ComCalLib.lblLabel()
        Me.lblSesshu1_1 = New ComCalLib.lblLabel()
        Me.lblBase1_1 = New ComCalLib.lblLabel()
        Me.lblBase2_1 = New ComCalLib.lblLabel()
        Me.lblSesshu2_1 = New ComCalLib.lblLabel()
        Me.lblBase1_2 = New ComCalLib.lblLabel()
        Me.lblSesshu1_2 = New ComCalLib.lblLabel()
        Me.lblBase1_3 = New ComCalLib.lblLabel()
        Me.lblSesshu1_3 = New ComCalLib.lblLabel()
        Me.lblBase1_4 = New ComCalLib.lblLabel()
        Me.lblSesshu1_4 = New ComCalLib.lblLabel()
        Me.lblBase1_5 = New ComCalLib.lblLabel()
        Me.lblSesshu1_5 = New ComCalLib.lblLabel()
        Me.lblBase1_6 = New ComCalLib.lblLabel()
        Me.lblSesshu1_6 = New ComCalLib.lblLabel()
        Me.lblBase1_7 = New ComCalLib.lblLabel()
        Me.lblSesshu1_7 = New ComCalLib.lblLabel()
        Me.lblBase1_9 = New ComCalLib.lblLabel()
        Me.lblSesshu1_9 = New ComCalLib.lblLabel()
        Me.lblBase1_10 = New ComCalLib.lblLabel()
        Me.lblSesshu1_10 = New ComCalLib.lblLabel()
        Me.lblBase1_8 = New ComCalLib.lblLabel()
        Me.lblSesshu1_8 = New ComCalLib.lblLabel()
        Me.lblBase1_11 = New ComCalLib.lblLabel()
        Me.lblSesshu1_11 = New ComCalLib.lblLabel()
        Me.lblBase1_12 = New ComCalLib.lblLabel()
        Me.lblSesshu1_12 = New ComCalLib.lblLabel()
        Me.lblBase1_13 = New ComCalLib.lblLabel()
        Me.lblSesshu1_13 = New ComCalLib.lblLabel()
        Me.lblBase1_14 = New ComCalLib.lblLabel()
        Me.lblSesshu1_14 = New ComCalLib.lblLabel()
        Me.lblBase2_14 = New ComCalLib.lblLabel()
        Me.lblSesshu2_14 = New ComCalLib.lblLabel()
        Me.lblBase2_13 = New ComCalLib.lblLabel()
        Me.lblSesshu2_13 = New ComCalLib.lblLabel()
        Me.lblBase2_12 = New ComCalLib.lblLabel()
        Me.lblSesshu2_12 = New ComCalLib.lblLabel()
        Me.lblBase2_11 = New ComCalLib.lblLabel()
        Me.lblSesshu2_11 = New ComCalLib.lblLabel()
        Me.lblBase2_8 = New ComCalLib.lblLabel()
        Me.lblSesshu2_8 = New ComCalLib.lblLabel()
        Me.lblBase2_10 = New ComCalLib.lblLabel()
        Me.lblSesshu2_10 = New ComCalLib.lblLabel()
        Me.lblBase2_9 = New ComCalLib.lblLabel()
        Me.lblSesshu2_9 = New ComCalLib.lblLabel()
        Me.lblBase2_7 = New ComCalLib.lblLabel()
        Me.lblSesshu2_7 = New ComCalLib.lblLabel()
        Me.lblBase2_6 = New ComCalLib.lblLabel()
        Me.lblSesshu2_6 = New ComCalLib.lblLabel()
        Me.lblBase2_5 = New ComCalLib.lblLabel()
        Me.lblSesshu2_5 = New ComCalLib.lblLabel()
        Me.lblBase2_4 = New ComCalLib.lblLabel()
        Me.lblSesshu2_4 = New ComCalLib.lblLabel()
        Me.lblBase2_3 = New ComCalLib.lblLabel()
        Me.lblSesshu2_3 = New ComCalLib.lblLabel()
        Me.lblBase2_2 = New ComCalLib.lblLabel()
        Me.lblSesshu2_2 = New ComCalLib.lblLabel()
        Me.lblBase1_16 = New ComCalLib.lblLabel()
        Me.lblSesshu1_16 = New ComCalLib.lblLabel()
        Me.lblBase1_15 = New ComCalLib.lblLabel()
        Me.lblSesshu1_15 = New ComCalLib.lblLabel()
        Me.lblBase2_16 = New ComCalLib.lblLabel()
        Me.lblSesshu2_16 = New ComCalLib.lblLabel()
        Me.lblBase2_15 = New ComCalLib.lblLabel()
        Me.lblSesshu2_15 = New ComCalLib.lblLabel()
        Me.pnlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.BackColor = System.Drawing.Color.White
        Me.pnlPanel.Controls.Add(Me.lblBase2_16)
        Me.pnlPanel.Controls.Add(Me.lblBase2_15)
        Me.pnlPanel.Controls.Add(Me.lblBase2_14)
        Me.pnlPanel.Controls.Add(Me.lblBase2_13)
        Me.pnlPanel.Controls.Add(Me.lblBase2_12)
        Me.pnlPanel.Controls.Add(Me.lblBase2_11)
        Me.pnlPanel.Controls.Add(Me.lblBase2_10)
        Me.pnlPanel.Controls.Add(Me.lblBase2_9)
        Me.pnlPanel.Controls.Add(Me.lblBase1_16)
        Me.pnlPanel.Controls.Add(Me.lblBase1_15)
        Me.pnlPanel.Controls.Add(Me.lblBase1_14)
        Me.pnlPanel.Controls.Add(Me.lblBase1_13)
        Me.pnlPanel.Controls.Add(Me.lblBase1_12)
        Me.pnlPanel.Controls.Add(Me.lblBase1_11)
        Me.pnlPanel.Controls.Add(Me.lblBase1_10)
        Me.pnlPanel.Controls.Add(Me.lblBase1_9)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_16)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_15)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_16)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_15)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_14)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_13)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_12)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_11)
        Me.pnlPanel.Controls.Add(Me.lblBase2_8)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_8)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_10)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_9)
        Me.pnlPanel.Controls.Add(Me.lblBase2_7)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_7)
        Me.pnlPanel.Controls.Add(Me.lblBase2_6)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_6)
        Me.pnlPanel.Controls.Add(Me.lblBase2_5)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_5)
        Me.pnlPanel.Controls.Add(Me.lblBase2_4)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_4)
        Me.pnlPanel.Controls.Add(Me.lblBase2_3)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_3)
        Me.pnlPanel.Controls.Add(Me.lblBase2_2)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_2)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_14)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_13)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_12)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_11)
        Me.pnlPanel.Controls.Add(Me.lblBase1_8)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_8)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_10)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_9)
        Me.pnlPanel.Controls.Add(Me.lblBase1_7)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_7)
        Me.pnlPanel.Controls.Add(Me.lblBase1_6)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_6)
        Me.pnlPanel.Controls.Add(Me.lblBase1_5)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_5)
        Me.pnlPanel.Controls.Add(Me.lblBase1_4)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_4)
        Me.pnlPanel.Controls.Add(Me.lblBase1_3)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_3)
        Me.pnlPanel.Controls.Add(Me.lblBase1_2)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_2)
        Me.pnlPanel.Controls.Add(Me.lblBase2_1)
        Me.pnlPanel.Controls.Add(Me.lblSesshu2_1)
        Me.pnlPanel.Controls.Add(Me.lblBase1_1)
        Me.pnlPanel.Controls.Add(Me.lblSesshu1_1)
        Me.pnlPanel.Controls.Add(Me.uscGraph_2)
        Me.pnlPanel.Controls.Add(Me.uscGraph_1)
        Me.pnlPanel.Controls.Add(Me.lblPercent_1)
        Me.pnlPanel.Controls.Add(Me.lblPercent_2)
        Me.pnlPanel.Size = New System.Drawing.Size(835, 602)
        '
        'uscGraph_1
        '
        Me.uscGraph_1.BackColor = System.Drawing.Color.Transparent
        Me.uscGraph_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscGraph_1.Location = New System.Drawing.Point(27, 30)
        Me.uscGraph_1.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGraph_1.Name = "uscGraph_1"
        Me.uscGraph_1.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscGraph_1.Size = New System.Drawing.Size(800, 267)
        Me.uscGraph_1.TabIndex = 0
        '
        'uscGraph_2
        '
        Me.uscGraph_2.BackColor = System.Drawing.Color.Transparent
        Me.uscGraph_2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscGraph_2.Location = New System.Drawing.Point(27, 330)
        Me.uscGraph_2.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGraph_2.Name = "uscGraph_2"
        Me.uscGraph_2.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscGraph_2.Size = New System.Drawing.Size(800, 267)
        Me.uscGraph_2.TabIndex = 1
        '
        'lblPercent_1
        '
        Me.lblPercent_1.BackColor = System.Drawing.Color.Transparent
        Me.lblPercent_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPercent_1.Location = New System.Drawing.Point(0, 32)
        Me.lblPercent_1.Name = "lblPercent_1"
        Me.lblPercent_1.Size = New System.Drawing.Size(30, 15)
        Me.lblPercent_1.TabIndex = 2
        Me.lblPercent_1.Text = "(％)"
        Me.lblPercent_1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPercent_2
        '
        Me.lblPercent_2.BackColor = System.Drawing.Color.Transparent
        Me.lblPercent_2.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPercent_2.Location = New System.Drawing.Point(0, 332)
        Me.lblPercent_2.Name = "lblPercent_2"
        Me.lblPercent_2.Size = New System.Drawing.Size(30, 15)
        Me.lblPercent_2.TabIndex = 3
        Me.lblPercent_2.Text = "(％)"
        Me.lblPercent_2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSesshu1_1
        '
        Me.lblSesshu1_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_1.Location = New System.Drawing.Point(65, 5)
        Me.lblSesshu1_1.Name = "lblSesshu1_1"
        Me.lblSesshu1_1.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_1.TabIndex = 4
        Me.lblSesshu1_1.Text = "99.99"
        Me.lblSesshu1_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_1
        '
        Me.lblBase1_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_1.Location = New System.Drawing.Point(65, 18)
        Me.lblBase1_1.Name = "lblBase1_1"
        Me.lblBase1_1.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_1.TabIndex = 5
        Me.lblBase1_1.Text = "(99.99)"
        Me.lblBase1_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_1
        '
        Me.lblBase2_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_1.Location = New System.Drawing.Point(65, 314)
        Me.lblBase2_1.Name = "lblBase2_1"
        Me.lblBase2_1.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_1.TabIndex = 7
        Me.lblBase2_1.Text = "(99.99)"
        Me.lblBase2_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_1
        '
        Me.lblSesshu2_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_1.Location = New System.Drawing.Point(65, 301)
        Me.lblSesshu2_1.Name = "lblSesshu2_1"
        Me.lblSesshu2_1.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_1.TabIndex = 6
        Me.lblSesshu2_1.Text = "99.99"
        Me.lblSesshu2_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_2
        '
        Me.lblBase1_2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_2.Location = New System.Drawing.Point(118, 18)
        Me.lblBase1_2.Name = "lblBase1_2"
        Me.lblBase1_2.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_2.TabIndex = 9
        Me.lblBase1_2.Text = "(99.99)"
        Me.lblBase1_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_2
        '
        Me.lblSesshu1_2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_2.Location = New System.Drawing.Point(118, 5)
        Me.lblSesshu1_2.Name = "lblSesshu1_2"
        Me.lblSesshu1_2.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_2.TabIndex = 8
        Me.lblSesshu1_2.Text = "99.99"
        Me.lblSesshu1_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_3
        '
        Me.lblBase1_3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_3.Location = New System.Drawing.Point(167, 18)
        Me.lblBase1_3.Name = "lblBase1_3"
        Me.lblBase1_3.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_3.TabIndex = 11
        Me.lblBase1_3.Text = "(99.99)"
        Me.lblBase1_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_3
        '
        Me.lblSesshu1_3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_3.Location = New System.Drawing.Point(167, 5)
        Me.lblSesshu1_3.Name = "lblSesshu1_3"
        Me.lblSesshu1_3.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_3.TabIndex = 10
        Me.lblSesshu1_3.Text = "99.99"
        Me.lblSesshu1_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_4
        '
        Me.lblBase1_4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_4.Location = New System.Drawing.Point(217, 18)
        Me.lblBase1_4.Name = "lblBase1_4"
        Me.lblBase1_4.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_4.TabIndex = 13
        Me.lblBase1_4.Text = "(99.99)"
        Me.lblBase1_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_4
        '
        Me.lblSesshu1_4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_4.Location = New System.Drawing.Point(217, 5)
        Me.lblSesshu1_4.Name = "lblSesshu1_4"
        Me.lblSesshu1_4.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_4.TabIndex = 12
        Me.lblSesshu1_4.Text = "99.99"
        Me.lblSesshu1_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_5
        '
        Me.lblBase1_5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_5.Location = New System.Drawing.Point(265, 18)
        Me.lblBase1_5.Name = "lblBase1_5"
        Me.lblBase1_5.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_5.TabIndex = 15
        Me.lblBase1_5.Text = "(99.99)"
        Me.lblBase1_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_5
        '
        Me.lblSesshu1_5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_5.Location = New System.Drawing.Point(265, 5)
        Me.lblSesshu1_5.Name = "lblSesshu1_5"
        Me.lblSesshu1_5.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_5.TabIndex = 14
        Me.lblSesshu1_5.Text = "99.99"
        Me.lblSesshu1_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_6
        '
        Me.lblBase1_6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_6.Location = New System.Drawing.Point(312, 19)
        Me.lblBase1_6.Name = "lblBase1_6"
        Me.lblBase1_6.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_6.TabIndex = 17
        Me.lblBase1_6.Text = "(99.99)"
        Me.lblBase1_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_6
        '
        Me.lblSesshu1_6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_6.Location = New System.Drawing.Point(312, 6)
        Me.lblSesshu1_6.Name = "lblSesshu1_6"
        Me.lblSesshu1_6.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_6.TabIndex = 16
        Me.lblSesshu1_6.Text = "99.99"
        Me.lblSesshu1_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_7
        '
        Me.lblBase1_7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_7.Location = New System.Drawing.Point(361, 18)
        Me.lblBase1_7.Name = "lblBase1_7"
        Me.lblBase1_7.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_7.TabIndex = 19
        Me.lblBase1_7.Text = "(99.99)"
        Me.lblBase1_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_7
        '
        Me.lblSesshu1_7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_7.Location = New System.Drawing.Point(361, 5)
        Me.lblSesshu1_7.Name = "lblSesshu1_7"
        Me.lblSesshu1_7.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_7.TabIndex = 18
        Me.lblSesshu1_7.Text = "99.99"
        Me.lblSesshu1_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_9
        '
        Me.lblBase1_9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_9.Location = New System.Drawing.Point(460, 18)
        Me.lblBase1_9.Name = "lblBase1_9"
        Me.lblBase1_9.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_9.TabIndex = 21
        Me.lblBase1_9.Text = "(99.99)"
        Me.lblBase1_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_9
        '
        Me.lblSesshu1_9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_9.Location = New System.Drawing.Point(460, 5)
        Me.lblSesshu1_9.Name = "lblSesshu1_9"
        Me.lblSesshu1_9.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_9.TabIndex = 20
        Me.lblSesshu1_9.Text = "99.99"
        Me.lblSesshu1_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_10
        '
        Me.lblBase1_10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_10.Location = New System.Drawing.Point(509, 18)
        Me.lblBase1_10.Name = "lblBase1_10"
        Me.lblBase1_10.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_10.TabIndex = 23
        Me.lblBase1_10.Text = "(99.99)"
        Me.lblBase1_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_10
        '
        Me.lblSesshu1_10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_10.Location = New System.Drawing.Point(509, 5)
        Me.lblSesshu1_10.Name = "lblSesshu1_10"
        Me.lblSesshu1_10.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_10.TabIndex = 22
        Me.lblSesshu1_10.Text = "99.99"
        Me.lblSesshu1_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_8
        '
        Me.lblBase1_8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_8.Location = New System.Drawing.Point(410, 19)
        Me.lblBase1_8.Name = "lblBase1_8"
        Me.lblBase1_8.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_8.TabIndex = 25
        Me.lblBase1_8.Text = "(99.99)"
        Me.lblBase1_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_8
        '
        Me.lblSesshu1_8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_8.Location = New System.Drawing.Point(410, 6)
        Me.lblSesshu1_8.Name = "lblSesshu1_8"
        Me.lblSesshu1_8.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_8.TabIndex = 24
        Me.lblSesshu1_8.Text = "99.99"
        Me.lblSesshu1_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_11
        '
        Me.lblBase1_11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_11.Location = New System.Drawing.Point(558, 16)
        Me.lblBase1_11.Name = "lblBase1_11"
        Me.lblBase1_11.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_11.TabIndex = 27
        Me.lblBase1_11.Text = "(99.99)"
        Me.lblBase1_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_11
        '
        Me.lblSesshu1_11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_11.Location = New System.Drawing.Point(558, 3)
        Me.lblSesshu1_11.Name = "lblSesshu1_11"
        Me.lblSesshu1_11.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_11.TabIndex = 26
        Me.lblSesshu1_11.Text = "99.99"
        Me.lblSesshu1_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_12
        '
        Me.lblBase1_12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_12.Location = New System.Drawing.Point(608, 16)
        Me.lblBase1_12.Name = "lblBase1_12"
        Me.lblBase1_12.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_12.TabIndex = 29
        Me.lblBase1_12.Text = "(99.99)"
        Me.lblBase1_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_12
        '
        Me.lblSesshu1_12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_12.Location = New System.Drawing.Point(608, 3)
        Me.lblSesshu1_12.Name = "lblSesshu1_12"
        Me.lblSesshu1_12.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_12.TabIndex = 28
        Me.lblSesshu1_12.Text = "99.99"
        Me.lblSesshu1_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_13
        '
        Me.lblBase1_13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_13.Location = New System.Drawing.Point(657, 16)
        Me.lblBase1_13.Name = "lblBase1_13"
        Me.lblBase1_13.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_13.TabIndex = 31
        Me.lblBase1_13.Text = "(99.99)"
        Me.lblBase1_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_13
        '
        Me.lblSesshu1_13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_13.Location = New System.Drawing.Point(657, 3)
        Me.lblSesshu1_13.Name = "lblSesshu1_13"
        Me.lblSesshu1_13.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_13.TabIndex = 30
        Me.lblSesshu1_13.Text = "99.99"
        Me.lblSesshu1_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_14
        '
        Me.lblBase1_14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_14.Location = New System.Drawing.Point(706, 18)
        Me.lblBase1_14.Name = "lblBase1_14"
        Me.lblBase1_14.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_14.TabIndex = 33
        Me.lblBase1_14.Text = "(99.99)"
        Me.lblBase1_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_14
        '
        Me.lblSesshu1_14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_14.Location = New System.Drawing.Point(706, 5)
        Me.lblSesshu1_14.Name = "lblSesshu1_14"
        Me.lblSesshu1_14.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_14.TabIndex = 32
        Me.lblSesshu1_14.Text = "99.99"
        Me.lblSesshu1_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_14
        '
        Me.lblBase2_14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_14.Location = New System.Drawing.Point(706, 314)
        Me.lblBase2_14.Name = "lblBase2_14"
        Me.lblBase2_14.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_14.TabIndex = 59
        Me.lblBase2_14.Text = "(99.99)"
        Me.lblBase2_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_14
        '
        Me.lblSesshu2_14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_14.Location = New System.Drawing.Point(706, 301)
        Me.lblSesshu2_14.Name = "lblSesshu2_14"
        Me.lblSesshu2_14.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_14.TabIndex = 58
        Me.lblSesshu2_14.Text = "99.99"
        Me.lblSesshu2_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_13
        '
        Me.lblBase2_13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_13.Location = New System.Drawing.Point(657, 315)
        Me.lblBase2_13.Name = "lblBase2_13"
        Me.lblBase2_13.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_13.TabIndex = 57
        Me.lblBase2_13.Text = "(99.99)"
        Me.lblBase2_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_13
        '
        Me.lblSesshu2_13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_13.Location = New System.Drawing.Point(657, 301)
        Me.lblSesshu2_13.Name = "lblSesshu2_13"
        Me.lblSesshu2_13.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_13.TabIndex = 56
        Me.lblSesshu2_13.Text = "99.99"
        Me.lblSesshu2_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_12
        '
        Me.lblBase2_12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_12.Location = New System.Drawing.Point(608, 315)
        Me.lblBase2_12.Name = "lblBase2_12"
        Me.lblBase2_12.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_12.TabIndex = 55
        Me.lblBase2_12.Text = "(99.99)"
        Me.lblBase2_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_12
        '
        Me.lblSesshu2_12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_12.Location = New System.Drawing.Point(608, 301)
        Me.lblSesshu2_12.Name = "lblSesshu2_12"
        Me.lblSesshu2_12.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_12.TabIndex = 54
        Me.lblSesshu2_12.Text = "99.99"
        Me.lblSesshu2_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_11
        '
        Me.lblBase2_11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_11.Location = New System.Drawing.Point(558, 314)
        Me.lblBase2_11.Name = "lblBase2_11"
        Me.lblBase2_11.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_11.TabIndex = 53
        Me.lblBase2_11.Text = "(99.99)"
        Me.lblBase2_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_11
        '
        Me.lblSesshu2_11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_11.Location = New System.Drawing.Point(558, 301)
        Me.lblSesshu2_11.Name = "lblSesshu2_11"
        Me.lblSesshu2_11.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_11.TabIndex = 52
        Me.lblSesshu2_11.Text = "99.99"
        Me.lblSesshu2_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_8
        '
        Me.lblBase2_8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_8.Location = New System.Drawing.Point(410, 314)
        Me.lblBase2_8.Name = "lblBase2_8"
        Me.lblBase2_8.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_8.TabIndex = 51
        Me.lblBase2_8.Text = "(99.99)"
        Me.lblBase2_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_8
        '
        Me.lblSesshu2_8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_8.Location = New System.Drawing.Point(410, 301)
        Me.lblSesshu2_8.Name = "lblSesshu2_8"
        Me.lblSesshu2_8.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_8.TabIndex = 50
        Me.lblSesshu2_8.Text = "99.99"
        Me.lblSesshu2_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_10
        '
        Me.lblBase2_10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_10.Location = New System.Drawing.Point(509, 314)
        Me.lblBase2_10.Name = "lblBase2_10"
        Me.lblBase2_10.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_10.TabIndex = 49
        Me.lblBase2_10.Text = "(99.99)"
        Me.lblBase2_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_10
        '
        Me.lblSesshu2_10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_10.Location = New System.Drawing.Point(509, 300)
        Me.lblSesshu2_10.Name = "lblSesshu2_10"
        Me.lblSesshu2_10.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_10.TabIndex = 48
        Me.lblSesshu2_10.Text = "99.99"
        Me.lblSesshu2_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_9
        '
        Me.lblBase2_9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_9.Location = New System.Drawing.Point(460, 314)
        Me.lblBase2_9.Name = "lblBase2_9"
        Me.lblBase2_9.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_9.TabIndex = 47
        Me.lblBase2_9.Text = "(99.99)"
        Me.lblBase2_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_9
        '
        Me.lblSesshu2_9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_9.Location = New System.Drawing.Point(460, 300)
        Me.lblSesshu2_9.Name = "lblSesshu2_9"
        Me.lblSesshu2_9.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_9.TabIndex = 46
        Me.lblSesshu2_9.Text = "99.99"
        Me.lblSesshu2_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_7
        '
        Me.lblBase2_7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_7.Location = New System.Drawing.Point(361, 314)
        Me.lblBase2_7.Name = "lblBase2_7"
        Me.lblBase2_7.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_7.TabIndex = 45
        Me.lblBase2_7.Text = "(99.99)"
        Me.lblBase2_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_7
        '
        Me.lblSesshu2_7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_7.Location = New System.Drawing.Point(361, 300)
        Me.lblSesshu2_7.Name = "lblSesshu2_7"
        Me.lblSesshu2_7.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_7.TabIndex = 44
        Me.lblSesshu2_7.Text = "99.99"
        Me.lblSesshu2_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_6
        '
        Me.lblBase2_6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_6.Location = New System.Drawing.Point(312, 314)
        Me.lblBase2_6.Name = "lblBase2_6"
        Me.lblBase2_6.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_6.TabIndex = 43
        Me.lblBase2_6.Text = "(99.99)"
        Me.lblBase2_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_6
        '
        Me.lblSesshu2_6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_6.Location = New System.Drawing.Point(312, 301)
        Me.lblSesshu2_6.Name = "lblSesshu2_6"
        Me.lblSesshu2_6.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_6.TabIndex = 42
        Me.lblSesshu2_6.Text = "99.99"
        Me.lblSesshu2_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_5
        '
        Me.lblBase2_5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_5.Location = New System.Drawing.Point(265, 314)
        Me.lblBase2_5.Name = "lblBase2_5"
        Me.lblBase2_5.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_5.TabIndex = 41
        Me.lblBase2_5.Text = "(99.99)"
        Me.lblBase2_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_5
        '
        Me.lblSesshu2_5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_5.Location = New System.Drawing.Point(265, 301)
        Me.lblSesshu2_5.Name = "lblSesshu2_5"
        Me.lblSesshu2_5.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_5.TabIndex = 40
        Me.lblSesshu2_5.Text = "99.99"
        Me.lblSesshu2_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_4
        '
        Me.lblBase2_4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_4.Location = New System.Drawing.Point(217, 314)
        Me.lblBase2_4.Name = "lblBase2_4"
        Me.lblBase2_4.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_4.TabIndex = 39
        Me.lblBase2_4.Text = "(99.99)"
        Me.lblBase2_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_4
        '
        Me.lblSesshu2_4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_4.Location = New System.Drawing.Point(217, 301)
        Me.lblSesshu2_4.Name = "lblSesshu2_4"
        Me.lblSesshu2_4.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_4.TabIndex = 38
        Me.lblSesshu2_4.Text = "99.99"
        Me.lblSesshu2_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_3
        '
        Me.lblBase2_3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_3.Location = New System.Drawing.Point(167, 314)
        Me.lblBase2_3.Name = "lblBase2_3"
        Me.lblBase2_3.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_3.TabIndex = 37
        Me.lblBase2_3.Text = "(99.99)"
        Me.lblBase2_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_3
        '
        Me.lblSesshu2_3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_3.Location = New System.Drawing.Point(167, 301)
        Me.lblSesshu2_3.Name = "lblSesshu2_3"
        Me.lblSesshu2_3.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_3.TabIndex = 36
        Me.lblSesshu2_3.Text = "99.99"
        Me.lblSesshu2_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_2
        '
        Me.lblBase2_2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_2.Location = New System.Drawing.Point(118, 314)
        Me.lblBase2_2.Name = "lblBase2_2"
        Me.lblBase2_2.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_2.TabIndex = 35
        Me.lblBase2_2.Text = "(99.99)"
        Me.lblBase2_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_2
        '
        Me.lblSesshu2_2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_2.Location = New System.Drawing.Point(118, 301)
        Me.lblSesshu2_2.Name = "lblSesshu2_2"
        Me.lblSesshu2_2.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_2.TabIndex = 34
        Me.lblSesshu2_2.Text = "99.99"
        Me.lblSesshu2_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_16
        '
        Me.lblBase1_16.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_16.Location = New System.Drawing.Point(802, 17)
        Me.lblBase1_16.Name = "lblBase1_16"
        Me.lblBase1_16.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_16.TabIndex = 63
        Me.lblBase1_16.Text = "(99.99)"
        Me.lblBase1_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_16
        '
        Me.lblSesshu1_16.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_16.Location = New System.Drawing.Point(802, 4)
        Me.lblSesshu1_16.Name = "lblSesshu1_16"
        Me.lblSesshu1_16.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_16.TabIndex = 62
        Me.lblSesshu1_16.Text = "99.99"
        Me.lblSesshu1_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase1_15
        '
        Me.lblBase1_15.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase1_15.Location = New System.Drawing.Point(753, 18)
        Me.lblBase1_15.Name = "lblBase1_15"
        Me.lblBase1_15.Size = New System.Drawing.Size(54, 10)
        Me.lblBase1_15.TabIndex = 61
        Me.lblBase1_15.Text = "(99.99)"
        Me.lblBase1_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu1_15
        '
        Me.lblSesshu1_15.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu1_15.Location = New System.Drawing.Point(753, 5)
        Me.lblSesshu1_15.Name = "lblSesshu1_15"
        Me.lblSesshu1_15.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu1_15.TabIndex = 60
        Me.lblSesshu1_15.Text = "99.99"
        Me.lblSesshu1_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_16
        '
        Me.lblBase2_16.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_16.Location = New System.Drawing.Point(802, 314)
        Me.lblBase2_16.Name = "lblBase2_16"
        Me.lblBase2_16.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_16.TabIndex = 67
        Me.lblBase2_16.Text = "(99.99)"
        Me.lblBase2_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_16
        '
        Me.lblSesshu2_16.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_16.Location = New System.Drawing.Point(802, 300)
        Me.lblSesshu2_16.Name = "lblSesshu2_16"
        Me.lblSesshu2_16.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_16.TabIndex = 66
        Me.lblSesshu2_16.Text = "99.99"
        Me.lblSesshu2_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase2_15
        '
        Me.lblBase2_15.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBase2_15.Location = New System.Drawing.Point(753, 314)
        Me.lblBase2_15.Name = "lblBase2_15"
        Me.lblBase2_15.Size = New System.Drawing.Size(54, 10)
        Me.lblBase2_15.TabIndex = 65
        Me.lblBase2_15.Text = "(99.99)"
        Me.lblBase2_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSesshu2_15
        '
        Me.lblSesshu2_15.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSesshu2_15.Location = New System.Drawing.Point(753, 301)
        Me.lblSesshu2_15.Name = "lblSesshu2_15"
        Me.lblSesshu2_15.Size = New System.Drawing.Size(54, 10)
        Me.lblSesshu2_15.TabIndex = 64
        Me.lblSesshu2_15.Text = "99.99"
        Me.lblSesshu2_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscShnKsiGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscShnKsiGraph"
        Me.Size = New System.Drawing.Size(835, 602)
        Me.pnlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uscGraph_1 As ComCalLib.uscGraphImgBar
    Friend WithEvents uscGraph_2 As ComCalLib.uscGraphImgBar
    Friend WithEvents lblPercent_1 As ComCalLib.lblLabel
    Friend WithEvents lblPercent_2 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_1 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_1 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_1 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_1 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_2 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_2 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_14 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_14 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_13 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_13 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_12 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_12 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_11 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_11 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_8 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_8 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_10 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_10 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_9 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_9 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_7 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_7 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_6 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_6 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_5 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_5 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_4 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_4 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_3 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_3 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_2 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_2 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_14 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_14 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_13 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_13 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_12 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_12 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_11 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_11 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_8 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_8 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_10 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_10 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_9 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_9 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_7 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_7 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_6 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_6 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_5 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_5 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_4 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_4 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_3 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_3 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_16 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_16 As ComCalLib.lblLabel
    Friend WithEvents lblBase2_15 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu2_15 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_16 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_16 As ComCalLib.lblLabel
    Friend WithEvents lblBase1_15 As ComCalLib.lblLabel
    Friend WithEvents lblSesshu1_15 As ComCalLib.lblLabel
End Class
