''' <summary>
''' フォントサイズ12のタイトルなしコントロールの基底。派生側が部品を直接載せます。
''' </summary>
Public Class uscComBaseNoTitle12
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        ' Fixed 12-point font, with a transparent background that shows the parent behind it.
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.BackColor = System.Drawing.Color.Transparent
    End Sub

End Class
