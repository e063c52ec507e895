' Builds a Windows Forms button with a fixed size and a vertical gradation background. The
' constructor applies a size preset first, because the gradation bitmap takes its size from the
' button. Setting Prp_ButtonSize runs subCreate, which picks a width and height and locks them
' through MinimumSize and MaximumSize. Setting Prp_GrdEndColor runs subGradation, which paints a
' new bitmap from that colour and BackColor and swaps it into BackgroundImage. subMoveCtlVcl and
' subMoveCtlHzn each move the button along one axis only.
Option Strict On
Option Explicit On
Imports System.ComponentModel

Public Class btnButton
    Inherits System.Windows.Forms.Button

    ''' <summary>
    ''' Size preset applied by the constructor; subCreate maps it to 150 by 45.
    ''' </summary>
    Private Const pri_conButtonSize As clsEnum.e_btn_size = clsEnum.e_btn_size.nomal

    Private _Prp_ButtonSize As clsEnum.e_btn_size                                               'ボタンサイズ
    Private _Prp_GrdEndColor       As System.Drawing.Color                                      'グラデーション終了色
    ''' <summary>
    ''' The gradation bitmap last assigned to BackgroundImage, kept so that subGradation can dispose
    ''' it after assigning a replacement.
    ''' </summary>
    Private _imgGrd As Bitmap

    Public Sub New()
        MyBase.new()
        '==========
        '初期処理
        '==========
        '***** ボタン設定
        Me.Prp_ButtonSize = pri_conButtonSize               'ボタンサイズ
        Me.ImageAlign = ContentAlignment.MiddleLeft         'イメージは左に表示
        ' The property setter already calls subGradation and Invalidate, so the bitmap is built
        ' here and built again on the next line; each rebuild disposes the previous bitmap.
        Me.Prp_GrdEndColor = Color.White                    'グラデーション終了色
        subGradation()                                      '色のグラディエーション化
    End Sub

    ''' <summary>
    ''' 初期処理（ボタンのサイズ設定）
    ''' </summary>
    Private Sub subCreate()
        '***** サイズ決定
        Me.MaximumSize = New Size(0, 0)
        ' MinimumSize and MaximumSize are cleared first so that the Width and Height set below are
        ' not clamped by the size locked on an earlier call.
        Me.MinimumSize = New Size(0, 0)
        ' A value that matches no case leaves the current size unchanged, and that size is then
        ' locked below. The cases cast from 11 to 31 match on the underlying numeric value.
        Select Case _Prp_ButtonSize
            Case clsEnum.e_btn_size.nomal
                Width = 150
                Height = 45
            Case clsEnum.e_btn_size.nomal2
                Width = 220
                Height = 45
            Case clsEnum.e_btn_size.nomal3
                Width = 150
                Height = 30
            Case clsEnum.e_btn_size.nomal4
                Width = 100
                Height = 30
            Case clsEnum.e_btn_size.nomal5
                Width = 100
                Height = 45
            Case clsEnum.e_btn_size.nomal7
                Width = 100
                Height = 25
            Case clsEnum.e_btn_size.nomal6
                Width = 50
                Height = 25
            Case clsEnum.e_btn_size.nomal8
                Width = 50
                Height = 30
            Case clsEnum.e_btn_size.wide
                Width = 120
                Height = 30
            Case clsEnum.e_btn_size.hohei
                Width = 35
                Height = 60
            Case clsEnum.e_btn_size.hohei2
                Width = 25
                Height = 25
            Case CType(11, clsEnum.e_btn_size)
                Me.Width = 120
                Me.Height = 40
            Case CType(12, clsEnum.e_btn_size)
                Me.Width = 100
                Me.Height = 40
            Case CType(13, clsEnum.e_btn_size)
                Me.Width = 80
                Me.Height = 40
            Case CType(14, clsEnum.e_btn_size)
                Me.Width = 120
                Me.Height = 27
            Case CType(15, clsEnum.e_btn_size)
                Me.Width = 70
                Me.Height = 30
            Case clsEnum.e_btn_size.mainButton
                Me.Width = 240
                Me.Height = 45
            Case CType(17, clsEnum.e_btn_size)
                Me.Width = 150
                Me.Height = 40
            Case CType(18, clsEnum.e_btn_size)
                Me.Width = 150
                Me.Height = 25
            Case CType(19, clsEnum.e_btn_size)
                Me.Width = 180
                Me.Height = 50
            Case CType(20, clsEnum.e_btn_size)
                Me.Width = 200
                Me.Height = 30
            Case CType(21, clsEnum.e_btn_size)
                Me.Width = 180
                Me.Height = 27
            Case CType(22, clsEnum.e_btn_size)
                Me.Width = 225
                Me.Height = 32
            Case CType(23, clsEnum.e_btn_size)
                Me.Width = 35
                Me.Height = 28
            Case CType(24, clsEnum.e_btn_size)
                Me.Width = 25
                Me.Height = 28
            Case CType(25, clsEnum.e_btn_size)
                Me.Width = 75
                Me.Height = 27
            Case CType(26, clsEnum.e_btn_size)
                Me.Width = 50
                Me.Height = 22
            Case CType(27, clsEnum.e_btn_size)
                Me.Width = 180
                Me.Height = 30
            Case CType(28, clsEnum.e_btn_size)
                Me.Width = 225
                Me.Height = 30
            Case CType(29, clsEnum.e_btn_size)
                Me.Width = 150
                Me.Height = 27
            Case CType(30, clsEnum.e_btn_size)
                Me.Width = 20
                Me.Height = 20
            Case CType(31, clsEnum.e_btn_size)
                Me.Width = 270
                Me.Height = 30
            End Select

        '***** 決定サイズを設定
        Me.MaximumSize = Me.Size
        ' With MaximumSize and MinimumSize equal, layout and the designer cannot resize the
        ' button; for example, nomal4 fixes it at exactly 100 by 30. The gradation bitmap is not
        ' rebuilt here.
        Me.MinimumSize = Me.Size
    End Sub


    ''' <summary>
    ''' 座標移動（縦）
    ''' </summary>
    ''' <param name="prm_y"></param>
    Public Sub subMoveCtlVcl(ByVal prm_y As Integer)
        ' Only the vertical position changes; X is kept from the current Location.
        Me.Location = New System.Drawing.Point(Me.Location.X, prm_y)
    End Sub

    ''' <summary>
    ''' 座標移動（横）
    ''' </summary>
    ''' <param name="prm_x"></param>
    Public Sub subMoveCtlHzn(ByVal prm_x As Integer)
        Me.Location = New Drawing.Point(prm_x, Me.Location.Y)
    End Sub

    ''' <summary>
    ''' 色のグラディエーション化
    ''' </summary>
    Private Sub subGradation()
        'ボタンイメージを作成
        Dim imgBack As New Bitmap(Me.Width, Me.Height)
        ' The Bitmap needs a positive Width and Height; the constructor sets a 150 by 45 size
        ' before the first call.
        Dim image As Graphics = Graphics.FromImage(imgBack)
        'ブラシにグラデーションブラシをセット
        Dim linearGrBr As New System.Drawing.Drawing2D.LinearGradientBrush( _
        image.VisibleClipBounds, _Prp_GrdEndColor, Me.BackColor, _
        Drawing2D.LinearGradientMode.Vertical)

        '塗りつぶす
        image.FillRectangle(linearGrBr, image.VisibleClipBounds)
        'リソースを解放する
        linearGrBr.Dispose()
        image.Dispose()
        'ボタンの表示イメージを指定
        Dim imgOld As Bitmap = _imgGrd
        ' The new image is assigned before the old one is disposed, so BackgroundImage never
        ' refers to a disposed bitmap.
        Me.BackgroundImage = imgBack
        _imgGrd = imgBack
        If imgOld IsNot Nothing Then imgOld.Dispose()
    End Sub

#Region "プロパティ"
    ''' <summary>
    ''' ボタンサイズ
    ''' </summary>
    <Description("ボタンサイズ"), DefaultValue(0)> _
    Public Property Prp_ButtonSize() As clsEnum.e_btn_size
        Get
            Return _Prp_ButtonSize
        End Get
        Set(ByVal value As clsEnum.e_btn_size)
            ' The field is stored before subCreate runs because subCreate reads the field, not
            ' value.
            _Prp_ButtonSize = value
            subCreate()
        End Set
    End Property

    ''' <summary>
    ''' 背景グラデーション終了色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("背景グラデーション終了色です。")> _
    Public Property Prp_GrdEndColor() As Color
        Get
            Return _Prp_GrdEndColor
        End Get
        Set(ByVal value As Color)
            ' The field is stored first because subGradation reads it; Invalidate then repaints
            ' the button with the new BackgroundImage.
            _Prp_GrdEndColor = value
            'グラデーション再設定
            subGradation()
            'コントロールの再描画
            Me.Invalidate()
        End Set
    End Property
#End Region
End Class
