<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscCalender
    Inherits ComCalLib.uscBaseOrgPnl

    'Form overrides dispose to clean up the component list.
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
        Me.spdList = New ComCalLib.uscComList
        Me.pnlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.spdList)
        Me.pnlPanel.Size = New System.Drawing.Size(578, 466)
        '
        'spdList
        '
        Me.spdList.BackColor = System.Drawing.Color.Transparent
        Me.spdList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.Location = New System.Drawing.Point(0, 0)
        Me.spdList.Margin = New System.Windows.Forms.Padding(4)
        Me.spdList.Name = "spdList"
        Me.spdList.Prp_FontSize = ComCalLib.clsEnum.e_font_size.fontsize_12
        Me.spdList.Size = New System.Drawing.Size(578, 466)
        Me.spdList.TabIndex = 1
        '
        'uscCalender
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscCalender"
        Me.Size = New System.Drawing.Size(578, 466)
        Me.pnlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents spdList As ComCalLib.uscComList

End Class
