<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscShnCode12
    Inherits ComCalLib.uscComBaseNoTitle12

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscShnCode12))
        Me.txtEda = New ComCalLib.txtLengthTxt()
        Me.btnListDown = New ComCalLib.btnButton()
        Me.btnList = New ComCalLib.btnButton()
        Me.lblHyphen2 = New ComCalLib.lblLabel()
        Me.uscCode = New ComCalLib.uscComNum12()
        Me.lblHyphen1 = New ComCalLib.lblLabel()
        Me.uscGun = New ComCalLib.uscComNum12()
        Me.SuspendLayout()
        '
        'txtEda
        '
        Me.txtEda.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtEda.Location = New System.Drawing.Point(152, 2)
        Me.txtEda.Name = "txtEda"
        Me.txtEda.Prp_MaxByteLength = 1
        Me.txtEda.Size = New System.Drawing.Size(31, 23)
        Me.txtEda.TabIndex = 8
        Me.txtEda.Text = "A"
        Me.txtEda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnListDown
        '
        Me.btnListDown.BackColor = System.Drawing.Color.Linen
        Me.btnListDown.BackgroundImage = CType(resources.GetObject("btnListDown.BackgroundImage"), System.Drawing.Image)
        Me.btnListDown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnListDown.Location = New System.Drawing.Point(83, 28)
        Me.btnListDown.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnListDown.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnListDown.Name = "btnListDown"
        Me.btnListDown.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnListDown.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnListDown.Size = New System.Drawing.Size(100, 30)
        Me.btnListDown.TabIndex = 11
        Me.btnListDown.Text = "食品検索▼"
        Me.btnListDown.UseVisualStyleBackColor = False
        Me.btnListDown.Visible = False
        '
        'btnList
        '
        Me.btnList.BackColor = System.Drawing.Color.Linen
        Me.btnList.BackgroundImage = CType(resources.GetObject("btnList.BackgroundImage"), System.Drawing.Image)
        Me.btnList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnList.Location = New System.Drawing.Point(195, -1)
        Me.btnList.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnList.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnList.Name = "btnList"
        Me.btnList.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnList.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnList.Size = New System.Drawing.Size(100, 30)
        Me.btnList.TabIndex = 10
        Me.btnList.Text = "食品検索▼"
        Me.btnList.UseVisualStyleBackColor = False
        '
        'lblHyphen2
        '
        Me.lblHyphen2.Location = New System.Drawing.Point(126, 2)
        Me.lblHyphen2.Name = "lblHyphen2"
        Me.lblHyphen2.Size = New System.Drawing.Size(24, 23)
        Me.lblHyphen2.TabIndex = 9
        Me.lblHyphen2.Text = "－"
        Me.lblHyphen2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uscCode
        '
        Me.uscCode.BackColor = System.Drawing.Color.Transparent
        Me.uscCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscCode.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.uscCode.Location = New System.Drawing.Point(74, 0)
        Me.uscCode.Margin = New System.Windows.Forms.Padding(4)
        Me.uscCode.Name = "uscCode"
        Me.uscCode.Prp_MaxValue = New Decimal(New Integer() {999, 0, 0, 0})
        Me.uscCode.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscCode.Prp_Text = "0"
        Me.uscCode.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscCode.Prp_VisibleLabel = False
        Me.uscCode.Size = New System.Drawing.Size(50, 26)
        Me.uscCode.TabIndex = 6
        '
        'lblHyphen1
        '
        Me.lblHyphen1.Location = New System.Drawing.Point(52, 3)
        Me.lblHyphen1.Name = "lblHyphen1"
        Me.lblHyphen1.Size = New System.Drawing.Size(24, 23)
        Me.lblHyphen1.TabIndex = 7
        Me.lblHyphen1.Text = "－"
        Me.lblHyphen1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'uscGun
        '
        Me.uscGun.BackColor = System.Drawing.Color.Transparent
        Me.uscGun.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscGun.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.uscGun.Location = New System.Drawing.Point(0, 0)
        Me.uscGun.Margin = New System.Windows.Forms.Padding(4)
        Me.uscGun.Name = "uscGun"
        Me.uscGun.Prp_MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.uscGun.Prp_MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscGun.Prp_Text = "0"
        Me.uscGun.Prp_Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.uscGun.Prp_VisibleLabel = False
        Me.uscGun.Size = New System.Drawing.Size(50, 26)
        Me.uscGun.TabIndex = 5
        '
        'uscShnCode12
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Controls.Add(Me.uscCode)
        Me.Controls.Add(Me.uscGun)
        Me.Controls.Add(Me.txtEda)
        Me.Controls.Add(Me.btnListDown)
        Me.Controls.Add(Me.btnList)
        Me.Controls.Add(Me.lblHyphen2)
        Me.Controls.Add(Me.lblHyphen1)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "uscShnCode12"
        Me.Size = New System.Drawing.Size(300, 59)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region "コントロール定義"
    Public WithEvents txtEda As ComCalLib.txtLengthTxt
    Friend WithEvents btnListDown As ComCalLib.btnButton
    Friend WithEvents btnList As ComCalLib.btnButton
    Friend WithEvents lblHyphen2 As ComCalLib.lblLabel
    Public WithEvents uscCode As ComCalLib.uscComNum12
    Friend WithEvents lblHyphen1 As ComCalLib.lblLabel
    Public WithEvents uscGun As ComCalLib.uscComNum12
#End Region
End Class
