' A flow layout panel whose font changes only through Prp_FontSize. Each set builds a new MS
' Gothic font with the enum value as its em size, stores the value and repaints. The constructor
' goes through the property, so the default font is applied at creation rather than only recorded.
Imports ComCalLib.clsEnum
Imports System.ComponentModel
<DesignerAttribute("System.Windows.Forms.Design.PanelDesigner, System.Design")> _
Public Class flpFlowLayoutPanel
Inherits System.Windows.Forms.FlowLayoutPanel


#Region "定数定義"

Private Const pri_conFontSize As e_font_size = e_font_size.fontsize_12 '規定のフォントサイズ

#End Region

#Region "変数定義"
Private _Prp_FontSize As e_font_size '! フォントサイズ
#End Region

#Region "初期処理"

'! コンストラクタ
Public Sub New()

    Me.Prp_FontSize = e_font_size.fontsize_12    ' フォントサイズ(規定値)
End Sub
#End Region

#Region "プロパティ定義"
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
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", Value)

        _Prp_FontSize = Value
        Invalidate()
    End Set
End Property
#End Region

End Class
