<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintItem
    Inherits ComCalLib.frmBasePrintOrg

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasePrintItem))
        Me.pnlButton = New ComCalLib.pnlPanel
        Me.btnTitle = New ComCalLib.btnButton
        Me.btnOuinran = New ComCalLib.btnButton
        Me.btnShnKenshu = New ComCalLib.btnButton
        Me.btnKenshoku = New ComCalLib.btnButton
        Me.uscEiyoSelList = New ComCalLib.uscEiyokaSel
        Me.pnlButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButton
        '
        Me.pnlButton.Controls.Add(Me.btnTitle)
        Me.pnlButton.Controls.Add(Me.btnOuinran)
        Me.pnlButton.Controls.Add(Me.btnShnKenshu)
        Me.pnlButton.Controls.Add(Me.btnKenshoku)
        Me.pnlButton.Controls.Add(Me.uscEiyoSelList)
        Me.pnlButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.pnlButton.Location = New System.Drawing.Point(770, 20)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.pnlButton.Size = New System.Drawing.Size(225, 505)
        Me.pnlButton.TabIndex = 800
        '
        'btnTitle
        '
        Me.btnTitle.BackColor = System.Drawing.Color.Linen
        Me.btnTitle.BackgroundImage = CType(resources.GetObject("btnTitle.BackgroundImage"), System.Drawing.Image)
        Me.btnTitle.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTitle.Location = New System.Drawing.Point(0, 472)
        Me.btnTitle.MaximumSize = New System.Drawing.Size(225, 32)
        Me.btnTitle.MinimumSize = New System.Drawing.Size(225, 32)
        Me.btnTitle.Name = "btnTitle"
        Me.btnTitle.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w225h32
        Me.btnTitle.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnTitle.Size = New System.Drawing.Size(225, 32)
        Me.btnTitle.TabIndex = 805
        Me.btnTitle.Text = "帳票タイトル設定"
        Me.btnTitle.UseVisualStyleBackColor = False
        '
        'btnOuinran
        '
        Me.btnOuinran.BackColor = System.Drawing.Color.Linen
        Me.btnOuinran.BackgroundImage = CType(resources.GetObject("btnOuinran.BackgroundImage"), System.Drawing.Image)
        Me.btnOuinran.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOuinran.Location = New System.Drawing.Point(0, 435)
        Me.btnOuinran.MaximumSize = New System.Drawing.Size(225, 32)
        Me.btnOuinran.MinimumSize = New System.Drawing.Size(225, 32)
        Me.btnOuinran.Name = "btnOuinran"
        Me.btnOuinran.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w225h32
        Me.btnOuinran.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnOuinran.Size = New System.Drawing.Size(225, 32)
        Me.btnOuinran.TabIndex = 804
        Me.btnOuinran.Text = "押印欄設定"
        Me.btnOuinran.UseVisualStyleBackColor = False
        '
        'btnShnKenshu
        '
        Me.btnShnKenshu.BackColor = System.Drawing.Color.Linen
        Me.btnShnKenshu.BackgroundImage = CType(resources.GetObject("btnShnKenshu.BackgroundImage"), System.Drawing.Image)
        Me.btnShnKenshu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnShnKenshu.Location = New System.Drawing.Point(0, 398)
        Me.btnShnKenshu.MaximumSize = New System.Drawing.Size(225, 32)
        Me.btnShnKenshu.MinimumSize = New System.Drawing.Size(225, 32)
        Me.btnShnKenshu.Name = "btnShnKenshu"
        Me.btnShnKenshu.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w225h32
        Me.btnShnKenshu.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnShnKenshu.Size = New System.Drawing.Size(225, 32)
        Me.btnShnKenshu.TabIndex = 802
        Me.btnShnKenshu.Text = "食品検収項目設定"
        Me.btnShnKenshu.UseVisualStyleBackColor = False
        '
        'btnKenshoku
        '
        Me.btnKenshoku.BackColor = System.Drawing.Color.Linen
        Me.btnKenshoku.BackgroundImage = CType(resources.GetObject("btnKenshoku.BackgroundImage"), System.Drawing.Image)
        Me.btnKenshoku.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnKenshoku.Location = New System.Drawing.Point(0, 361)
        Me.btnKenshoku.MaximumSize = New System.Drawing.Size(225, 32)
        Me.btnKenshoku.MinimumSize = New System.Drawing.Size(225, 32)
        Me.btnKenshoku.Name = "btnKenshoku"
        Me.btnKenshoku.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w225h32
        Me.btnKenshoku.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnKenshoku.Size = New System.Drawing.Size(225, 32)
        Me.btnKenshoku.TabIndex = 802
        Me.btnKenshoku.Text = "検食項目設定"
        Me.btnKenshoku.UseVisualStyleBackColor = False
        '
        'uscEiyoSelList
        '
        Me.uscEiyoSelList.BackColor = System.Drawing.Color.Transparent
        Me.uscEiyoSelList.Dock = System.Windows.Forms.DockStyle.Top
        Me.uscEiyoSelList.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.uscEiyoSelList.Location = New System.Drawing.Point(0, 0)
        Me.uscEiyoSelList.Margin = New System.Windows.Forms.Padding(4)
        Me.uscEiyoSelList.Name = "uscEiyoSelList"
        Me.uscEiyoSelList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscEiyoSelList.Size = New System.Drawing.Size(225, 361)
        Me.uscEiyoSelList.TabIndex = 801
        '
        'frmBasePrintItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.pnlButton)
        Me.Name = "frmBasePrintItem"
        Me.Controls.SetChildIndex(Me.pnlButton, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.pnlButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents pnlButton As ComCalLib.pnlPanel
    Protected WithEvents uscEiyoSelList As ComCalLib.uscEiyokaSel
    Private WithEvents btnOuinran As ComCalLib.btnButton
    Private WithEvents btnKenshoku As ComCalLib.btnButton
    Private WithEvents btnShnKenshu As ComCalLib.btnButton
    Private WithEvents btnTitle As ComCalLib.btnButton

End Class
