' Combines a group number control, a code number control and a lower-case suffix text box into one
' code entry, plus a list button shown to the right or below. Property setters pass values to the
' child controls and force a redraw, and the getters read the children back. Value-change and
' lost-focus events from the children are raised again as this control's own events. Clicking the
' list button lets the host fill the key stored by subSetInit, opens the selection form, and
' raises evtSelected if the key comes back marked as selected.
Imports ComCalLib.clsShard
Imports ComCalLib.clsEnum

Public Class uscShnCode12
    '===========================================================================
    'イベント
    Public Event evtSelected(prmkey As srtPrmKey) '一覧選択後
    ''' <summary>
    ''' ByRef so a handler can change the key before the selection form opens with it.
    ''' </summary>
    Public Event evtBtnClick(ByRef prmkey As srtPrmKey) '一覧ボタンクリック時
    Public Event evnLostFocus(ByVal sender As Object)  'フォーカスが失われた時
    Public Event evnGunChanged() '群が変更された時
    Public Event evnCodeChanged() 'コードが変更された時
    Public Event evnEdaChanged() '枝番が変更された時
    '----------------------------------------------------------------------------
    '内部変数定義
    '定数定義
    Private pri_srtPrmkey As srtPrmKey
    ''' <summary>
    ''' These defaults are applied once in New.
    ''' </summary>
    Private Const pri_conVisibleListBtn As e_visible_pos = e_visible_pos.visible_right
    Private Const pri_conVisible As Boolean = True
    Private Const pri_conShnGun As Integer = 1
    Private Const pri_conShnCode As Integer = 1
    Private Const pri_conShnEda As String = ""
    Private Const pri_conShnGunMaxValue As Integer = 99
    ''' <summary>
    ''' Both caption constants hold the same text, so switching between them leaves the button label
    ''' unchanged.
    ''' </summary>
    Private Const pri_conShnSeibunName = "一覧検索▼"
    Private Const pri_conShnName = "一覧検索▼"

    Public Sub New()
        InitializeComponent()
        ' Visibility of the suffix is set before the list button position, so the later
        ' Prp_VisibleListBtn setter places btnList against the suffix box.
        Prp_VisibleEda = pri_conVisible
        Prp_uscGunValue = pri_conShnGun
        Prp_uscCodeValue = pri_conShnCode
        Prp_uscEdaValue = pri_conShnEda
        Prp_VisibleListBtn = pri_conVisibleListBtn
    End Sub

