<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHPrintBaseHacchu
    Inherits ComCalLib.frmBasePrintItem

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
        Me.pnlCtrl1 = New ComCalLib.pnlPanel()
        Me.uscHacchuuGrpCmb = New ComCalLib.uscComCmb()
        Me.uscDate = New ComCalLib.uscComDateFromTo()
        Me.pnlCtrl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExcelOut
        '
        Me.btnExcelOut.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'btnPreview
        '
        Me.btnPreview.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'btnPrint
        '
        Me.btnPrint.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'btnCsvOut
        '
        Me.btnCsvOut.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'btnEnd
        '
        Me.btnEnd.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.nomal
        '
        'pnlCtrl1
        '
        Me.pnlCtrl1.Controls.Add(Me.uscHacchuuGrpCmb)
        Me.pnlCtrl1.Controls.Add(Me.uscDate)
        Me.pnlCtrl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.pnlCtrl1.Location = New System.Drawing.Point(10, 10)
        Me.pnlCtrl1.Name = "pnlCtrl1"
        Me.pnlCtrl1.Size = New System.Drawing.Size(740, 135)
        Me.pnlCtrl1.TabIndex = 20
        '
        'uscHacchuuGrpCmb
        '
        Me.uscHacchuuGrpCmb.BackColor = System.Drawing.Color.Transparent
        Me.uscHacchuuGrpCmb.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscHacchuuGrpCmb.Location = New System.Drawing.Point(10, 10)
        Me.uscHacchuuGrpCmb.Margin = New System.Windows.Forms.Padding(4)
        Me.uscHacchuuGrpCmb.Name = "uscHacchuuGrpCmb"
        Me.uscHacchuuGrpCmb.Prp_CmbKind = ComCalLib.clsEnum.e_cmb_kind.hattyu_grp_no
        Me.uscHacchuuGrpCmb.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscHacchuuGrpCmb.Prp_LblFontSize = 14.0!
        Me.uscHacchuuGrpCmb.Prp_LblTitle = "施　設"
        Me.uscHacchuuGrpCmb.Size = New System.Drawing.Size(725, 30)
        Me.uscHacchuuGrpCmb.TabIndex = 1
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uscDate.Location = New System.Drawing.Point(10, 65)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_14
        Me.uscDate.Prp_FromDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Prp_InitDate = ComCalLib.clsEnum.e_init_date.today
        Me.uscDate.Prp_LblFontSize = 14.0!
        Me.uscDate.Prp_LblTitle = "日　付"
        Me.uscDate.Prp_ToDate = New Date(2000, 12, 10, 0, 0, 0, 0)
        Me.uscDate.Size = New System.Drawing.Size(726, 66)
        Me.uscDate.TabIndex = 2
        '
        'frmHPrintBaseHacchu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(1016, 706)
        Me.Controls.Add(Me.pnlCtrl1)
        Me.Name = "frmHPrintBaseHacchu"
        Me.Prp_VisibleBtnEiy = False
        Me.Prp_VisibleBtnKenshoku = False
        Me.Prp_VisibleBtnShnKen = False
        Me.Prp_VisibleBtnTitle = True
        Me.Prp_VisibleChkDatePrint = True
        Me.Controls.SetChildIndex(Me.btnCsvOut, 0)
        Me.Controls.SetChildIndex(Me.btnExcelOut, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.pnlCtrl1, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.pnlCtrl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected WithEvents uscHacchuuGrpCmb As uscComCmb
    Protected Friend WithEvents uscDate As uscComDateFromTo
    Protected WithEvents pnlCtrl1 As pnlPanel
End Class
