' Wraps a single inner combo box (cmbCom) in the titled base panel and forwards loading, data
' binding, selection and events to it. Setting Prp_CmbKind picks a caption and panel width for
' known kinds and passes the kind on, so callers normally set the kind first and then fill the
' list with subSetInit, subSetDataSource or subSetRenban. The selection properties read live from
' the inner combo on Get and push to it on Set. The backing fields are only last-seen copies of
' those values. Focus changes tint the right-hand panel, and the inner combo's two change events
' are raised again as this control's own.
Imports System.ComponentModel

Public Class uscComCmb
    Inherits uscBaseOrg

    ''' <summary>
    ''' イベント送出
    ''' </summary>
    Public Event evtBeforeSelectedIndexChanged(ByRef prm_Cancel As Boolean)
    Public Event evtSelectedIndexChanged()

    '''<summary>ロード時のSELECTEDINDEXCHANGEDイベント抑止フラグ</summary>
    Private pri_blnLoadFlg As Boolean = True
    Private pri_beforeSelectedIdx As Integer = 0

#Region " 定数定義 "
    '''<summary>デフォルト値：コンボボックスの種類</summary>
    Private Const pri_conCmbKind As clsEnum.e_cmb_kind = clsEnum.e_cmb_kind.any

    '''<summary>デフォルト値：選択されている値</summary>
    Private Const pri_conSelectedValue As Integer = 0

    '''<summary>デフォルト値：選択されているINDEX値</summary>
    Private Const pri_conSelectedIndex As Integer = -1

    '''<summary>デフォルト値：コンボボックスのX軸の座標</summary>
    Private Const pri_conCmbLocationX As Integer = 0
#End Region

