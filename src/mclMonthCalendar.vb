''' <summary>
''' MonthCalendar subclass whose constructor only calls the base one and adds no behavior.
''' </summary>
Public Class mclMonthCalendar
    Inherits MonthCalendar

#Region "宣言部"

#End Region

#Region "定数定義"

#End Region

#Region "初期処理"
    '*　 引　数：なし
    '*　 機能説明：コンストラクタ
    '*　 備　考：なし
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "イベント処理"
#End Region

End Class
