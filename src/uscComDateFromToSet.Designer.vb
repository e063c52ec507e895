<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscComDateFromToSet
    Inherits uscComDateFromTo

    'ユーザー コントロールがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscComDateFromToSet))
        Me.btnToSetD = New ComCalLib.btnButton()
        Me.btnToSetM = New ComCalLib.btnButton()
        Me.btnToSetY = New ComCalLib.btnButton()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'slcPanel
        '
        '
        'slcPanel.Panel2
        '
        Me.slcPanel.Panel2.Controls.Add(Me.btnToSetY)
        Me.slcPanel.Panel2.Controls.Add(Me.btnToSetM)
        Me.slcPanel.Panel2.Controls.Add(Me.btnToSetD)
        Me.slcPanel.Size = New System.Drawing.Size(700, 85)
        '
        'btnToSetD
        '
        Me.btnToSetD.BackColor = System.Drawing.Color.Linen
        Me.btnToSetD.BackgroundImage = CType(resources.GetObject("btnToSetD.BackgroundImage"), System.Drawing.Image)
        Me.btnToSetD.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.btnToSetD.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnToSetD.Location = New System.Drawing.Point(387, 60)
        Me.btnToSetD.MaximumSize = New System.Drawing.Size(50, 22)
        Me.btnToSetD.MinimumSize = New System.Drawing.Size(50, 22)
        Me.btnToSetD.Name = "btnToSetD"
        Me.btnToSetD.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w50h22
        Me.btnToSetD.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnToSetD.Size = New System.Drawing.Size(50, 22)
        Me.btnToSetD.TabIndex = 100
        Me.btnToSetD.Text = "1日"
        Me.btnToSetD.UseVisualStyleBackColor = False
        '
        'btnToSetM
        '
        Me.btnToSetM.BackColor = System.Drawing.Color.Linen
        Me.btnToSetM.BackgroundImage = CType(resources.GetObject("btnToSetM.BackgroundImage"), System.Drawing.Image)
        Me.btnToSetM.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.btnToSetM.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnToSetM.Location = New System.Drawing.Point(443, 60)
        Me.btnToSetM.MaximumSize = New System.Drawing.Size(50, 22)
        Me.btnToSetM.MinimumSize = New System.Drawing.Size(50, 22)
        Me.btnToSetM.Name = "btnToSetM"
        Me.btnToSetM.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w50h22
        Me.btnToSetM.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnToSetM.Size = New System.Drawing.Size(50, 22)
        Me.btnToSetM.TabIndex = 101
        Me.btnToSetM.Text = "1ヶ月"
        Me.btnToSetM.UseVisualStyleBackColor = False
        '
        'btnToSetY
        '
        Me.btnToSetY.BackColor = System.Drawing.Color.Linen
        Me.btnToSetY.BackgroundImage = CType(resources.GetObject("btnToSetY.BackgroundImage"), System.Drawing.Image)
        Me.btnToSetY.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.btnToSetY.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnToSetY.Location = New System.Drawing.Point(499, 60)
        Me.btnToSetY.MaximumSize = New System.Drawing.Size(50, 22)
        Me.btnToSetY.MinimumSize = New System.Drawing.Size(50, 22)
        Me.btnToSetY.Name = "btnToSetY"
        Me.btnToSetY.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w50h22
        Me.btnToSetY.Prp_GrdEndColor = System.Drawing.Color.WhiteSmoke
        Me.btnToSetY.Size = New System.Drawing.Size(50, 22)
        Me.btnToSetY.TabIndex = 102
        Me.btnToSetY.Text = "1年"
        Me.btnToSetY.UseVisualStyleBackColor = False
        '
        'uscComDateFromToSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComDateFromToSet"
        Me.Prp_DateRange = ComCalLib.clsEnum.e_date_range.none
        Me.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyymmdd
        Me.Prp_InitDate = ComCalLib.clsEnum.e_init_date.this_m
        Me.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.Size = New System.Drawing.Size(716, 100)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnToSetY As ComCalLib.btnButton
    Friend WithEvents btnToSetM As ComCalLib.btnButton
    Friend WithEvents btnToSetD As ComCalLib.btnButton
End Class
