<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscShnCodeFromTo
    Inherits ComCalLib.uscBaseOrg

    Friend WithEvents lblFromTo As ComCalLib.lblLabel
    Friend WithEvents uscTo As ComCalLib.uscShnCode
    Friend WithEvents uscFrom As ComCalLib.uscShnCode

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFromTo = New ComCalLib.lblLabel()
        Me.uscFrom = New ComCalLib.uscShnCode()
        Me.uscTo = New ComCalLib.uscShnCode()
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.slcPanel.Panel1.SuspendLayout()
        Me.slcPanel.Panel2.SuspendLayout()
        Me.slcPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(0, 3)
        Me.lblTitle.Text = "食品コード"
        '
        'slcPanel
        '
        Me.slcPanel.Panel2.Controls.Add(Me.uscTo)
        Me.slcPanel.Panel2.Controls.Add(Me.uscFrom)
        Me.slcPanel.Panel2.Controls.Add(Me.lblFromTo)
        Me.slcPanel.Size = New System.Drawing.Size(588, 73)
        '
        'lblFromTo
        '
        Me.lblFromTo.Location = New System.Drawing.Point(209, 9)
        Me.lblFromTo.Name = "lblFromTo"
        Me.lblFromTo.Size = New System.Drawing.Size(24, 23)
        Me.lblFromTo.TabIndex = 6
        Me.lblFromTo.Text = "～"
        Me.lblFromTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uscFrom
        '
        Me.uscFrom.BackColor = System.Drawing.Color.Transparent
        Me.uscFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscFrom.Location = New System.Drawing.Point(4, 4)
        Me.uscFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.uscFrom.Name = "uscFrom"
        Me.uscFrom.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscFrom.Prp_LblFontSize = 12.0!
        Me.uscFrom.Prp_uscEdaValue = "_"
        Me.uscFrom.Prp_VisibleLabel = False
        Me.uscFrom.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscFrom.Size = New System.Drawing.Size(201, 66)
        Me.uscFrom.TabIndex = 0
        '
        'uscTo
        '
        Me.uscTo.BackColor = System.Drawing.Color.Transparent
        Me.uscTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.uscTo.Location = New System.Drawing.Point(243, 5)
        Me.uscTo.Margin = New System.Windows.Forms.Padding(4)
        Me.uscTo.Name = "uscTo"
        Me.uscTo.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.uscTo.Prp_LblFontSize = 12.0!
        Me.uscTo.Prp_uscEdaValue = "_"
        Me.uscTo.Prp_VisibleLabel = False
        Me.uscTo.Prp_VisibleListBtn = ComCalLib.clsEnum.e_visible_pos.visible_btm
        Me.uscTo.Size = New System.Drawing.Size(206, 64)
        Me.uscTo.TabIndex = 1
        '
        'uscShnCodeFromTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscShnCodeFromTo"
        Me.Size = New System.Drawing.Size(588, 73)
        Me.slcPanel.Panel1.ResumeLayout(False)
        Me.slcPanel.Panel2.ResumeLayout(False)
        CType(Me.slcPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.slcPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
