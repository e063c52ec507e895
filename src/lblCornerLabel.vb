' Draws a label whose background is a rounded rectangle with a separate radius for each corner,
' filled with a vertical gradient between two colors. Once disabled, the label draws its own bold
' caption. OnPaintBackground builds the outline from the four radius properties and fills it with
' Prp_BackColor2 at the top and Prp_BackColor at the bottom; every property setter invalidates, so
' any change repaints. OnEnabledChanged sets a flag that makes OnPaint move Text into a field,
' clear Text and draw the stored caption with size-tuned offsets.
Imports ComCalLib.clsEnum
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class lblCornerLabel
    Inherits lblLabel

#Region "定数定義"

    Private Const pri_conBackColor As String = "Gray"           ' デフォルト背景色
    Private Const pri_conBackColor2 As String = "DarkGray"     ' デフォルト背景色
    Private Const pri_conRadiusTopLeft As Integer = 20          ' デフォルト角度
    Private Const pri_conRadiusTopRight As Integer = 20         ' デフォルト角度
    Private Const pri_conRadiusBottomLeft As Integer = 20       ' デフォルト角度
    Private Const pri_conRadiusBottomRight As Integer = 20       ' デフォルト角度
    Private Const pri_conFontSize As e_font_size = e_font_size.fontsize_12 '規定のフォントサイズ

#End Region

