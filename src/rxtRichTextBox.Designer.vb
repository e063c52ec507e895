Partial Class rxtRichTextBox

    'コンポーネント デザイナで必要です。
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'rxtRichTextBox
        '
        Me.Multiline = False
        Me.ResumeLayout(False)

    End Sub

End Class
