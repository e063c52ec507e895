' User control whose three buttons fill the end date from the start date, spanning one day, one
' month or one year; a single property shows or hides all three, and the constructor shows them
' once designer setup is done.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class uscComDateFromToSet
    '本体クラス
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Prp_VisibleToSetBtn = pri_conVisibleToSetBtn
    End Sub

    '自クラス定数
    Private Const pri_conVisibleToSetBtn As Boolean = True  '終了日設定ボタンの表示可否初期値

    Private Sub btnToSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToSetM.Click, btnToSetD.Click, btnToSetY.Click
        Dim v_dateWork As DateTime = Me.Prp_FromDate
        ' The clicked button's name picks the span; the start date is read first, so each click
        ' recomputes from the current start.
        Select Case pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn)

            ' The one-day span leaves the end date equal to the start date.
            Case "btnToSetD"   '1日
            Case "btnToSetM"   '1ヶ月
                ' One month minus a day, e.g. a start of 15 January gives an end of 14 February.
                v_dateWork = v_dateWork.AddMonths(1).AddDays(-1)
            Case "btnToSetY"   '1年
                ' One year minus a day, e.g. a start of 1 March gives 28 or 29 February the next
                ' year.
                v_dateWork = v_dateWork.AddYears(1).AddDays(-1)
        End Select
        Me.Prp_ToDate = v_dateWork
    End Sub

    '描画関連------------------------------------------------------
    Private _Prp_VisibleToSetBtn As Boolean '終了日設定ボタンの表示可否
    <Description("終了日設定ボタンの表示／非表示を取得・設定します。")> _
    <DefaultValue(True)> _
    Public Property Prp_VisibleToSetBtn() As Boolean
        Get
            Return _Prp_VisibleToSetBtn
        End Get
        Set(ByVal value As Boolean)
            _Prp_VisibleToSetBtn = value
            Me.btnToSetD.Visible = value
            Me.btnToSetM.Visible = value
            Me.btnToSetY.Visible = value
            Me.Invalidate()
        End Set
    End Property
End Class
