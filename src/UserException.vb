''' <summary>
''' ユーザー定義例外
''' 処理概要 : 利用者に知らせ済み、または知らせるだけの中断を表す（メッセージ・アイコン・コードを持つ）
''' </summary>
Public Class UserException
    Inherits Exception

    ''' <summary>
    ''' The icon the message is shown with. The default is Exclamation.
    ''' </summary>
    Private pri_icon As MessageBoxIcon
    ''' <summary>
    ''' A caller-defined code. It is -1 when none is given.
    ''' </summary>
    Private pri_code As Integer

    ''' <summary>コンストラクタ</summary>
    ''' <param name="prm_msg">メッセージ</param>
    ''' <param name="prm_icon">表示アイコン</param>
    ''' <param name="prm_code">コード（既定 -1）</param>
    Public Sub New(ByVal prm_msg As String, Optional ByVal prm_icon As MessageBoxIcon = MessageBoxIcon.Exclamation, Optional ByVal prm_code As Integer = -1)
        MyBase.New(prm_msg)
        pri_icon = prm_icon
        pri_code = prm_code
    End Sub

    ''' <summary>表示アイコン取得</summary>
    Public Function fncGetIcon() As MessageBoxIcon
        ' Returns the icon fixed at construction.
        Return pri_icon
    End Function

    ''' <summary>コード取得</summary>
    Public Function fncGetCode() As Integer
        ' Returns the code fixed at construction, which is -1 by default.
        Return pri_code
    End Function
End Class
