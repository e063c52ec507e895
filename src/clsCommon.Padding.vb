Partial Public Class clsCommon

    ''' <summary>
    ''' 文字埋め
    ''' 処理概要 : 文字列が指定文字数に満たないとき、指定文字で埋める（長い場合はそのまま）
    ''' </summary>
    ''' <param name="prm_str">文字列（Nothing は空文字）</param>
    ''' <param name="prm_len">文字数</param>
    ''' <param name="prm_pad">埋める文字（先頭の1文字）</param>
    ''' <param name="prm_blnRight">True:右側を埋める　False:左側を埋める</param>
    Public Function fncPadding(ByVal prm_str As String, ByVal prm_len As Integer, ByVal prm_pad As String, ByVal prm_blnRight As Boolean) As String
        Dim str As String = If(prm_str, "")
        Return If(prm_blnRight, str.PadRight(prm_len, CChar(prm_pad)), str.PadLeft(prm_len, CChar(prm_pad)))
    End Function

End Class
