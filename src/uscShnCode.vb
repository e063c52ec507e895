''' <summary>
''' A user control that edits a food code made of a group number (uscGun), a code number (uscCode)
''' and an optional lowercase branch text (txtEda), with a list button that opens a selection form.
''' subSetInit must store the parameter key before either list button is clicked. The click handler
''' then resets that key, passes it to the frmListSelShn form and raises evtSelected if the form
''' marks it as selected. Value changes and focus loss in the child controls are raised again as
''' this control's own events, so the host form only subscribes here. subGetShnCode fills the code
''' number from a database query for a group, choosing the table by whether the branch is shown.
''' </summary>
Public Class uscShnCode
    Inherits uscBaseOrg

    ''' <summary>
    ''' Parameter key shared by subSetInit and the list button handler; the list form receives it,
    ''' and its selected flag is read back afterwards.
    ''' </summary>
    Private pri_srtPrmkey As clsShard.srtPrmKey
    Private Const pri_conVisibleListBtn As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_right
    Private Const pri_conVisible As Boolean = True
    Private Const pri_conShnGun As Integer = 1
    Private Const pri_conShnCode As Integer = 1
    Private Const pri_conShnEda As String = ""
    ''' <summary>
    ''' Group maximum threshold: when Prp_GunMaxValue exceeds it, the list button passes an extra
    ''' argument of 1 to subSetPrmKey.
    ''' </summary>
    Private Const pri_conShnGunMaxValue As Integer = 99
    Private Const pri_conShnSeibunName As String = "一覧検索▼"
    Private Const pri_conShnName As String = "一覧検索▼"
    '選択データをControlに返すイベントを定義する
    Public Event evtSelected(ByVal prmkey As clsShard.srtPrmKey)
    ''' <summary>
    ''' Passed ByRef so a handler can change the key after the reset and before the list form opens.
    ''' </summary>
    Public Event evtBtnClick(ByRef prmkey As clsShard.srtPrmKey)
    Public Event evnLostFocus(ByVal sender As Object)
    Public Event evnGunChanged()
    Public Event evnCodeChanged()
    Public Event evnEdaChanged()
    'イベント宣言()
    Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Prp_VisibleEda = True
        ' Defaults go through the properties so they reach the child controls; branch visibility
        ' is set before the list button position, because that position depends on it.
        Me.Prp_uscGunValue = 1
        Me.Prp_uscCodeValue = 1
        Me.Prp_uscEdaValue = ""
        Me.Prp_VisibleListBtn = clsEnum.e_visible_pos.visible_right

    End Sub

#Region "イベント"

    Private Sub btnList_Click(sender As System.Object, e As System.EventArgs) Handles btnListDown.Click, btnList.Click
        Dim clsCom As New clsCommon
        Dim frmName As String

        'パラメータクラスの初期化（キー情報の設定を除く）
        pri_srtPrmkey.subSetPrmKey(False)

        ' Raised between the reset and the button-kind setting, so handler changes sit inside the
        ' reset key that the form receives.
        RaiseEvent evtBtnClick(pri_srtPrmkey)

        ' The default maximum of 99 takes the Else branch; a maximum of 100 adds the argument 1.
        If Me.Prp_GunMaxValue > pri_conShnGunMaxValue Then

            pri_srtPrmkey.subSetPrmKey(clsEnum.e_shn_newButton_kind.show_off, 1)
        Else

            pri_srtPrmkey.subSetPrmKey(clsEnum.e_shn_newButton_kind.show_off)

        End If


        '次のフォームへ遷移
        frmName = "frmListSelShn"
        ' The call waits for the form to close before the selected flag below is checked.
        Call clsCom.subShowNextForm(Me.ParentForm, frmName, pri_srtPrmkey, False, True, True, True)

        '選択が行われた場合、所定のイベントを発行する
        If pri_srtPrmkey.selected Then
            RaiseEvent evtSelected(pri_srtPrmkey)
        End If

    End Sub


    ''' <summary>
    ''' Lets through A to Z, Delete, Backspace, Enter and Shift+OemBackslash, and suppresses every
    ''' other key, digits included.
    ''' </summary>
    Private Sub txtEda_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtEda.KeyDown

        Select Case e.KeyCode
            Case Keys.A To Keys.Z
            Case Keys.Delete, Keys.Back
            Case Keys.Enter
            Case Else
                If e.Shift Then
                    If e.KeyCode = Keys.OemBackslash Then
                        Exit Sub
                    End If
                End If
                e.SuppressKeyPress = True
        End Select
    End Sub

    Private Sub uscGun_evtValueChanged(sender As Object, e As System.EventArgs) Handles uscGun.evtValueChanged
        RaiseEvent evnGunChanged()
    End Sub

    Private Sub uscCode_evtValueChanged(sender As Object, e As System.EventArgs) Handles uscCode.evtValueChanged
        RaiseEvent evnCodeChanged()
    End Sub

    Private Sub txtEda_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEda.TextChanged
        ' Switches the box to lowercase casing on each change, so letters typed from then on go in
        ' lowercase.
        txtEda.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower

    End Sub

    Private Sub txtEda_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtEda.LostFocus
        ' Blank or whitespace-only text becomes "_" before evnEdaChanged is raised, so listeners
        ' never receive an empty branch.
        If txtEda.Text.Trim.Length = 0 Then
            txtEda.Text = "_"
        End If

        '枝番LostFocusイベント
        RaiseEvent evnEdaChanged()
    End Sub

    ''' <summary>
    ''' One handler covers focus loss in all three parts and passes the part that lost focus as
    ''' sender; for txtEda it runs alongside txtEda_LostFocus.
    ''' </summary>
    Private Sub subLostFocus(sender As Object, e As System.EventArgs) Handles txtEda.LostFocus, uscGun.evtLostFocus, uscCode.evtLostFocus
        RaiseEvent evnLostFocus(sender)
    End Sub
