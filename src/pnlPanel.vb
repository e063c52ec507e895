' Panel whose font is set from a size enum in one fixed family, plus helpers that move it along
' one axis. The constructor applies fontsize_12 through Prp_FontSize, so the font is replaced at
' construction, and each later set rebuilds the font and repaints.
Option Explicit On
Option Strict On
Imports System.ComponentModel

Public Class pnlPanel
    Inherits System.Windows.Forms.Panel

    Private WS_EX_COMPOSITED As Int32

#Region "－－定数定義－－"
    Const pri_conFontSize As clsEnum.e_font_size = clsEnum.e_font_size.fontsize_12 'フォントサイズ
#End Region

    Public Sub New()

        WS_EX_COMPOSITED = &H2000000
        Prp_FontSize = clsEnum.e_font_size.fontsize_12
    End Sub

    ''' <summary>
    ''' Y軸移動
    ''' </summary>
    ''' <param name="prm_y"></param>
    ''' <remarks></remarks>
    Public Sub subMoveCtlVcl(prm_y As Integer)
        ' Keeps X and replaces only Y; subMoveCtlHzn does the reverse.
        Me.Location = New Point(Me.Location.X, prm_y)
    End Sub
    ''' <summary>
    ''' X軸移動
    ''' </summary>
    ''' <param name="prm_x"></param>
    ''' <remarks></remarks>
    Public Sub subMoveCtlHzn(prm_x As Integer)
        Me.Location = New Point(prm_x, Me.Location.Y)
    End Sub

#Region "－－プロパティ定義－－"
    '▼▼▼プロパティー定義

    ''' <summary>フォントサイズ</summary>
    <Description("フォントサイズを取得・設定します。")>
    <DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")>
    Public Property Prp_FontSize() As clsEnum.e_font_size
        Get
            Return _Prp_FontSize
        End Get
        Set(value As clsEnum.e_font_size)
            ' The enum's numeric value is the size in points, and the family name is always the
            ' same.
            Me.Font = New Font("ＭＳ ゴシック", CType(value, Single))
            _Prp_FontSize = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_FontSize As clsEnum.e_font_size

    '▲▲▲プロパティー定義
#End Region
End Class
