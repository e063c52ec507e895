<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasePrintOrg
    Inherits ComCalLib.frmBaseOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasePrintOrg))
        Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.uscPrintSelect = New ComCalLib.uscPrintSelect()
        Me.uscPrintProgress = New ComCalLib.uscComProgress()
        Me.bgwPrint = New System.ComponentModel.BackgroundWorker()
        Me.btnExcelOut = New ComCalLib.btnButton()
        Me.btnPreview = New ComCalLib.btnButton()
        Me.btnPrint = New ComCalLib.btnButton()
        Me.btnCsvOut = New ComCalLib.btnButton()
        Me.chkPrintDate = New ComCalLib.chkCheckBox()
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(829, 645)
        Me.btnEnd.MaximumSize = New System.Drawing.Size(150, 45)
        Me.btnEnd.MinimumSize = New System.Drawing.Size(150, 45)
        Me.btnEnd.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        Me.btnEnd.Size = New System.Drawing.Size(150, 45)
        Me.btnEnd.TabIndex = 907
        '
        'uscPrintSelect
        '
        Me.uscPrintSelect.BackColor = System.Drawing.Color.Transparent
        Me.uscPrintSelect.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.0!)
        Me.uscPrintSelect.Location = New System.Drawing.Point(20, 510)
        Me.uscPrintSelect.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.uscPrintSelect.Name = "uscPrintSelect"
        Me.uscPrintSelect.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscPrintSelect.Prp_LblFontSize = 14.0!
        Me.uscPrintSelect.Prp_LblTitle = "用  紙"
        Me.uscPrintSelect.Size = New System.Drawing.Size(833, 60)
        Me.uscPrintSelect.TabIndex = 901
        '
        'uscPrintProgress
        '
        Me.uscPrintProgress.BackColor = System.Drawing.Color.Transparent
        Me.uscPrintProgress.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscPrintProgress.Location = New System.Drawing.Point(165, 568)
        Me.uscPrintProgress.Margin = New System.Windows.Forms.Padding(4)
        Me.uscPrintProgress.Name = "uscPrintProgress"
        Me.uscPrintProgress.Prp_BtnText = "印刷中止"
        Me.uscPrintProgress.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscPrintProgress.Prp_LblFontSize = 14.0!
        Me.uscPrintProgress.Prp_VisibleLabel = False
        Me.uscPrintProgress.Size = New System.Drawing.Size(780, 48)
        Me.uscPrintProgress.TabIndex = 902
        '
        'btnExcelOut
        '
        Me.btnExcelOut.BackColor = System.Drawing.Color.LightGreen
        Me.btnExcelOut.BackgroundImage = CType(resources.GetObject("btnExcelOut.BackgroundImage"), System.Drawing.Image)
        Me.btnExcelOut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExcelOut.Location = New System.Drawing.Point(362, 645)
        Me.btnExcelOut.MaximumSize = New System.Drawing.Size(150, 45)
        Me.btnExcelOut.MinimumSize = New System.Drawing.Size(150, 45)
        Me.btnExcelOut.Name = "btnExcelOut"
        Me.btnExcelOut.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnExcelOut.Size = New System.Drawing.Size(150, 45)
        Me.btnExcelOut.TabIndex = 904
        Me.btnExcelOut.Text = "EXCEL出力"
        Me.btnExcelOut.UseVisualStyleBackColor = False
        '
        'btnPreview
        '
        Me.btnPreview.BackColor = System.Drawing.Color.LightSkyBlue
        Me.btnPreview.BackgroundImage = CType(resources.GetObject("btnPreview.BackgroundImage"), System.Drawing.Image)
        Me.btnPreview.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPreview.Location = New System.Drawing.Point(673, 645)
        Me.btnPreview.MaximumSize = New System.Drawing.Size(150, 45)
        Me.btnPreview.MinimumSize = New System.Drawing.Size(150, 45)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnPreview.Size = New System.Drawing.Size(150, 45)
        Me.btnPreview.TabIndex = 906
        Me.btnPreview.Text = "画面確認"
        Me.btnPreview.UseVisualStyleBackColor = False
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.Pink
        Me.btnPrint.BackgroundImage = CType(resources.GetObject("btnPrint.BackgroundImage"), System.Drawing.Image)
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrint.Location = New System.Drawing.Point(518, 645)
        Me.btnPrint.MaximumSize = New System.Drawing.Size(150, 45)
        Me.btnPrint.MinimumSize = New System.Drawing.Size(150, 45)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnPrint.Size = New System.Drawing.Size(150, 45)
        Me.btnPrint.TabIndex = 905
        Me.btnPrint.Text = "印刷実行"
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'btnCsvOut
        '
        Me.btnCsvOut.BackColor = System.Drawing.Color.LightGreen
        Me.btnCsvOut.BackgroundImage = CType(resources.GetObject("btnCsvOut.BackgroundImage"), System.Drawing.Image)
        Me.btnCsvOut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCsvOut.Location = New System.Drawing.Point(362, 645)
        Me.btnCsvOut.MaximumSize = New System.Drawing.Size(150, 45)
        Me.btnCsvOut.MinimumSize = New System.Drawing.Size(150, 45)
        Me.btnCsvOut.Name = "btnCsvOut"
        Me.btnCsvOut.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnCsvOut.Size = New System.Drawing.Size(150, 45)
        Me.btnCsvOut.TabIndex = 903
        Me.btnCsvOut.Text = "CSV出力"
        Me.btnCsvOut.UseVisualStyleBackColor = False
        '
        'chkPrintDate
        '
        Me.chkPrintDate.AutoSize = True
        Me.chkPrintDate.Checked = True
        Me.chkPrintDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintDate.Location = New System.Drawing.Point(840, 532)
        Me.chkPrintDate.Name = "chkPrintDate"
        Me.chkPrintDate.Prp_Checked = True
        Me.chkPrintDate.Size = New System.Drawing.Size(139, 20)
        Me.chkPrintDate.TabIndex = 903
        Me.chkPrintDate.Text = "印刷日時を印字"
        Me.chkPrintDate.UseVisualStyleBackColor = True
        '
        'frmBasePrintOrg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.chkPrintDate)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.btnExcelOut)
        Me.Controls.Add(Me.uscPrintProgress)
        Me.Controls.Add(Me.uscPrintSelect)
        Me.Controls.Add(Me.btnCsvOut)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Name = "frmBasePrintOrg"
        Me.Controls.SetChildIndex(Me.btnCsvOut, 0)
        Me.Controls.SetChildIndex(Me.uscPrintSelect, 0)
        Me.Controls.SetChildIndex(Me.uscPrintProgress, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnExcelOut, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.chkPrintDate, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents saveFileDialog As System.Windows.Forms.SaveFileDialog
    Private WithEvents uscPrintSelect As ComCalLib.uscPrintSelect
    Private WithEvents uscPrintProgress As ComCalLib.uscComProgress
    Private WithEvents bgwPrint As System.ComponentModel.BackgroundWorker
    Protected WithEvents btnExcelOut As ComCalLib.btnButton
    Protected WithEvents btnPreview As ComCalLib.btnButton
    Protected WithEvents btnPrint As ComCalLib.btnButton
    Protected WithEvents btnCsvOut As ComCalLib.btnButton
    Protected WithEvents chkPrintDate As ComCalLib.chkCheckBox
End Class
