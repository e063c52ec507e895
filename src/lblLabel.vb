''' <summary>
''' Label that adds helpers to move it along one axis while keeping the other coordinate, plus an
''' AutoSize override backed by its own field rather than the base setting. A new AutoSize value is
''' accepted only once the label has a parent. If it is set earlier, the value is dropped and the
''' flag keeps its prior value, which is False at creation.
''' </summary>
Public Class lblLabel
    Inherits System.Windows.Forms.Label
#Region "変数定義"
    Private _AutoSize As Boolean
#End Region

#Region "公開コンストラクタ"
#End Region

#Region "公開メソッド"
    '**************************************************
    '*  ラベルのY軸移動
    '**************************************************
    Public Sub subMoveCtlVcl(prm_y As Integer)
        Me.Location = New Point(Me.Location.X, prm_y)
    End Sub

    '**************************************************
    '*  ラベルのX軸移動
    '**************************************************
    Public Sub subMoveCtlHzn(prm_x As Integer)
        Me.Location = New Point(prm_x, Me.Location.Y)
    End Sub


#End Region

#Region "公開プロパティ"
    ''' <summary>
    ''' 自動サイズ調整フラグ
    ''' </summary>
    ''' <remarks>フラグON時は親が設定されていないと効果がない</remarks>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return _AutoSize
        End Get
        Set(ByVal Value As Boolean)
            If Not IsNothing(Parent) Then
                _AutoSize = Value
            End If
        End Set
    End Property
#End Region

#Region "非公開メソッド"
#End Region

End Class