#End Region

#Region "メソッド"
    '	機能：食品コード取得
    '	引数：食品群の値
    ' 戻値：無し
    Public Sub subGetShnCode(ByVal intGunValue As Integer)
        Try
            Dim clsCom As New clsCommon
            Dim clsDb As New clsDbMain

            Dim txtExc As String = ""
            Dim intMaxNum As Integer
            Dim dtb_work As DataTable

            '単なる食品コードは食品群マスターから取得する
            If Me._Prp_VisibleEda = False Then
                ''""""""""""""""""""""""""""""""""""""""""""
                'Sprに設定された食品群により対象食品か決定
                ''""""""""""""""""""""""""""""""""""""""""""
                '食品群マスタ取得
                txtExc = intGunValue
                dtb_work = clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnSeiMst3, _
                                               "", _
                                               txtExc, "", "", "")
            Else
                txtExc = intGunValue
                ''""""""""""""""""""""""""""""""""""""""""""
                '食品マスタよりコードが最大値か取得
                ''""""""""""""""""""""""""""""""""""""""""""
                dtb_work = clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst2, _
                                               "", _
                                               txtExc, "", "", "")

            End If

            ' Using disposes the table once the rows have been read.
            Using dtb_work

                For intRowLoop As Integer = 0 To dtb_work.Rows.Count - 1

                    ' Each row overwrites intMaxNum, so the last row decides it. If a row's cnt is
                    ' 0 the result is 1; if cnt is 5 and its 空番 column holds 6, the result is 6.
                    ' With no rows the value stays 0.
                    If dtb_work.Rows(intRowLoop).Item("cnt") = 0 Then
                        '対象コードがDBの先頭であれば、先頭の空番に設定
                        intMaxNum = 1
                    Else
                        intMaxNum = dtb_work.Rows(intRowLoop).Item("空番")

                    End If

                Next

            End Using

            uscCode.Prp_Value = intMaxNum


        Catch exThrow As clsShard.ThrowException
            ' A ThrowException that is already wrapped gets this class and method added to its
            ' route and is rethrown as is; any other exception is wrapped below.
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw

            '想定外はThrowExceptionをThrow
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey)
        ' Stores the key that the list button handler resets, passes to the list form and checks
        ' afterwards.
        pri_srtPrmkey = prmKey

    End Sub

    '	機能：ListBtn状態設定
    '	引数：prm_sei As Boolean
    ' 戻値：無し
    Public Sub subSetListBtn(ByVal prm_sei As Boolean)

        ' True hides the branch box and its hyphen, False shows them.
        If prm_sei Then
            btnList.Text = pri_conShnName
            btnListDown.Text = pri_conShnName
            'shnEda非表示
            Me.Prp_VisibleEda = False
        Else
            btnList.Text = pri_conShnName
            btnListDown.Text = pri_conShnName
            'shnEda表示
            Me.Prp_VisibleEda = True
        End If
        ' Applies the stored list-button mode again so btnList moves to match the new branch
        ' visibility.
        Me.Prp_VisibleListBtn = Me._Prp_VisibleListBtn


    End Sub

    Public Sub subSetFocus(ByVal prm_ctl As Control)
        prm_ctl.Focus()
    End Sub
