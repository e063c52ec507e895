<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseEditHoliday
    Inherits ComCalLib.frmBaseEditOrg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseEditHoliday))
        Me.btnZennenCopy = New ComCalLib.btnButton
        Me.spdList = New ComCalLib.uscComList
        Me.LblLabel1 = New ComCalLib.lblLabel
        Me.uscDate = New ComCalLib.uscComDate
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlEdit.Controls.Add(Me.uscDate)
        Me.pnlEdit.Controls.Add(Me.LblLabel1)
        Me.pnlEdit.Controls.Add(Me.spdList)
        Me.pnlEdit.Location = New System.Drawing.Point(0, 27)
        Me.pnlEdit.Size = New System.Drawing.Size(461, 605)
        Me.pnlEdit.TabIndex = 0
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(198, 650)
        Me.btnUpdate.TabIndex = 2
        '
        'btnRead
        '
        Me.btnRead.MaximumSize = New System.Drawing.Size(100, 30)
        Me.btnRead.MinimumSize = New System.Drawing.Size(100, 30)
        Me.btnRead.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w100h30
        Me.btnRead.Size = New System.Drawing.Size(100, 30)
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(326, 650)
        Me.btnEnd.TabIndex = 3
        '
        'btnZennenCopy
        '
        Me.btnZennenCopy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZennenCopy.BackColor = System.Drawing.Color.Linen
        Me.btnZennenCopy.BackgroundImage = CType(resources.GetObject("btnZennenCopy.BackgroundImage"), System.Drawing.Image)
        Me.btnZennenCopy.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnZennenCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnZennenCopy.Location = New System.Drawing.Point(15, 650)
        Me.btnZennenCopy.MaximumSize = New System.Drawing.Size(120, 40)
        Me.btnZennenCopy.MinimumSize = New System.Drawing.Size(120, 40)
        Me.btnZennenCopy.Name = "btnZennenCopy"
        Me.btnZennenCopy.Prp_ButtonSize = ComCalLib.clsEnum.e_btn_size.w120h40
        Me.btnZennenCopy.Prp_GrdEndColor = System.Drawing.Color.White
        Me.btnZennenCopy.Size = New System.Drawing.Size(120, 40)
        Me.btnZennenCopy.TabIndex = 1
        Me.btnZennenCopy.Text = "前年複写"
        Me.btnZennenCopy.UseVisualStyleBackColor = False
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(13, 56)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Size = New System.Drawing.Size(435, 544)
        Me.spdList.TabIndex = 2
        '
        'LblLabel1
        '
        Me.LblLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLabel1.Location = New System.Drawing.Point(222, 20)
        Me.LblLabel1.Name = "LblLabel1"
        Me.LblLabel1.Size = New System.Drawing.Size(37, 22)
        Me.LblLabel1.TabIndex = 110
        Me.LblLabel1.Text = "度"
        '
        'uscDate
        '
        Me.uscDate.BackColor = System.Drawing.Color.Transparent
        Me.uscDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscDate.Location = New System.Drawing.Point(15, 15)
        Me.uscDate.Margin = New System.Windows.Forms.Padding(4)
        Me.uscDate.Name = "uscDate"
        Me.uscDate.Prp_FmtYmd = ComCalLib.clsEnum.e_ymd_kind.yyyy
        Me.uscDate.Prp_FromDate = New Date(2012, 10, 3, 9, 45, 5, 792)
        Me.uscDate.Prp_LblTitle = "年　度"
        Me.uscDate.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscDate.Prp_VisibleWareki = ComCalLib.clsEnum.e_visible_pos.none
        Me.uscDate.Prp_VisibleWeek = False
        Me.uscDate.Size = New System.Drawing.Size(209, 29)
        Me.uscDate.TabIndex = 1
        '
        'frmBaseEditHoliday
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.ClientSize = New System.Drawing.Size(461, 706)
        Me.Controls.Add(Me.btnZennenCopy)
        Me.Name = "frmBaseEditHoliday"
        Me.Controls.SetChildIndex(Me.btnSelect, 0)
        Me.Controls.SetChildIndex(Me.btnRead, 0)
        Me.Controls.SetChildIndex(Me.btnEnd, 0)
        Me.Controls.SetChildIndex(Me.btnZennenCopy, 0)
        Me.Controls.SetChildIndex(Me.btnUpdate, 0)
        Me.Controls.SetChildIndex(Me.pnlEdit, 0)
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents btnZennenCopy As ComCalLib.btnButton
    Protected WithEvents spdList As ComCalLib.uscComList
    Friend WithEvents LblLabel1 As ComCalLib.lblLabel
    Protected WithEvents uscDate As ComCalLib.uscComDate

End Class
