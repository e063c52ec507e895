' Numeric input box that selects all of its text on entry, ignores the mouse wheel, keeps its
' input field to the left of the spin buttons, and passes its value through clsCommon.fncHasuShori
' when focus leaves. Each Prp_ property keeps its own copy and pushes it to the matching base
' property, so Prp_DecimalPlaces sets both the digits shown and the digits used on focus loss.
' Select-all on a click works through pri_Flag: Enter sets it when a mouse button is held, and the
' next MouseDown selects again and clears it.
Option Explicit On
Option Strict On

Imports System.ComponentModel

Public Class nudNumericUpDown
    Inherits System.Windows.Forms.NumericUpDown

    Public Sub New()
        Pri_Flag = False
        Me.InterceptArrowKeys = False   '上下キーは補足しないがが機能する

        Me.TextAlign = HorizontalAlignment.Right '0.00が右に移動するので表示を右寄せにする　2013/05/22

        '初期値処理 2013/05/10
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable '日本語入力を無効にする

        ' Going through the properties rather than the fields also writes Increment, DecimalPlaces
        ' and ThousandsSeparator on the base control.
        Prp_Increment = 1
        Prp_DecimalPlaces = 0
        Prp_Kanma = False

        Prp_SelectedEvent = True

        Me.ContextMenuStrip = New ContextMenuStrip

        ' Mono の NumericUpDown は入力欄（Controls(1)）を上下ボタン（Controls(0)）の下まで広げるので、右寄せの数字の
        ' 右端がボタンに隠れる（年の欄が「20」だけになる）。入力欄は OnLayout でボタンの左までに置く。
        Me.Controls(1).Dock = DockStyle.None
    End Sub

    Protected Overrides Sub OnLayout(ByVal e As System.Windows.Forms.LayoutEventArgs)
        MyBase.OnLayout(e)
        ' Runs after the base layout so it wins over it: the text box sits at 0,0 with the width
        ' of the space left of the buttons, and its height is kept.
        Me.Controls(1).SetBounds(0, 0, Me.Controls(0).Left, 0, BoundsSpecified.Location Or BoundsSpecified.Width)
    End Sub

    Private Sub subEnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If Me.Enabled = False Then
            Me.BackColor = Color.WhiteSmoke
        Else
            Me.BackColor = Color.White
        End If
    End Sub

    Private Sub nudNumericUpDown_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Enter
        If _Prp_SelectedEvent = True Then
            CType(Me.Controls(1), System.Windows.Forms.TextBox).SelectAll()
            ' When focus came from a click, the flag lets the MouseDown handler repeat the
            ' select-all once.
            If System.Windows.Forms.Control.MouseButtons <> System.Windows.Forms.MouseButtons.None Then Pri_Flag = True
        End If

        ''日本語入力を一度オフにしオン　2013/05/08
        Me.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
    End Sub

    Private Sub nudNumericUpDown_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Dim cmn As New clsCommon
        ' Uses the stored decimal places, so the value is brought to the same digits the box
        ' shows.
        Me.Value = cmn.fncHasuShori(clsEnum.e_hasu_mode.kirisute, Me.Value, _Prp_DecimalPlaces)
    End Sub


    Private Sub TextBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If (_Prp_SelectedEvent = True) AndAlso Pri_Flag = True Then
            CType(Me.Controls(1), System.Windows.Forms.TextBox).SelectAll()
            Pri_Flag = False
        End If
    End Sub

    ''' <summary>
    ''' フォントサイズ設定
    ''' </summary>
    ''' <param name="prm_Value">フォントサイズ値</param>
    ''' <remarks></remarks>
    Public Sub subSetFontSize(ByVal prm_Value As clsEnum.e_font_size)

        ' The enum's numeric value becomes the new size in points, and the family and style are
        ' kept.
        Me.Font = New Font(Me.Font.FontFamily, prm_Value, Me.Font.Style)

    End Sub

    ''' <summary>
    ''' ホイールイベントの無効化
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overloads Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Public Sub subSelectAll()
        CType(Me.Controls(1), System.Windows.Forms.TextBox).SelectAll()
    End Sub
    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '  ''プロパティー定義 ''
    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''　　定数定義
    Private Const pri_conPrp_Kanma As Boolean = False
    Private Const pri_conDecimalPlaces As Integer = 0
    ''' <summary>
    ''' Stored as Single and converted to Decimal when it is pushed to the base Increment.
    ''' </summary>
    Private Const pri_conIncrement As Single = 1
    Private Const pri_conSelectedEvent As Boolean = True
    ''　　変数定義
    Private _Prp_Kanma As Boolean
    Private _Prp_DecimalPlaces As Integer
    Private _Prp_Increment As Single
    Private _Prp_SelectedEvent As Boolean
    Private pri_Flag As Boolean

    <Description("桁区切りを設定します。TRUE=あり,FALSE＝なし"), DefaultValue(pri_conPrp_Kanma)>
    Public Property Prp_Kanma() As Boolean
        Get
            Return _Prp_Kanma
        End Get

        Set
            _Prp_Kanma = value
            ThousandsSeparator = value
        End Set
    End Property

    <Description("少数点を設定"), DefaultValue(pri_conDecimalPlaces)>
    Public Property Prp_DecimalPlaces() As Integer
        Get
            Return _Prp_DecimalPlaces
        End Get
        Set
            _Prp_DecimalPlaces = value
            DecimalPlaces = value
        End Set
    End Property

    <Description("増減値を設定"), DefaultValue(pri_conIncrement)>
    Public Property Prp_Increment() As Single
        Get
            Return _Prp_Increment
        End Get
        Set
            _Prp_Increment = value
            Increment = CType(value, Decimal)
        End Set

    End Property

    <Description("全選択イベントの発生を設定します。TRUE=あり,FALSE＝なし"), DefaultValue(pri_conSelectedEvent)>
    Public Property Prp_SelectedEvent() As Boolean
        Get
            Return _Prp_SelectedEvent
        End Get

        Set
            ' Only the Enter and MouseDown handlers read this flag.
            _Prp_SelectedEvent = value
        End Set
    End Property

End Class