#End Region

#Region "プロパティ"
    Private _Prp_VisibleEda As Boolean
    <System.ComponentModel.Description("枝番表示を設定します。"), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleEda() As Boolean
        Get
            Return _Prp_VisibleEda
        End Get
        Set(ByVal value As Boolean)
            _Prp_VisibleEda = value

            ' The hyphen label is hidden and shown together with the branch box.
            txtEda.Visible = value
            lblHyphen2.Visible = value

            If value = False Then
                btnList.Text = pri_conShnName
                btnListDown.Text = pri_conShnName

            Else
                btnList.Text = pri_conShnName
                btnListDown.Text = pri_conShnName

            End If

        End Set
    End Property

    Private _Prp_uscGunValue As Integer
    <System.ComponentModel.DefaultValue(pri_conShnGun), _
    System.ComponentModel.Description("食品群の値を設定・参照")> _
    Public Property Prp_uscGunValue() As Integer
        Get
            ' Reads the child spinner, so the result includes the user's edits and not only the
            ' last value assigned.
            Return uscGun.Prp_Value
        End Get
        Set(ByVal value As Integer)
            _Prp_uscGunValue = value
            uscGun.Prp_Value = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_uscCodeValue As Integer
    <System.ComponentModel.DefaultValue(pri_conShnCode), _
    System.ComponentModel.Description("食品コードの値を設定・参照")> _
    Public Property Prp_uscCodeValue() As Integer
        Get
            Return uscCode.Prp_Value
        End Get
        Set(ByVal value As Integer)
            _Prp_uscCodeValue = value
            uscCode.Prp_Value = value
            Me.Invalidate()
        End Set
    End Property


    Private _Prp_uscEdaValue As String
    <System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("枝番の値を設定・参照")> _
    Public Property Prp_uscEdaValue() As String
        Get
            ' Reading has a side effect: blank text is replaced with "_" in the box, which raises
            ' TextChanged.
            If txtEda.Text.Trim = "" Then
                txtEda.Text = "_"
            End If

            Return txtEda.Text
        End Get
        Set(ByVal value As String)
            _Prp_uscEdaValue = value
            txtEda.Text = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_VisibleListBtn As clsEnum.e_visible_pos
    <System.ComponentModel.Description("横の一覧ボタン表示／非表示を取得・設定します。"), _
    System.ComponentModel.DefaultValue(clsEnum.e_visible_pos.visible_right)> _
    Public Property Prp_VisibleListBtn() As clsEnum.e_visible_pos
        Get
            Return _Prp_VisibleListBtn
        End Get
        Set(ByVal value As clsEnum.e_visible_pos)
            _Prp_VisibleListBtn = value
            ' invisible hides both buttons, visible_right shows only btnList, and visible_down
            ' shows only btnListDown.
            Select Case value
                Case clsEnum.e_visible_pos.invisible

                    '非表示
                    btnList.Visible = False
                    btnListDown.Visible = False

                Case clsEnum.e_visible_pos.visible_right

                    '右表示
                    btnList.Visible = True
                    btnListDown.Visible = False

                    ' The x position is 122 with the branch hidden and 191 with it shown, so the
                    ' button sits right after the last visible part; y is kept.
                    btnList.Location = New Point(If(Me._Prp_VisibleEda = False, 122, 191), btnList.Location.Y)

                Case clsEnum.e_visible_pos.visible_down

                    '階層表示
                    btnList.Visible = False
                    btnListDown.Visible = True

            End Select
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_GunMaxValue As Integer
    <System.ComponentModel.Description("食品群の最大値を設定・参照"), _
     System.ComponentModel.DefaultValue(pri_conShnGunMaxValue)> _
    Public Property Prp_GunMaxValue() As Integer
        Get
            ' The maximum comes from the group spinner, which also decides which argument the list
            ' button passes in the comparison above.
            Return uscGun.Prp_MaxValue
        End Get
        Set(ByVal value As Integer)
            _Prp_GunMaxValue = value
            uscGun.Prp_MaxValue = value
            Me.Invalidate()
        End Set
    End Property


#End Region
End Class
