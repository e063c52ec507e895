''' <summary>
''' 印刷中断例外
''' 処理概要 : 印刷処理をメッセージなしで終わらせる
''' </summary>
Public Class PrintException
    Inherits Exception

    ''' <summary>コンストラクタ</summary>
    Public Sub New()
        MyBase.New("印刷を中断しました。")
    End Sub
End Class
