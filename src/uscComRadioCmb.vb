' Combo control whose title depends on a kind setting, with one radio button that disables the
' combo and another that enables it. Prp_CmbKind sets the title through the inherited
' Prp_LblTitle. Prp_FontSize passes one size to this control, the inner pnlRadioCmbGrp and the
' base class, and then lays the control out again.
Imports System.ComponentModel

''' <summary>
''' 業者ユーザーコントロール(Radio)
''' </summary>
Public Class uscComRadioCmb
    Inherits uscComCmb

#Region " MyClassConstants "

    ''' <summary>
    ''' The constructor uses this value, and it matches the DefaultValue on Prp_CmbKind, so a new
    ''' control starts at the designer's default kind.
    ''' </summary>
    Private Const pri_conCmbKind As e_cmb_kind = e_cmb_kind.Kousei      '種類のデフォルト

#End Region

#Region " MyClassFields "

    Private _Prp_CmbKind As e_cmb_kind
    Private _Prp_FontSize As clsEnum.e_font_size

#End Region

#Region " MyEnums "

    Public Enum e_cmb_kind
        Kousei = 1
        Gyousha = 2
    End Enum

#End Region

#Region " 初期処理 "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '変更するのは、コンボボックスの種類のみ。
        Prp_CmbKind = pri_conCmbKind

    End Sub

#End Region

#Region " コントロールイベント "

    Private Sub rdoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoAll.Click

        'すべて
        cmbCom.Enabled = False

    End Sub

    Private Sub rdoKobetsu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoKobetsu.Click

        '個別
        cmbCom.Enabled = True

    End Sub

#End Region

#Region " プロパティ設定 "

    <Description("コンボボックスの種類を取得・設定します。")> _
    <DefaultValue(e_cmb_kind.Kousei)> _
    Public Overloads Property Prp_CmbKind() As e_cmb_kind
        Get
            Return _Prp_CmbKind
        End Get
        Set(ByVal Value As e_cmb_kind)

            '種類ごとの処理
            Dim cmbWidth As Integer
            ' A value outside the two enum members matches no case, so the title stays unchanged,
            ' but the value is still stored.
            Select Case Value
                Case e_cmb_kind.Kousei
                    Prp_LblTitle = "食品構成"
                    cmbWidth = 180
                Case e_cmb_kind.Gyousha
                    Prp_LblTitle = "業  者"
                    cmbWidth = 200
            End Select

            _Prp_CmbKind = Value

            '表示処理
            Me.Invalidate()

        End Set
    End Property

    ''' <summary>
    ''' The designer converts the string form of DefaultValue into the enum member. The setter
    ''' passes the size to the inner group and the base class before it records the field and calls
    ''' subSetBaseSize(0).
    ''' </summary>
    <Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。")> _
    <DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")> _
    Public Overloads Property Prp_FontSize() As clsEnum.e_font_size
        Get
            Return _Prp_FontSize
        End Get
        Set(ByVal Value As clsEnum.e_font_size)

            '共通処理
            subSetFontSize(Value)

            'コンボボックスのサイズをセット
            Me.pnlRadioCmbGrp.Prp_FontSize = Value

            '基本のサイズをセット
            MyBase.Prp_FontSize = Value

            'フィールド記録
            _Prp_FontSize = Value

            '基本レイアウトサイズ設定
            subSetBaseSize(0)

            '再描画
            Me.Invalidate()

        End Set
    End Property


#End Region

End Class
