<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditKonAdjOrg
    Inherits ComCalLib.frmBaseEditOrgTl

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uscDate = New ComCalLib.uscComDate()
        Me.uscEdaCmb = New ComCalLib.uscComCmb()
        Me.tabMain = New ComCalLib.tabTabControl()
        Me.tabPageKon1 = New System.Windows.Forms.TabPage()
        Me.tabPageEiyoka = New System.Windows.Forms.TabPage()
        Me.pnlTtlg = New ComCalLib.pnlPanel()
        Me.lblTtl1 = New ComCalLib.lblLabel()
        Me.lblHitorigTtl = New ComCalLib.lblLabel()
        Me.spdList = New ComCalLib.uscComList()
        Me.spdTani = New ComCalLib.uscComList()
        Me.spdListTotal = New ComCalLib.uscComList()
        Me.uscEiyokaMain = New ComCalLib.uscEiyokaMain()
        Me.lblLine = New ComCalLib.lblLabel()
        Me.tabMain.SuspendLayout()
        Me.tabPageKon1.SuspendLayout()
        Me.tabPageEiyoka.SuspendLayout()
        Me.pnlTtlg.SuspendLayout()
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscDate.Location = New System.Drawing.Point(5, 10)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_LblTitle = "献立日"
        Me.uscDate.Size = New System.Drawing.Size(378, 28)
        Me.uscDate.TabIndex = 1
        '
        'uscEdaCmb
        '
        Me.uscEdaCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscEdaCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscEdaCmb.Location = New System.Drawing.Point(400, 9)
        Me.uscEdaCmb.Name = "uscEdaCmb"
        Me.uscEdaCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.eda
        Me.uscEdaCmb.Prp_LblTitle = "枝番"
        Me.uscEdaCmb.Size = New System.Drawing.Size(250, 27)
        Me.uscEdaCmb.TabIndex = 2
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabPageKon1)
        Me.tabMain.Controls.Add(Me.tabPageEiyoka)
        Me.tabMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.tabMain.ItemSize = New System.Drawing.Size(120, 27)
        Me.tabMain.Location = New System.Drawing.Point(8, 76)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(1002, 543)
        Me.tabMain.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabMain.TabIndex = 5
        '
        'tabPageKon1
        '
        Me.tabPageKon1.Controls.Add(Me.pnlTtlg)
        Me.tabPageKon1.Location = New System.Drawing.Point(4, 31)
        Me.tabPageKon1.Name = "tabPageKon1"
        Me.tabPageKon1.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageKon1.Size = New System.Drawing.Size(994, 508)
        Me.tabPageKon1.TabIndex = 0
        Me.tabPageKon1.Text = "献立"
        Me.tabPageKon1.UseVisualStyleBackColor = True
        '
        'tabPageEiyoka
        '
        Me.tabPageEiyoka.Controls.Add(Me.spdListTotal)
        Me.tabPageEiyoka.Location = New System.Drawing.Point(4, 31)
        Me.tabPageEiyoka.Name = "tabPageEiyoka"
        Me.tabPageEiyoka.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageEiyoka.Size = New System.Drawing.Size(994, 508)
        Me.tabPageEiyoka.TabIndex = 1
        Me.tabPageEiyoka.Text = "栄養価"
        Me.tabPageEiyoka.UseVisualStyleBackColor = True
        '
        'pnlTtlg
        '
        Me.pnlTtlg.Controls.Add(Me.lblTtl1)
        Me.pnlTtlg.Controls.Add(Me.lblHitorigTtl)
        Me.pnlTtlg.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.0!)
        Me.pnlTtlg.Location = New System.Drawing.Point(497, 476)
        Me.pnlTtlg.Name = "pnlTtlg"
        Me.pnlTtlg.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_10
        Me.pnlTtlg.Size = New System.Drawing.Size(210, 23)
        Me.pnlTtlg.TabIndex = 175
        '
        'lblTtl1
        '
        Me.lblTtl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!)
        Me.lblTtl1.Location = New System.Drawing.Point(1, 1)
        Me.lblTtl1.Name = "lblTtl1"
        Me.lblTtl1.Size = New System.Drawing.Size(94, 19)
        Me.lblTtl1.Text = "一人分量計"
        Me.lblTtl1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHitorigTtl
        '
        Me.lblHitorigTtl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHitorigTtl.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!)
        Me.lblHitorigTtl.Location = New System.Drawing.Point(95, 1)
        Me.lblHitorigTtl.Name = "lblHitorigTtl"
        Me.lblHitorigTtl.Size = New System.Drawing.Size(110, 19)
        Me.lblHitorigTtl.Text = "0.00"
        Me.lblHitorigTtl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'spdList
        '
        Me.spdList.Location = New System.Drawing.Point(126, 116)
        Me.spdList.Name = "spdList"
        Me.spdList.Size = New System.Drawing.Size(760, 430)
        Me.spdList.TabIndex = 6
        '
        'spdTani
        '
        Me.spdTani.Location = New System.Drawing.Point(300, 200)
        Me.spdTani.Name = "spdTani"
        Me.spdTani.Size = New System.Drawing.Size(260, 130)
        Me.spdTani.TabIndex = 7
        Me.spdTani.Visible = False
        '
        'spdListTotal
        '
        Me.spdListTotal.Location = New System.Drawing.Point(0, 470)
        Me.spdListTotal.Name = "spdListTotal"
        Me.spdListTotal.Size = New System.Drawing.Size(994, 36)
        Me.spdListTotal.TabIndex = 0
        Me.spdListTotal.TabStop = False
        '
        'uscEiyokaMain
        '
        Me.uscEiyokaMain.BackColor = System.Drawing.Color.Transparent
        Me.uscEiyokaMain.Location = New System.Drawing.Point(8, 40)
        Me.uscEiyokaMain.Name = "uscEiyokaMain"
        Me.uscEiyokaMain.Size = New System.Drawing.Size(630, 34)
        Me.uscEiyokaMain.TabIndex = 4
        Me.uscEiyokaMain.TabStop = False
        '
        'lblLine
        '
        Me.lblLine.BackColor = System.Drawing.Color.DimGray
        Me.lblLine.Location = New System.Drawing.Point(12, 540)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(996, 3)
        Me.lblLine.Visible = False
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.uscDate)
        Me.pnlEdit.Controls.Add(Me.uscEdaCmb)
        Me.pnlEdit.Controls.Add(Me.uscEiyokaMain)
        Me.pnlEdit.Controls.Add(Me.spdTani)
        Me.pnlEdit.Controls.Add(Me.lblLine)
        Me.pnlEdit.Controls.Add(Me.spdList)
        Me.pnlEdit.Controls.Add(Me.tabMain)
        '
        'frmBaseEditKonAdjOrg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Name = "frmBaseEditKonAdjOrg"
        Me.tabMain.ResumeLayout(False)
        Me.tabPageKon1.ResumeLayout(False)
        Me.tabPageEiyoka.ResumeLayout(False)
        Me.pnlTtlg.ResumeLayout(False)
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents uscDate As ComCalLib.uscComDate
    Protected WithEvents uscEdaCmb As ComCalLib.uscComCmb
    Protected WithEvents tabMain As ComCalLib.tabTabControl
    Protected WithEvents tabPageKon1 As System.Windows.Forms.TabPage
    Protected WithEvents tabPageEiyoka As System.Windows.Forms.TabPage
    Protected WithEvents pnlTtlg As ComCalLib.pnlPanel
    Protected WithEvents lblTtl1 As ComCalLib.lblLabel
    Protected WithEvents lblHitorigTtl As ComCalLib.lblLabel
    Protected WithEvents spdList As ComCalLib.uscComList
    Protected WithEvents spdTani As ComCalLib.uscComList
    Protected WithEvents spdListTotal As ComCalLib.uscComList
    Protected WithEvents uscEiyokaMain As ComCalLib.uscEiyokaMain
    Protected WithEvents lblLine As ComCalLib.lblLabel

End Class
