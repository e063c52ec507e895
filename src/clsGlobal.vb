''' <summary>
''' 共通定数
''' </summary>
Public Class clsGlobal
    ''' <summary>食品構成グラフのタイトル</summary>
    Public Const c_strTtlHed As String = "食品構成グラフ"
End Class
