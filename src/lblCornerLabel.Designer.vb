Partial Class lblCornerLabel

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'lblCornerLabel
        '
        Me.BackColor = System.Drawing.Color.Gray
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ResumeLayout(False)

    End Sub

End Class
