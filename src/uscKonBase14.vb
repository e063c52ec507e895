''' <summary>
''' Runs designer initialization, then applies the fontsize_14 setting through subOvrSetFontSize.
''' </summary>
Public Class uscKonBase14

    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Call Me.subOvrSetFontSize(clsEnum.e_font_size.fontsize_14)

    End Sub

End Class
