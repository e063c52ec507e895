' A button built on btnButton whose look follows Prp_Selected: True paints BackColor and the
' gradient end colour from Prp_SelColor through clsShard.fncGetColor, and False paints Linen
' fading to White. A click is re-raised as EvtToggleBtn_Click, and the selected state changes only
' when Prp_Selected is set.
Option Explicit On
Option Strict On

Imports System.ComponentModel

Public Class tbnToggleBtn
    Inherits btnButton

#Region "宣言部"
    Private Const pri_conSelected As Boolean = False
    Private Const pri_conSelColor As clsEnum.e_color = clsEnum.e_color.btn_sel

#End Region

#Region "イベント"
    Public Event EvtToggleBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "コンストラクタ"

    Public Sub New()
        MyBase.New()
        ' Prp_Selected is set before Prp_SelColor; with the default False its setter does not read
        ' the colour.
        Me.Prp_Selected = pri_conSelected
        Me.Prp_SelColor = pri_conSelColor

    End Sub

#End Region

#Region "クラス内部処理"

    Private Sub tbnToggleBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        RaiseEvent EvtToggleBtn_Click(sender, e)
    End Sub

#End Region

#Region "クラス外部処理"

    ' 選択されているか
    ' Trueの場合選択色、Falseの場合Linen色で描画
    ' 選択時色(グラデーションの終了色
    ' Prp_Selectedから設定されます
    Private _Prp_Selected As Boolean
    <DefaultValue(False)> _
    <Description("ボタン選択状態を取得・設定します。")> _
    Public Property Prp_Selected() As Boolean
        Get
            Return Me._Prp_Selected
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me.BackColor = clsShard.fncGetColor(Me._Prp_Color)
                Me.Prp_GrdEndColor = Me.BackColor
            Else
                Me.BackColor = Color.Linen
                Me.Prp_GrdEndColor = Color.White
            End If

            Me._Prp_Selected = Value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_Color As clsEnum.e_color
    <DefaultValue(pri_conSelColor)> _
    <Description("ボタン選択色を取得・設定します。")> _
    Public Property Prp_SelColor() As clsEnum.e_color
        Get
            Return Me._Prp_Color
        End Get
        Set(ByVal Value As clsEnum.e_color)
            ' Changing the colour only repaints; a selected button shows the new colour only after
            ' Prp_Selected is set again.
            Me._Prp_Color = Value
            Me.Invalidate()
        End Set
    End Property

#End Region


End Class
