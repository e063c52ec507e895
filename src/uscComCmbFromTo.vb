' Puts a From combo and a To combo side by side under one caption so that a range can be picked.
' Both combos share the same kind, data and width. Prp_CmbKind sets the caption and layout, the
' loading methods fill both lists, and fncChkInputData and fncChkItemCount check the range before
' a caller uses it. Selection changes from either combo are raised as one event, but only after
' subSetInit has finished and turned off pri_blnLoadFlg. Value and index properties come in F and
' T pairs that read live from their combo.
Imports System.ComponentModel

Public Class uscComCmbFromTo
    Inherits uscBaseOrg

    ''' <summary>
    ''' イベント送出
    ''' </summary>
    Public Event evtSelectedIndexChanged()

    '''<summary>ロード時のSELECTEDINDEXCHANGEDイベント抑止フラグ</summary>
    Private pri_blnLoadFlg As Boolean = True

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
    Private _Prp_SelectedValueF As Integer
    Private _Prp_SelectedValueT As Integer

    ''' <summary>選択されているindex値</summary>
    Private _Prp_SelectedIndexF As Integer
    Private _Prp_SelectedIndexT As Integer
#End Region

    ''' <summary>
    ''' Defaults go through the property setters, which touch both inner combos, so
    ''' InitializeComponent has to run first. With kind any the kind setter still assigns an empty
    ''' caption and the default width of 230.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        Me.Prp_CmbKind = pri_conCmbKind

        Me.Prp_SelectedValueF = pri_conSelectedValue
        Me.Prp_SelectedValueT = pri_conSelectedValue

        Me.Prp_SelectedIndexF = pri_conSelectedIndex
        Me.Prp_SelectedIndexT = pri_conSelectedIndex

        Me.pro_intPadding12 = 1
        Me.pro_intPadding14 = 2

    End Sub

    ''' <summary>
    ''' One handler serves both combos, so a caller receives a single evtSelectedIndexChanged
    ''' without knowing which end changed.
    ''' </summary>
    Private Sub cmbCom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbComF.SelectedIndexChanged, cmbComT.SelectedIndexChanged
        ' pri_blnLoadFlg starts True and only subSetInit sets it to False. Until then no event is
        ' raised, including during the loads done inside subSetInit and any subSetDataSource or
        ' subSetRenban call made before it.
        If pri_blnLoadFlg = False Then
            RaiseEvent evtSelectedIndexChanged()
        End If
    End Sub

    '''<summary>コンボボックスにフォーカスが入った時の処理</summary>
    Private Sub cmbCom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbComF.GotFocus, cmbComT.GotFocus
        ' Focus on either combo tints the one shared right-hand panel.
        Me.slcPanel.Panel2.BackColor = Color.PaleTurquoise
    End Sub

    '''<summary>コンボボックスからフォーカスが外れた時の処理</summary>
    Private Sub cmbCom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbComF.LostFocus, cmbComT.LostFocus
        Me.slcPanel.Panel2.BackColor = Color.Transparent
    End Sub

    '''<summary>フォント変更処理</summary>
    Protected Overrides Sub subSetFontSize(ByVal prm_value As ComCalLib.clsEnum.e_font_size)
        subSetFontSizeEx(prm_value)
    End Sub

    ''' <summary>初期処理を行う。</summary>
    ''' <param name="prm_Key">初期取得データのキー情報</param>
    ''' <param name="prm_strSelectKey">初期表示するコンボボックスのKEY(任意)</param>
    ''' <param name="prm_strAllDisp">先頭行に表示する文字列(何も指定ないときは表示しない)</param>
    ''' <remarks></remarks>
    Public Sub subSetInit( _
    ByVal prm_Key As clsShard.srtPrmKey, _
    Optional ByVal prm_strSelectKey As String = "" _
    , Optional ByVal prm_strAllDisp As String = "" _
    )
        ' Both ends load with the same key and top-row text; the second key and text pair is
        ' passed as empty for both.
        Me.cmbComF.subSetInit(prm_Key, prm_strSelectKey, prm_strAllDisp, "", "")
        Me.cmbComT.subSetInit(prm_Key, prm_strSelectKey, prm_strAllDisp, "", "")
        ' The To end then moves to its last item, so after init the range spans the whole list,
        ' from the From end's initial selection to the last entry.
        Me.cmbComT.subSelectedLastItem()

        ' Cleared only at the end so the selections made while loading above are not reported.
        pri_blnLoadFlg = False
    End Sub

    ''' <summary>データソースを設定する。(コード名称)</summary>
    ''' <param name="strValueMember">値固有の列の名前を指定する文字列</param>
    ''' <param name="strDisplayMember">表示する列の名前を指定する文字列</param>
    ''' <param name="dtDataSource">データソース(DATATABLE)</param>
    ''' <remarks></remarks>
    Public Sub subSetDataSource( _
    ByVal strValueMember As String, _
    ByVal strDisplayMember As String, _
    ByVal dtDataSource As DataTable)

        Me.cmbComF.ValueMember = strValueMember
        Me.cmbComF.DisplayMember = strDisplayMember
        Me.cmbComF.DataSource = dtDataSource

        ' Both combos bind the same DataTable. Without a separate BindingContext they would share
        ' one CurrencyManager, and picking an item in one would move the other.
        Me.cmbComT.BindingContext = New BindingContext()
        Me.cmbComT.ValueMember = strValueMember
        Me.cmbComT.DisplayMember = strDisplayMember
        Me.cmbComT.DataSource = dtDataSource

    End Sub

    ''' <summary>データソースを設定する。(連番行)</summary>
    ''' <param name="strValueMember">値固有の列の名前を指定する文字列</param>
    ''' <param name="strDisplayMember">表示する列の名前を指定する文字列</param>
    ''' <param name="intToNo">差込限度となる連番行の件数</param>
    ''' <remarks></remarks>
    Public Sub subSetRenban( _
    ByVal strValueMember As String, _
    ByVal strDisplayMember As String, _
    ByVal intToNo As Integer)

        Dim dtbl As New DataTable
        ' The display column is typed String, so i is stored as text there while the value column
        ' keeps the number.
        dtbl.Columns.Add(strValueMember, GetType(Integer))
        dtbl.Columns.Add(strDisplayMember, GetType(String))

        ' Example: intToNo 3 gives the rows 1/"1", 2/"2" and 3/"3". Zero or less gives an empty
        ' table, which fncChkItemCount then rejects.
        For i As Integer = 1 To intToNo
            dtbl.Rows.Add(New Object() {i, i})
        Next

        Call subSetDataSource(strValueMember, strDisplayMember, dtbl)

    End Sub

    Public Function fncChkInputData(ByVal prm_title As String) As Boolean

        ' The result starts as False so that the early Exit Function reports failure.
        fncChkInputData = False

        ' Compares the live selected values; equal ends pass, and an end with no selection reads
        ' as 0. Example: From 5 and To 3 shows the range message and returns False.
        If Me.Prp_SelectedValueF > Me.Prp_SelectedValueT Then
            clsShard.fncShowMessage( _
                clsEnum.e_msg_no.w_ng_range, _
                prm_title, _
                "", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Error, _
                MessageBoxDefaultButton.Button1, "", False)

            Exit Function
        End If


        Return True
    End Function

    Public Function fncChkItemCount(ByVal prm_title As String) As Boolean

        fncChkItemCount = False

        ' Fails when either end has no items, for example when nothing has been loaded yet.
        If Me.cmbComF.fncGetItemCount() = 0 Or Me.cmbComT.fncGetItemCount() = 0 Then
            Dim strItemName As String = Me.Prp_LblTitle
            strItemName = strItemName.Replace(" ", "")
            strItemName = strItemName.Replace("　", "")
            clsShard.fncShowMessage( _
                clsEnum.e_msg_no.w_no_save, _
                prm_title, _
                "", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Error, _
                MessageBoxDefaultButton.Button1, strItemName, False)

            Exit Function
        End If


        Return True
    End Function

    Public Function fncGetSelectedTextF() As String
        ' Returns the displayed text of the From combo, not its value.
        Return Me.cmbComF.Text
    End Function

    Public Function fncGetSelectedTextT() As String
        Return Me.cmbComT.Text
    End Function

    Public Sub subSetBackColor(ByVal prm_bk_color As Color)
        ' Only the label between the two combos is recoloured.
        Me.lblFromTo.BackColor = prm_bk_color
    End Sub

    Private Sub subSetWidth(ByVal prm_intCtrlWidth As Integer)

        Dim intPanelHeight As Integer = (If(Me.Prp_FontSize = clsEnum.e_font_size.fontsize_12, _
        Me.pro_intRowHeight12, Me.pro_intRowHeight14) + Me.slcPanel.Panel1.Padding.Top)

        ' The To combo takes the From combo's height so that both boxes line up.
        Me.cmbComF.Size = New Size(prm_intCtrlWidth, Me.cmbComF.Height)
        Me.cmbComT.Size = New Size(prm_intCtrlWidth, Me.cmbComF.Height)

        ' Example with the default width 230: the label moves to 231, the To combo to 273, and the
        ' base size is set to 2 × 230 + 30 = 490.
        Me.lblFromTo.subMoveCtlHzn(prm_intCtrlWidth + 1)
        Me.cmbComT.subMoveCtlHzn(prm_intCtrlWidth + 1 + 42)

        Dim intPanelWidth As Integer = prm_intCtrlWidth * 2 + 30
        Me.subSetBaseSize(intPanelWidth)

    End Sub

    ''' <summary>コンボボックスの種類を取得・設定します。</summary>
    <DefaultValue(pri_conCmbKind), _
    Description("コンボボックスの種類を取得・設定します。")> _