#Region "変数定義"
    ''' <summary>
    ''' Caption kept after OnPaint clears Text, so later paints still have a string to draw.
    ''' </summary>
    Private pri_strTitle As String   ' ラベル

    ''' <summary>
    ''' Set to True on the first disable and never set back in this class, so from then on OnPaint
    ''' draws the caption itself, even after re-enabling.
    ''' </summary>
    Private pri_blnRedrawStr As Boolean     '! 文字の再描画
    ''' <summary>
    ''' Color.Empty here means there is no own color; the getters then fall back to the parent's
    ''' back color, then to the default control color.
    ''' </summary>
    Private _Prp_BackColor As Color
    Private _Prp_BackColor2 As Color
    Private _Prp_RadiusTopLeft As Integer
    Private _Prp_RadiusTopRight As Integer
    Private _Prp_RadiusBottomLeft As Integer
    Private _Prp_RadiusBottomRight As Integer

    Private _Prp_FontSize As e_font_size '! フォントサイズ
#End Region

#Region "初期処理"

    '! コンストラクタ
    Public Sub New()

        MyBase.New()

        Me.pri_blnRedrawStr = False
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None       ' 枠線なし
        Me.TextAlign = ContentAlignment.MiddleCenter                ' 中央
        Me.ForeColor = Color.White                                    ' 文字色
        ' Bold at 12 points; the Prp_FontSize call below replaces this font but keeps Bold.
        Me.Font = New Font(Me.Font.Name, 12, System.Drawing.FontStyle.Bold)                       ' 太文字
        Me.Prp_BackColor = System.Drawing.Color.FromName(pri_conBackColor)        ' 背景色(規定値)
        Me.Prp_BackColor2 = System.Drawing.Color.FromName(pri_conBackColor2)        ' 背景色(グラデーション用)
        Me.Prp_RadiusTopLeft = pri_conRadiusTopLeft            ' 左上角度
        Me.Prp_RadiusTopRight = pri_conRadiusTopRight          ' 右上角度
        Me.Prp_RadiusBottomLeft = pri_conRadiusBottomLeft      ' 左下角度
        Me.Prp_RadiusBottomRight = pri_conRadiusBottomRight    ' 右下角度
        Me.Prp_FontSize = e_font_size.fontsize_12    ' フォントサイズ(規定値)

    End Sub
#End Region

#Region "オーバーライドメソッド"

    Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)

        Dim innerRect As Rectangle
        Dim shouldDrawRadius As Boolean
        Dim path As GraphicsPath

        ' The base background is painted first, and outside the rounded outline it stays visible
        ' behind the corners.
        MyBase.OnPaintBackground(pevent)

        ' Shrinking by one pixel keeps the arcs' right and bottom edges inside the client area; a
        ' 100 by 30 label gives a 99 by 29 rectangle.
        innerRect = Me.ClientRectangle
        innerRect.Width -= 1
        innerRect.Height -= 1
        ' A zero or negative inner size skips every arc and leaves a plain rectangle.
        shouldDrawRadius = (innerRect.Width > 0 AndAlso _
                            innerRect.Height > 0)
        path = New GraphicsPath()
        Try

            path.StartFigure()


            ' Each radius is used as the width and height of the arc's bounding box, clamped
            ' separately to the inner width and height. A value of 20 with an inner height of 15
            ' gives a box 20 wide and 15 tall, so the curve reaches 10 pixels in and 7.5 down.
            If (Me.Prp_RadiusTopRight > 0 AndAlso shouldDrawRadius) Then
                Dim xRadius As Integer = If(Me.Prp_RadiusTopRight > innerRect.Width, innerRect.Width, Me.Prp_RadiusTopRight)
                Dim yRadius As Integer = If(Me.Prp_RadiusTopRight > innerRect.Height, innerRect.Height, Me.Prp_RadiusTopRight)
                ' Corners are added clockwise: top right from 270 degrees, then bottom right,
                ' bottom left and top left, each a 90 degree sweep, so consecutive arcs are joined
                ' by straight edges.
                path.AddArc(innerRect.Right - xRadius, innerRect.Top, xRadius, yRadius, 270, 90)
            Else
                ' Without a radius, a zero-length line at the client corner gives the outline a
                ' sharp point there.
                path.AddLine(Me.ClientRectangle.Right, Me.ClientRectangle.Top, _
                             Me.ClientRectangle.Right, Me.ClientRectangle.Top)
            End If


            If (Me.Prp_RadiusBottomRight > 0 AndAlso shouldDrawRadius) Then
                Dim xRadius As Integer = If(Me.Prp_RadiusBottomRight > innerRect.Width, innerRect.Width, Me.Prp_RadiusBottomRight)
                Dim yRadius As Integer = If(Me.Prp_RadiusBottomRight > innerRect.Height, innerRect.Height, Me.Prp_RadiusBottomRight)
                path.AddArc(innerRect.Right - xRadius, innerRect.Bottom - yRadius, xRadius, yRadius, 0, 90)
            Else
                path.AddLine(Me.ClientRectangle.Right, Me.ClientRectangle.Bottom, _
                             Me.ClientRectangle.Right, Me.ClientRectangle.Bottom)
            End If


            If (Me.Prp_RadiusBottomLeft > 0 AndAlso shouldDrawRadius) Then
                Dim xRadius As Integer = If(Me.Prp_RadiusBottomLeft > innerRect.Width, innerRect.Width, Me.Prp_RadiusBottomLeft)
                Dim yRadius As Integer = If(Me.Prp_RadiusBottomLeft > innerRect.Height, innerRect.Height, Me.Prp_RadiusBottomLeft)
                path.AddArc(innerRect.Left, innerRect.Bottom - yRadius, xRadius, yRadius, 90, 90)
            Else
                path.AddLine(Me.ClientRectangle.Left, Me.ClientRectangle.Bottom, _
                             Me.ClientRectangle.Left, Me.ClientRectangle.Bottom)
            End If

            If (Me.Prp_RadiusTopLeft > 0 AndAlso shouldDrawRadius) Then
                Dim xRadius As Integer = If(Me.Prp_RadiusTopLeft > innerRect.Width, innerRect.Width, Me.Prp_RadiusTopLeft)
                Dim yRadius As Integer = If(Me.Prp_RadiusTopLeft > innerRect.Height, innerRect.Height, Me.Prp_RadiusTopLeft)
                path.AddArc(innerRect.Left, innerRect.Top, xRadius, yRadius, 180, 90)
            Else
                path.AddLine(Me.ClientRectangle.Left, Me.ClientRectangle.Top, _
                             Me.ClientRectangle.Left, Me.ClientRectangle.Top)
            End If

            ' Closing the figure draws the top edge from the last corner back to the first.
            path.CloseFigure()

            ' Anti-aliasing is used only when arcs may be drawn, and it is put back to default
            ' after the fill so later drawing on the same Graphics is unaffected.
            If (shouldDrawRadius) Then
                pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            End If

            ' Vertical gradient over the whole client area, with Prp_BackColor2 at the top and
            ' Prp_BackColor at the bottom; by default that is DarkGray to Gray.
            Using brush As New LinearGradientBrush(Me.ClientRectangle, Me.Prp_BackColor2, Me.Prp_BackColor, LinearGradientMode.Vertical)
                pevent.Graphics.FillPath(brush, path)
            End Using

            If (shouldDrawRadius) Then
                ' 戻す
                pevent.Graphics.SmoothingMode = SmoothingMode.Default
            End If
        Finally
            If (path IsNot Nothing) Then
                path.Dispose()
            End If
        End Try

    End Sub


    Protected Overrides Sub OnEnabledChanged(e As System.EventArgs)

        MyBase.OnEnabledChanged(e)
        ' Only disabling sets the flag; enabling just repaints.
        If Not Me.Enabled Then
            Me.pri_blnRedrawStr = True
        End If
        Me.Invalidate()

    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If Me.pri_blnRedrawStr Then
            Dim msgBrush As SolidBrush = New SolidBrush(Me.ForeColor)
            Dim stringFormat As StringFormat = New StringFormat()
            Dim newfont As Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold)
            ' Center alignment makes msgX the caption's middle, and msgY places one line of text
            ' vertically centered.
            Dim msgX As Single = CSng(Me.Width / 2)
            Dim msgY As Single = CSng((Me.Height - Me.FontHeight) / 2)
            stringFormat.Alignment = StringAlignment.Center

            ' Font sizes 10, 12 and 14 get small size or offset tweaks; any other size uses the
            ' plain bold font at the computed center.
            Select Case Me.Font.Size
                Case 10
                    newfont.Dispose()
                    newfont = New Font(Me.Font.Name, Me.Font.Size + 0.9F, FontStyle.Bold)
                    msgX = msgX + -2
                    msgY = msgY + -1
                Case 12

                    newfont.Dispose()
                    newfont = New Font(Me.Font.Name, Me.Font.Size + 0.35F, FontStyle.Bold)
                    msgX = msgX + 1
                    msgY = msgY + 0
                Case 14
                    msgX = msgX + 0
                    msgY = msgY + -1
            End Select

            stringFormat.Alignment = StringAlignment.Center
            ' Text is moved into the field and cleared so the base paint no longer draws it. Later
            ' paints see empty Text and reuse the stored caption, while a newly set Text replaces
            ' it on the next paint.
            If Me.Text.Length > 0 Then
                Me.pri_strTitle = Me.Text
            End If
            Me.Text = ""
            e.Graphics.DrawString(Me.pri_strTitle, newfont, msgBrush, msgX, msgY, stringFormat)

            msgBrush.Dispose()
            newfont.Dispose()
            stringFormat.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Resetting stores Color.Empty, so both gradient colors fall back to the parent's back color.
    ''' </summary>
    Public Overrides Sub ResetBackColor()
        Me.Prp_BackColor = Color.Empty
    End Sub
    ''' <summary>
    ''' True only when an own first color is stored.
    ''' </summary>
    Private Function ShouldSerializeBackColor() As Boolean

        Return Me._Prp_BackColor <> Color.Empty

    End Function
#End Region
#Region "プロパティ定義"

    ''' <summary>
    ''' バックカラーの設定・透明
    ''' </summary>
    <Description("バックカラーの設定・透明")> _
    <DefaultValue(GetType(System.Drawing.Color), pri_conBackColor)> _
    Public Overloads Property Prp_BackColor() As System.Drawing.Color

        Get

            ' Returns the stored color first, then the parent's back color, then the default
            ' control color.
            If Me._Prp_BackColor <> Color.Empty Then
                Return Me._Prp_BackColor
            End If

            If Me.Parent IsNot Nothing Then
                Return Me.Parent.BackColor
            End If

            Return Control.DefaultBackColor

        End Get


        Set(ByVal Value As System.Drawing.Color)

            Me._Prp_BackColor = Value
            Invalidate()

        End Set

    End Property
    ''' <summary>
    ''' バックカラーの設定・透明
    ''' </summary>
    <Description("バックカラーの設定・透明")> _
    <DefaultValue(GetType(System.Drawing.Color), pri_conBackColor2)> _
    Public Property Prp_BackColor2() As System.Drawing.Color

        Get

            ' The test is on the first stored color, so while that is Empty this getter ignores
            ' the stored second color and the gradient becomes one flat color.
            If Me._Prp_BackColor <> Color.Empty Then
                Return Me._Prp_BackColor2
            End If

            If Me.Parent IsNot Nothing Then
                Return Me.Parent.BackColor
            End If

            Return Control.DefaultBackColor

        End Get


        Set(ByVal Value As System.Drawing.Color)

            Me._Prp_BackColor2 = Value
            Invalidate()

        End Set

    End Property
    ''' <summary>
    ''' コントロールの左上の角の半径を取得または設定します。
    ''' </summary>
    <DefaultValue(pri_conRadiusTopLeft)> _
    <Category("表示")> _
    <Description("コントロールの左上の角の半径を取得または設定します。")> _
    Public Property Prp_RadiusTopLeft() As Integer
        Get
            Return Me._Prp_RadiusTopLeft
        End Get
        Set(ByVal value As Integer)
            ' No range check here: zero or negative gives a sharp corner, and values larger than
            ' the inner size are clamped when painting.
            Me._Prp_RadiusTopLeft = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' コントロールの右上の角の半径を取得または設定します。
    ''' </summary>
    <Description("コントロールの右上の角の半径を取得または設定します。")> _
    <DefaultValue(pri_conRadiusTopRight)> _
    <Category("表示")> _
    Public Property Prp_RadiusTopRight() As Integer
        Get
            Return Me._Prp_RadiusTopRight
        End Get
        Set(ByVal value As Integer)
            Me._Prp_RadiusTopRight = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' コントロールの左下の角の半径を取得または設定します。
    ''' </summary>
    <DefaultValue(pri_conRadiusBottomLeft)> _
        <Category("表示")> _
        <Description("コントロールの左下の角の半径を取得または設定します。")> _
        Public Property Prp_RadiusBottomLeft() As Integer
        Get
            Return Me._Prp_RadiusBottomLeft
        End Get
        Set(ByVal value As Integer)
            Me._Prp_RadiusBottomLeft = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' コントロールの右下の角の半径を取得または設定します。
    ''' </summary>
    <Category("表示")> _
        <DefaultValue(pri_conRadiusBottomRight)> _
        <Description("コントロールの右下の角の半径を取得または設定します。")> _
        Public Property Prp_RadiusBottomRight() As Integer
        Get
            Return Me._Prp_RadiusBottomRight
        End Get
        Set(ByVal value As Integer)
            Me._Prp_RadiusBottomRight = value
            Invalidate()

        End Set
    End Property

    ''' <summary>
    ''' フォントサイズを取得・設定します。
    ''' </summary>
    <Description("フォントサイズを取得・設定します。")> _
    <DefaultValue(GetType(e_font_size), "fontsize_12")> _
    Public Property Prp_FontSize() As e_font_size

        Get

            Return _Prp_FontSize

        End Get


        Set(ByVal Value As e_font_size)

            '  必ずSet時にフォントを再設定する。それ以外でプロパティからフォント変更しない。(注意：弊害あり)
            Me.Font = New System.Drawing.Font("ＭＳ ゴシック", Value, Font.Style Or FontStyle.Bold)

            ' The enum value is passed as the em size, and Font.Style Or Bold keeps any existing
            ' style; OnPaint's size cases compare against the resulting Font.Size.
            _Prp_FontSize = Value
            Invalidate()
        End Set
    End Property
#End Region

End Class
