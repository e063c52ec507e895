Imports System.ComponentModel
''' <summary>
''' フォントサイズ12のタイトル付きコントロールの基底。
''' uscBaseOrg のタイトル(lblTitle)の右側(slcPanel.Panel2)に、派生側が部品を載せる pnlMain を持ちます。
''' </summary>
Public Class uscComBase12
    Inherits uscBaseOrg

    ''' <summary>
    ''' Fills the right pane of slcPanel, beside the title, and derived controls add their parts to
    ''' it.
    ''' </summary>
    Protected WithEvents pnlMain As pnlPanel

#Region "コンストラクタ"
    Public Sub New()
        MyBase.New()
        '派生側のデザイナーより先に部品パネルを作成
        pnlMain = New pnlPanel
        With pnlMain
            .Dock = DockStyle.Fill
            .Name = "pnlMain"
            ' Copies the font size at construction. Later changes reach the panel through
            ' subOvrSetFontSize.
            .Prp_FontSize = Me.Prp_FontSize
        End With
        Me.slcPanel.Panel2.Controls.Add(pnlMain)
    End Sub
#End Region

#Region "プロパティ項目の設定"
    '================================================================================
    '   機能        ：タイトルと部品の間隔を取得・設定します。
    '   備考        ：・
    '================================================================================
    <Description("タイトルと部品の間隔を取得・設定します。"), DefaultValue(4)> _
    Public Property Prp_SpaceWidth() As Integer
        Get
            Return Me.slcPanel.SplitterWidth
        End Get
        Set(ByVal value As Integer)
            ' Values below 1 are raised to 1, so 0 or a negative width gives a 1 pixel gap.
            ' Invalidate repaints the new spacing.
            Me.slcPanel.SplitterWidth = Math.Max(1, value)
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region "フォントサイズの設定"
    Protected Overrides Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        ' The base size is applied first, then the overridable hook. Overrides should call MyBase
        ' so that pnlMain keeps the same size.
        MyBase.subSetFontSize(prm_value)
        subOvrSetFontSize(prm_value)
    End Sub

    '================================================================================
    '   機能        ：フォントサイズ変更(派生側で部品毎の変更を追加)
    '   引数        ：prm_font_size     フォントサイズ列挙体
    '================================================================================
    Protected Overridable Sub subOvrSetFontSize(ByVal prm_font_size As clsEnum.e_font_size)
        ' The Nothing check covers a font size that is set before the constructor has created
        ' pnlMain.
        If pnlMain IsNot Nothing Then pnlMain.Prp_FontSize = prm_font_size
    End Sub
#End Region

End Class