Public Property Prp_CmbKind() As clsEnum.e_cmb_kind
        Get
            Return Me._Prp_CmbKind
        End Get
        Set(ByVal value As clsEnum.e_cmb_kind)

            ' Default width for every kind except gyousha, which uses 268.
            Dim width As Integer = 230
            Dim text As String = ""

            Select Case value
                Case clsEnum.e_cmb_kind.gakkou

                    text = "学　校"
                Case clsEnum.e_cmb_kind.gyousha
                    text = "業　者"
                    width = 268
                Case clsEnum.e_cmb_kind.syokuhin
                    text = "食品構成"
                Case clsEnum.e_cmb_kind.siharai

                    text = "支払分類"
                Case clsEnum.e_cmb_kind.ryori_keitai
                    text = "調理形態"
            End Select

            ' Unlike the single combo, the caption is always assigned here, so an unlisted kind
            ' such as any leaves it blank.
            Me.Prp_LblTitle = text
            subSetWidth(width)

            ' Both ends always get the same kind.
            Me.cmbComF.Prp_CmbKind = value
            Me.cmbComT.Prp_CmbKind = value
            Me._Prp_CmbKind = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>開始に選択されている値を取得・設定します。</summary>
    <DefaultValue(pri_conSelectedValue), _
   Description("開始に選択されている値を取得・設定します。")> _
   Public Property Prp_SelectedValueF() As Integer
        Get
            ' CInt of Nothing is 0, so an unselected From end reads as 0; fncChkInputData compares
            ' through this getter.
            _Prp_SelectedValueF = CInt(cmbComF.SelectedValue)
            Return Me._Prp_SelectedValueF
        End Get
        Set(ByVal value As Integer)
            Me.cmbComF.Prp_SelectedValue = value

            Me._Prp_SelectedValueF = value
            Me.Invalidate()

        End Set
    End Property

    ''' <summary>終了に選択されている値を取得・設定します。</summary>
    <DefaultValue(pri_conSelectedValue), _
   Description("終了に選択されている値を取得・設定します。")> _
   Public Property Prp_SelectedValueT() As Integer
        Get
            ' An unselected To end also reads as 0, so any From value above 0 then fails
            ' fncChkInputData.
            _Prp_SelectedValueT = CInt(cmbComT.SelectedValue)
            Return Me._Prp_SelectedValueT
        End Get
        Set(ByVal value As Integer)
            Me.cmbComT.Prp_SelectedValue = value

            Me._Prp_SelectedValueT = value
            Me.Invalidate()

        End Set
    End Property

    ''' <summary>開始に選択されているINDEX値を取得・設定します。</summary>
    <DefaultValue(pri_conSelectedIndex), _
    Description("開始に選択されているINDEX値を取得・設定します。")> _
    Public Property Prp_SelectedIndexF() As Integer
        Get
            ' Returns -1 when the From combo has no selection.
            Me._Prp_SelectedIndexF = Me.cmbComF.SelectedIndex
            Return Me._Prp_SelectedIndexF
        End Get
        Set(ByVal value As Integer)
            Me.cmbComF.Prp_SelectedIndex = value

            Me._Prp_SelectedIndexF = value
            Me.Invalidate()

        End Set
    End Property

    ''' <summary>終了に選択されているINDEX値を取得・設定します。</summary>
    <DefaultValue(pri_conSelectedIndex), _
    Description("終了に選択されているINDEX値を取得・設定します。")> _
    Public Property Prp_SelectedIndexT() As Integer
        Get
            Me._Prp_SelectedIndexT = Me.cmbComT.SelectedIndex
            Return Me._Prp_SelectedIndexT
        End Get
        Set(ByVal value As Integer)
            ' The set goes through the inner combo's Prp_SelectedIndex; the backing field only
            ' records the value.
            Me.cmbComT.Prp_SelectedIndex = value

            Me._Prp_SelectedIndexT = value
            Me.Invalidate()

        End Set
    End Property

End Class