#Region "プロパティ定義"
    '横の選択ボタン 表示・非表示
    <ComponentModel.Description("横の一覧ボタン表示／非表示を取得・設定します。")>
    <ComponentModel.DefaultValue(e_visible_pos.visible_right)>
    Public Property Prp_VisibleListBtn As e_visible_pos
        Get
            Return _Prp_VisibleListBtn
        End Get
        Set(value As e_visible_pos)
            _Prp_VisibleListBtn = value
            ' Only the right-hand placement moves the button; the bottom button keeps its designer
            ' position, and any other enum value is stored with no visible change.
            Select Case value
                Case e_visible_pos.not_visible
                    btnList.Visible = False
                    btnListDown.Visible = False
                Case e_visible_pos.visible_right
                    btnList.Visible = True
                    btnListDown.Visible = False
                    subSetListBtn()
                Case e_visible_pos.visible_bottom
                    btnList.Visible = False
                    btnListDown.Visible = True
            End Select
            Me.Invalidate() '強制描画
        End Set
    End Property
    Dim _Prp_VisibleListBtn As e_visible_pos

    '枝番の表示・非表示設定
    <ComponentModel.Description("枝番表示を設定します。")>
    <ComponentModel.DefaultValue(True)>
    Public Property Prp_VisibleEda As Boolean
        Get
            Return _Prp_VisibleEda
        End Get
        Set(value As Boolean)
            _Prp_VisibleEda = value
            '枝番
            Me.txtEda.Visible = value
            '枝番のハイフン表示
            lblHyphen2.Visible = value
            If value = False Then
                btnList.Text = pri_conShnSeibunName
                btnListDown.Text = pri_conShnSeibunName
            Else
                btnList.Text = pri_conShnName
                btnListDown.Text = pri_conShnName
            End If
            ' The suffix box just appeared or vanished, so the right-hand button is moved next to
            ' whichever box is now last.
            If _Prp_VisibleListBtn = e_visible_pos.visible_right Then
                subSetListBtn()
                Me.Invalidate() '強制描画
            End If

        End Set
    End Property
    Dim _Prp_VisibleEda As Boolean
    '食品群設定・取得
    <ComponentModel.Description("食品群の値を設定・参照")>
    <ComponentModel.DefaultValue(pri_conShnGun)>
    Public Property Prp_uscGunValue As Integer
        Get
            ' Returns the child's live value, which reflects user edits, rather than the last
            ' value assigned here.
            Return uscGun.Prp_Value
        End Get
        Set(value As Integer)
            _Prp_uscGunValue = value
            uscGun.Prp_Value = value
            Me.Invalidate() '強制描画
        End Set
    End Property
    Dim _Prp_uscGunValue As Integer
    '食品コード設定・取得
    <ComponentModel.Description("食品コードの値を設定・参照")>
    <ComponentModel.DefaultValue(pri_conShnCode)>
    Public Property Prp_uscCodeValue As Integer
        Get
            Return uscCode.Prp_Value
        End Get
        Set(value As Integer)
            _Prp_uscCodeValue = value
            uscCode.Prp_Value = value
            Me.Invalidate() '強制描画
        End Set
    End Property
    Dim _Prp_uscCodeValue As Integer
    '枝番設定・取得
    <ComponentModel.Description("枝番の値を設定・参照")>
    <ComponentModel.DefaultValue(pri_conShnEda)>
    Public Property Prp_uscEdaValue As String
        Get
            ' Reading has a side effect: a blank or whitespace-only suffix is replaced by "_" in
            ' the box, which raises TextChanged.
            If txtEda.Text.Trim = "" Then
                txtEda.Text = "_"
            End If
            Return txtEda.Text
        End Get
        Set(value As String)
            _Prp_uscEdaValue = value
            txtEda.Text = value
            Me.Invalidate() '強制描画
        End Set
    End Property
    Dim _Prp_uscEdaValue As String
    '食品群の最大値
    <ComponentModel.Description("食品群の最大値を設定・参照")>
    <ComponentModel.DefaultValue(pri_conShnGunMaxValue)>
    Public Property Prp_GunMaxValue As Integer
        Get
            Return uscGun.Prp_MaxValue
        End Get
        Set(value As Integer)
            _Prp_GunMaxValue = value
            uscGun.Prp_MaxValue = value
            Me.Invalidate() '強制描画
        End Set
    End Property
    Dim _Prp_GunMaxValue As Integer