#Region " インターフェース定義 "
    ''' <summary>コンボボックスの種類</summary>
    Private _Prp_CmbKind As clsEnum.e_cmb_kind

    ''' <summary>選択されている値</summary>
    Private _Prp_SelectedValue As Integer

    ''' <summary>選択されているindex値</summary>
    Private _Prp_SelectedIndex As Integer
#End Region

    ''' <summary>
    ''' Every default below goes through the public property setters, which reach into cmbCom, so
    ''' InitializeComponent has to run first. With the default kind any, the kind setter finds no
    ''' caption and leaves the title and width alone.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        Me.Prp_CmbKind = pri_conCmbKind

        Me.Prp_SelectedValue = pri_conSelectedValue
        Me.Prp_SelectedIndex = pri_conSelectedIndex

        Me.pro_intPadding12 = 1
        Me.pro_intPadding14 = 2

    End Sub

    ''' <summary>
    ''' prm_Cancel is ByRef along the whole chain, so a handler on this control that sets it to True
    ''' writes back into the variable cmbCom passed in; what happens next is decided inside cmbCom.
    ''' </summary>
    Private Sub subBeforeSelectedIndexChanged(ByRef prm_Cancel As Boolean) Handles cmbCom.evtBeforeSelectedIndexChanged
        RaiseEvent evtBeforeSelectedIndexChanged(prm_Cancel)
    End Sub

    Private Sub subSelectedIndexChanged() Handles cmbCom.evtSelectedIndexChanged
        RaiseEvent evtSelectedIndexChanged()
    End Sub

    '''<summary>コンボボックスにフォーカスが入った時の処理</summary>
    Private Sub cmbCombobox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCom.GotFocus
        ' Highlights the panel holding the combo while it has focus; the LostFocus handler below
        ' makes it transparent again.
        Me.slcPanel.Panel2.BackColor = Color.PaleTurquoise
    End Sub

    '''<summary>コンボボックスからフォーカスが外れた時の処理</summary>
    Private Sub cmbCombobox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCom.LostFocus
        Me.slcPanel.Panel2.BackColor = Color.Transparent
    End Sub


    '''<summary>フォント変更処理</summary>
    Protected Overrides Sub subSetFontSize(ByVal prm_value As ComCalLib.clsEnum.e_font_size)
        ' Font changes are handed to the base class routine subSetFontSizeEx.
        subSetFontSizeEx(prm_value)

    End Sub

    ''' <summary>初期処理を行う。</summary>
    ''' <param name="prm_Key">初期取得データのキー情報</param>
    ''' <param name="prm_strSelectKey">初期表示するコンボボックスのKEY(任意)</param>
    ''' <param name="prm_strAllDisp">先頭行に表示する文字列(何も指定ないときは表示しない)</param>
    ''' <param name="prm_strSelectKey2">初期表示するコンボボックスのKEY(任意)</param>
    ''' <param name="prm_strAllDisp2">先頭行に表示する文字列(何も指定ないときは表示しない)</param>
    ''' <remarks></remarks>
    Public Sub subSetInit( _
        ByVal prm_Key As clsShard.srtPrmKey, _
        Optional ByVal prm_strSelectKey As String = "", _
        Optional ByVal prm_strAllDisp As String = "", _
        Optional ByVal prm_strSelectKey2 As String = "", _
        Optional ByVal prm_strAllDisp2 As String = "" _
        )

        ' Only a pass-through: loading and any initial selection happen inside cmbCom, and this
        ' control's backing fields are not updated here.
        Me.cmbCom.subSetInit(prm_Key, prm_strSelectKey, prm_strAllDisp, prm_strSelectKey2, prm_strAllDisp2)


    End Sub

    Public Sub subReload()
        Me.cmbCom.subReload()
    End Sub

    ''' <summary>データソースを設定する。(コード名称)</summary>
    ''' <param name="strValueMember">値固有の列の名前を指定する文字列</param>
    ''' <param name="strDisplayMember">表示する列の名前を指定する文字列</param>
    ''' <param name="dtDataSource">データソース(DATATABLE)</param>
    ''' <remarks></remarks>
    Public Sub subSetDataSource( _
    ByVal strValueMember As String, _
    ByVal strDisplayMember As String, _
    ByVal dtDataSource As DataTable _
    )
        Me.cmbCom.subSetDataSource(strValueMember, strDisplayMember, dtDataSource)

    End Sub

    ''' <summary>データソースを設定する。(連番行)</summary>
    ''' <param name="strValueMember">値固有の列の名前を指定する文字列</param>
    ''' <param name="strDisplayMember">表示する列の名前を指定する文字列</param>
    ''' <param name="intToNo">差込限度となる連番行の件数</param>
    ''' <remarks></remarks>
    Public Sub subSetRenban( _
    ByVal strValueMember As String, _
    ByVal strDisplayMember As String, _
    ByVal intToNo As Integer _
    )
        Me.cmbCom.subSetRenban(strValueMember, strDisplayMember, intToNo)

    End Sub

    Public Function fncGetSelectedText() As String

        Return Me.cmbCom.fncGetSelectedText()
    End Function

    Public Function fncGetItemCount() As Integer
        ' Counts whatever is in the inner list, whether bound rows or added items.
        Return Me.cmbCom.Items.Count
    End Function


    Public Sub subItemClear()
        ' Binding is dropped first because WinForms does not allow changes to Items while
        ' DataSource is set; after this, Items is empty and fncGetItemCount returns 0.
        Me.cmbCom.DataSource = Nothing
        Me.cmbCom.Items.Add(New System.Object)
        Me.cmbCom.Items.Clear()
    End Sub

    ''' <summary>
    ''' キャプションのtooltipを設定します。
    ''' </summary>
    ''' <param name="prm_len">文字数</param>
    ''' <remarks></remarks>
    Public Sub subDispToolTip(Optional ByVal prm_len As Integer = 0)

        Me.cmbCom.subDispToolTip(prm_len)

    End Sub

    ''' <summary>入力値がコンボボックスに存在するか判定する</summary>
    Public Function fncChkValue(ByVal prm_value As Integer) As Boolean
        Return Me.cmbCom.fncChkValue(prm_value)
    End Function

    ''' <summary>
    ''' Unlike the Prp_CmbKind setter, this changes only the kind on cmbCom and the stored value;
    ''' the caption and panel width stay as they were.
    ''' </summary>
    Public Sub subSetCmbKind(ByVal prm_cmb_kind As clsEnum.e_cmb_kind)

        Me.cmbCom.Prp_CmbKind = prm_cmb_kind

        Me._Prp_CmbKind = prm_cmb_kind
        Me.Invalidate()
    End Sub

    ''' <summary>コンボボックスの種類を取得・設定します。</summary>
    <DefaultValue(pri_conCmbKind), _
    Description("コンボボックスの種類を取得・設定します。")> _
    Public Property Prp_CmbKind() As clsEnum.e_cmb_kind
        Get
            Return Me._Prp_CmbKind
        End Get
        Set(ByVal value As clsEnum.e_cmb_kind)

            ' Fallback width for kinds that set a caption but no width; among the listed cases
            ' that is only menu1.
            Dim width As Integer = 50
            Dim text As String = ""

            Select Case value
                Case clsEnum.e_cmb_kind.jiin
                    text = "施　設"
                    width = 460
                Case clsEnum.e_cmb_kind.shisetsu
                    text = "枝　番"
                    width = 150
                Case clsEnum.e_cmb_kind.syokushu
                    text = "食　種"
                    width = 200
                Case clsEnum.e_cmb_kind.time
                    text = "時　間"
                    width = 150

                Case clsEnum.e_cmb_kind.shisetsu2
                    text = "施　設"
                    width = 150
                Case clsEnum.e_cmb_kind.menu1
                    text = "献立原案番号"
                Case clsEnum.e_cmb_kind.shisetsukbn
                    text = "施設区分"
                    width = 100
                Case clsEnum.e_cmb_kind.address
                    text = "都道府県"
                    width = 150
                Case clsEnum.e_cmb_kind.targetdays
                    text = "納品日指定"
                    width = 150
                Case clsEnum.e_cmb_kind.taxkbn
                    text = "課税区分"
                    width = 150
                Case clsEnum.e_cmb_kind.hasyuukbn
                    text = "発注区分"
                    width = 150

                Case clsEnum.e_cmb_kind.menu_no
                    text = "献立番号"
                    width = 70
                Case clsEnum.e_cmb_kind.tani
                    text = "単　位"
                    width = 70
                Case clsEnum.e_cmb_kind.kisyokaisou
                    text = "基礎食品分類"
                    width = 150
                Case clsEnum.e_cmb_kind.gakunen
                    text = "学　年"
                    width = 100
                Case clsEnum.e_cmb_kind.r_moto, clsEnum.e_cmb_kind.ryouri_moto, clsEnum.e_cmb_kind.zg_cyouzai, clsEnum.e_cmb_kind.zg_sinai
                    text = "調理形態大分類"
                    width = 130
                Case clsEnum.e_cmb_kind.r_moto_sub, clsEnum.e_cmb_kind.ryouri_moto_sub, clsEnum.e_cmb_kind.zg_syokuzai, clsEnum.e_cmb_kind.zg_sinai_sub
                    text = "調理形態小分類"
                    width = 130
                Case clsEnum.e_cmb_kind.ryouri_kbn
                    text = "料理区分"
                    width = 150
                Case clsEnum.e_cmb_kind.zairyou_kbn
                    text = "材料区分"
                    width = 70
                Case clsEnum.e_cmb_kind.menu_kbn
                    text = "献立区分"
                    width = 100

                Case clsEnum.e_cmb_kind.kihon_no
                    text = "基本番号"
                    width = 160

            End Select

            ' Kinds not listed, such as the default any, leave text empty, so the current caption
            ' and size are kept rather than blanked.
            If text.Length > 0 Then
                Me.Prp_LblTitle = text
                subSetBaseSize(width)

            End If

            ' The kind is always passed to cmbCom and stored, whether or not a caption was found.
            Me.cmbCom.Prp_CmbKind = value
            Me._Prp_CmbKind = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>選択されている値を取得・設定します。</summary>
    <DefaultValue(pri_conSelectedValue), _
   Description("選択されている値を取得・設定します。")> _
   Public Property Prp_SelectedValue() As Integer
        Get
            ' Reads live from the combo. CInt of Nothing yields 0, so with no selection or no
            ' binding the getter returns 0, the same as the design-time default.
            _Prp_SelectedValue = CInt(cmbCom.SelectedValue)
            Return Me._Prp_SelectedValue
        End Get
        Set(ByVal value As Integer)
            pri_blnLoadFlg = True
            ' The inner combo does the actual selecting; the backing field just records the
            ' requested value.
            Me.cmbCom.Prp_SelectedValue = value

            Me._Prp_SelectedValue = value
            Me.Invalidate()

        End Set
    End Property


    ''' <summary>選択されているINDEX値を取得・設定します。</summary>
    <DefaultValue(pri_conSelectedIndex), _
    Description("選択されているINDEX値を取得・設定します。")> _
    Public Property Prp_SelectedIndex() As Integer
        Get
            ' A standard ComboBox returns -1 when nothing is selected, which matches the default
            ' pri_conSelectedIndex.
            Me._Prp_SelectedIndex = Me.cmbCom.SelectedIndex
            Return Me._Prp_SelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' Goes through the inner combo's own Prp_SelectedIndex rather than setting
            ' SelectedIndex directly.
            Me.cmbCom.Prp_SelectedIndex = value

            Me._Prp_SelectedIndex = value
            Me.Invalidate()

        End Set
    End Property

End Class
