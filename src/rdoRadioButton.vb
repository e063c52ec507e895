' Radio button that can draw a dotted black frame around itself while it has focus. GotFocus and
' LostFocus keep pri_focus current. OnPaint draws the frame after the normal painting, and only
' when both that flag and Prp_BoderLineVisible are true.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class rdoRadioButton
    Inherits System.Windows.Forms.RadioButton

    ''定数定義
    Private Const pri_conBorderLineVisible As Boolean = False  'アクティブ時枠表示プロパティ'
    ''変数定義
    Private pri_focus As Boolean
    Public Sub New()
        Me.pri_focus = False
    End Sub

    Private Sub rdoRadioButton_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
        Me.pri_focus = True
    End Sub

    Private Sub rdoRadioButton_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        Me.pri_focus = False
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaint(pe)


        ' Setting Prp_BoderLineVisible does not repaint, so the frame only appears or goes at the
        ' next paint.
        If Not (_Prp_BorderLineVisible) OrElse Not pri_focus Then Exit Sub

        ' The pen is created inside Try so that Finally disposes of it even if drawing throws. The
        ' frame is drawn 5 pixels narrower and 2 pixels shorter than the control.
        Dim myPen As Pen = Nothing
        Try
            ' Pen オブジェクトを作り、枠の色と幅を指定する。
            myPen = New Pen(Color.Black, 0.5!)

            ' 破線にする
            myPen.DashStyle = DashStyle.Dot
            ' 枠線を描く
            pe.Graphics.DrawRectangle(myPen, 0, 0, Me.Width - 5, Me.Height - 2)
        Finally
            'Pen の破棄
            If Not (myPen Is Nothing) Then myPen.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' フォントサイズ設定
    ''' </summary>
    ''' <param name="prm_Value">フォントサイズ値</param>
    ''' <remarks></remarks>
    Public Sub subSetFontSize(ByVal prm_Value As clsEnum.e_font_size)

        ' The enum's numeric value becomes the size in points, and the family and style are kept.
        Me.Font = New Font(Me.Font.FontFamily, prm_Value, Me.Font.Style)

    End Sub

    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '  ''プロパティー定義 ''
    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''　　変数定義
    Private _Prp_BorderLineVisible As Boolean
    <Description("オプションのみ表示の場合に、フォーカスを設定するかの設定"),
        DefaultValue(pri_conBorderLineVisible)>
    Public Property Prp_BoderLineVisible() As Boolean
        Get
            Return _Prp_BorderLineVisible
        End Get

        Set(ByVal Value As Boolean)
            _Prp_BorderLineVisible = Value
        End Set
    End Property
End Class