#End Region
#Region "イベントプロシージャ"
    Private Sub btnList_Click(sender As Object, e As EventArgs) Handles btnList.Click, btnListDown.Click
        Dim comClass As New clsCommon

        Dim frmName As String
        ' The key is reset before evtBtnClick so handlers start from a cleared key and may set
        ' their own values.
        pri_srtPrmkey.subSetPrmKey(False)
        RaiseEvent evtBtnClick(pri_srtPrmkey)

        '食品群の値にあわせてコンボの表示を変更
        If (Prp_GunMaxValue > pri_conShnGunMaxValue) Then
            pri_srtPrmkey.subSetPrmKey(e_shn_newButton_kind.show_off, 1)
        Else
            pri_srtPrmkey.subSetPrmKey(e_shn_newButton_kind.show_off)
        End If
        frmName = "frmListSelShn"
        ' The selected flag is read when this call returns, so a key marked selected by the form
        ' raises evtSelected.
        comClass.subShowNextForm(Me.ParentForm, frmName, pri_srtPrmkey, False, True, True, True)
        If pri_srtPrmkey.selected = True Then
            '選択されたらイベントを発生する
            RaiseEvent evtSelected(pri_srtPrmkey)
        End If
    End Sub
    Private Sub txtEda_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEda.KeyDown
        'A-Z、バックスペース、del、enter 以外のキー入力は無効
        Select Case e.KeyCode
            ' Letters A through Z and the editing keys pass; digits, space and other symbols are
            ' suppressed unless Shift is held with OemBackslash.
            Case Keys.A To Keys.Z, Keys.Back, Keys.Delete, Keys.Enter
                ' A-Z、バックスペース、Deleteキーの入力は文字クラス呼び出し元で許可
            Case Else
                ' Shift + OemBackslash (_)以外を無効にする
                If ((e.Shift = True) _
                    AndAlso (e.KeyCode = Keys.OemBackslash)) _
                Then
                    ' 許可
                Else
                    e.SuppressKeyPress = True
                End If
        End Select
    End Sub
    Private Sub uscGun_evtValueChanged(sender As Object, e As EventArgs) Handles uscGun.evtValueChanged
        RaiseEvent evnGunChanged()
    End Sub

    Private Sub uscCode_evtValueChanged(sender As Object, e As EventArgs) Handles uscCode.evtValueChanged
        RaiseEvent evnCodeChanged()
    End Sub

    Private Sub txtEda_TextChanged(sender As Object, e As EventArgs) Handles txtEda.TextChanged
        ' Setting the casing on every change keeps typed or assigned letters in lower case.
        txtEda.CharacterCasing = CharacterCasing.Lower
    End Sub

    ''' <summary>
    ''' Whether or not the text changed, evnEdaChanged is raised on every focus loss, after blank
    ''' input is filled with "_".
    ''' </summary>
    Private Sub txtEda_LostFocus(sender As Object, e As EventArgs) Handles txtEda.LostFocus
        If txtEda.Text.Trim.Length = 0 Then
            txtEda.Text = "_"
        End If

        RaiseEvent evnEdaChanged()

    End Sub
    ''' <summary>
    ''' Shared by all three children; the sender tells the host which part lost focus.
    ''' </summary>
    Private Sub subLostFocus(sender As Object, e As EventArgs) Handles uscCode.evtLostFocus, uscGun.evtLostFocus, txtEda.LostFocus
        RaiseEvent evnLostFocus(sender)
    End Sub

#End Region
#Region "メソッド"
    ''' <summary>
    ''' Chooses the query by suffix visibility and puts the returned free number into the code
    ''' control. A row with cnt 0 gives 1; a row with cnt 5 and 空番 6 gives 6. With several rows the
    ''' last one wins, and with no rows intNewCode stays 0.
    ''' </summary>
    Public Sub subGetShnCode(intGunValue As Integer)
        Dim intNewCode As Integer
        Dim drRet As DataTable
        Try
            Dim comClass As New clsCommon
            Dim comDbClass As New clsDbMain
            Dim strKeyValue As String = ""
            'テーブルの 食品コードの最大値を取得する
            If _Prp_VisibleEda = False Then
                strKeyValue = intGunValue
                '食品コード検索 食品群のみの場合
                drRet = comDbClass.fncGetTblData(e_data_kind.m_shnSeiMst3, "", strKeyValue, "", "", "", Nothing)
            Else
                strKeyValue = intGunValue
                drRet = comDbClass.fncGetTblData(e_data_kind.m_shnMst2, "", strKeyValue, "", "", "", Nothing)
            End If
            '最低値、最高値の設定
            Using drData As DataTable = drRet
                For i As Integer = 0 To drRet.Rows.Count - 1

                    If drRet.Rows(i)("cnt") = 0 Then
                        'データがない場合
                        intNewCode = 1
                    Else
                        intNewCode = drRet.Rows(i)("空番")
                    End If
                Next
            End Using
            uscCode.Prp_Value = intNewCode
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Public Sub subSetInit(ByVal prmKey As srtPrmKey)
        pri_srtPrmkey = prmKey
    End Sub
    ''' <summary>
    ''' 一覧ボタンの表示を変更
    ''' </summary>
    ''' <param name="prm_sei">TRUE:正式名 FALSE:商品名 </param>
    ''' <remarks></remarks>
    Public Sub subSetListBtn(ByVal prm_sei As Boolean)

        If prm_sei = True Then
            btnList.Text = pri_conShnSeibunName
            btnListDown.Text = pri_conShnSeibunName
            Prp_VisibleEda = False
        Else
            btnList.Text = pri_conShnName
            btnListDown.Text = pri_conShnName
            Prp_VisibleEda = True
        End If
    End Sub
    Public Sub subSetFocus(prm_ctl As Control)
        prm_ctl.Focus()
    End Sub
    ''' <summary>
    ''' The button is placed 50 pixels right of the suffix box's left edge, or of the code control's
    ''' when the suffix is hidden; its Y position is kept.
    ''' </summary>
    Private Sub subSetListBtn()
        Dim intControlXPos As Integer
        '一覧ボタンの表示場所を取得
        If _Prp_VisibleEda Then
            intControlXPos = txtEda.Location.X
        Else
            intControlXPos = uscCode.Location.X
        End If
        btnList.Location = New Point(intControlXPos + 50, btnList.Location.Y)
    End Sub

#End Region

End Class
