' Provides a user control with twelve button slots, each shown either as a radio button or as a
' toggle button depending on Prp_TbnMode, laid out in a flow panel with spacer panels between
' them. Each title property writes the same caption to both controls of a slot and then recomputes
' which slots are visible, so blank titles hide slots. One selected index, _Prp_BtnSelectedIdx, is
' shared by both sets: it drives the toggles' selected look and the radios' checked state,
' whichever set is on screen. Clicking a toggle sets that index, which checks the matching radio,
' so radio and toggle selection events flow through the same handler.
Imports System.ComponentModel

''' <summary>
''' RadioGroup Ver12用ユーザコントロール
''' </summary>
'''<vers>2011/05/24 Ver2.2.2.0 ﾗｼﾞｵﾎﾞﾀﾝ6個追加（運搬区分用）</vers>
'''<vers>2011/12/16 Ver2.4.1.0  システム19 集荷登録対応：ボタン12個まで増加</vers>
''' <vers>2011/12/16 Ver2.4.1.0  システム19 集荷登録対応：Visibleのみ設定に不具合</vers>
''' <vers>2013/06/24 Ver2.8.0.0  条件追加</vers>
Public Class uscRadioGrpEx12

#Region "定数定義(Prp_への初期設定)"
    ''' <summary>
    ''' Width and height are kept as text so they can be joined into the DefaultValue string and
    ''' parsed back into a Size in the constructor.
    ''' </summary>
    Private Const pri_conBtnSizeWidth = "120"
    Private Const pri_conBtnSizeHeight = "23"
    ''' <summary>
    ''' DefaultValue converts this text, "120, 23", to a Size for the designer.
    ''' </summary>
    Private Const pri_conBtnSizeStr = pri_conBtnSizeWidth & ", " & pri_conBtnSizeHeight
    Private Const pri_conBtnHeight = 23
    Private Const pri_conPaddingLeft = 18
    Private Const pri_conMultiSelMode = False
    Private Const pri_conBtnSelectedIdx = 0
    Private Const pri_conBtnTitle1 = "Rdo1"
    Private Const pri_conBtnTitle2 = "Rdo2"
    Private Const pri_conBtnTitle3 = "Rdo3"
    Private Const pri_conBtnTitle4 = ""
    Private Const pri_conBtnTitle5 = ""
    Private Const pri_conBtnTitle6 = ""
    Private Const pri_conBtnTitle7 = ""
    Private Const pri_conBtnTitle8 = ""
    Private Const pri_conBtnTitle9 = ""
    Private Const pri_conBtnTitle10 = ""
    Private Const pri_conBtnTitle11 = ""
    Private Const pri_conBtnTitle12 = ""
    Private Const pri_conTbnMode = False
    Private Const pri_conBtnEvtRaise = False
    Private Const pri_conSpaceSizeWidth = "0"
    Private Const pri_conSpaceSizeHeight = "0"
    Private Const pri_conSpaceSizeStr = pri_conSpaceSizeWidth & ", " & pri_conSpaceSizeHeight
    Private Const pri_conBorderLineVisible = False
    Private Const pri_conFontSize = clsEnum.e_font_size.fontsize_12
#End Region

#Region "内部変数"
    ''' <summary>
    ''' rdoBtn and tbnBtn are parallel arrays: slot i is rdoBtn(i) in radio mode and tbnBtn(i) in
    ''' toggle mode, and every index-based method relies on that pairing.
    ''' </summary>
    Private rdoBtn() As rdoRadioButton
    Private tbnBtn() As tbnToggleBtn
#End Region

#Region "プロパティ定義"
    ''' <summary>
    ''' evtCheckedChanged and evtCheckedChangedSender are raised together, in that order, each time
    ''' a radio becomes checked, including checks made through Prp_BtnSelectedIdx.
    ''' </summary>
    Public Event evtCheckedChanged(ByVal prm_Index As Integer)
    Public Event evtCheckedChangedSender(ByVal sender As Object, ByVal prm_Index As Integer)
    Public Event evtToggleBtnClick(ByVal prm_Index As Integer)
    ''' <summary>
    ''' A handler sets prm_Cancel to True to stop a toggle click before the selection changes; radio
    ''' clicks do not go through this check.
    ''' </summary>
    Public Event evtBeforeToggleBtnClick(ByRef prm_Cancel As Boolean)

    Private _Prp_BtnSize As System.Drawing.Size
    Private _Prp_PaddingLeft As Integer
    Private _Prp_BtnTitle1 As String
    Private _Prp_BtnTitle2 As String
    Private _Prp_BtnTitle3 As String
    Private _Prp_BtnTitle4 As String
    Private _Prp_BtnTitle5 As String
    Private _Prp_BtnTitle6 As String
    Private _Prp_BtnTitle7 As String
    Private _Prp_BtnTitle8 As String
    Private _Prp_BtnTitle9 As String
    Private _Prp_BtnTitle10 As String
    Private _Prp_BtnTitle11 As String
    Private _Prp_BtnTitle12 As String
    Private _Prp_TbnMode As Boolean
    ''' <summary>
    ''' Holds the selection shared by both button sets; values above -1 are used directly as indexes
    ''' into both arrays.
    ''' </summary>
    Private _Prp_BtnSelectedIdx As Integer
    Private _Prp_FlpFontSize As clsEnum.e_font_size
    Private _Prp_BtnEvtRaise As Boolean
    Private _Prp_SpaceSize As System.Drawing.Size
    Private _Prp_BorderLineVisible As Boolean
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        rdoBtn = New rdoRadioButton() {rdoBtn1, rdoBtn2, rdoBtn3, rdoBtn4, rdoBtn5, rdoBtn6, _
                                    rdoBtn7, rdoBtn8, rdoBtn9, rdoBtn10, rdoBtn11, rdoBtn12}

        tbnBtn = New tbnToggleBtn() {tbnBtn1, tbnBtn2, tbnBtn3, tbnBtn4, tbnBtn5, tbnBtn6, _
                                    tbnBtn7, tbnBtn8, tbnBtn9, tbnBtn10, tbnBtn11, tbnBtn12}

        '内部変数初期化
        Me.Prp_BtnSize = New System.Drawing.Size(Integer.Parse(pri_conBtnSizeWidth), Integer.Parse(pri_conBtnSizeHeight))
        Me.Prp_PaddingLeft = pri_conPaddingLeft
        Me.Prp_BtnTitle1 = pri_conBtnTitle1
        Me.Prp_BtnTitle2 = pri_conBtnTitle2
        Me.Prp_BtnTitle3 = pri_conBtnTitle3
        Me.Prp_BtnTitle4 = pri_conBtnTitle4
        Me.Prp_BtnTitle5 = pri_conBtnTitle5
        Me.Prp_BtnTitle6 = pri_conBtnTitle6
        Me.Prp_BtnTitle7 = pri_conBtnTitle7
        Me.Prp_BtnTitle8 = pri_conBtnTitle8
        Me.Prp_BtnTitle9 = pri_conBtnTitle9
        Me.Prp_BtnTitle10 = pri_conBtnTitle10
        Me.Prp_BtnTitle11 = pri_conBtnTitle11
        Me.Prp_BtnTitle12 = pri_conBtnTitle12
        Me.Prp_TbnMode = pri_conTbnMode
        ' The field already holds 0 at this point, so the setter clears toggle 0, selects it again
        ' and checks radio 0. No handlers are attached yet, so no selection event is raised.
        Me.Prp_BtnSelectedIdx = pri_conBtnSelectedIdx
        Me.Prp_BtnEvtRaise = pri_conBtnEvtRaise

        Dim i As Integer
        For i = 0 To rdoBtn.Length - 1
            ' A zero minimum and maximum size means no limit in Windows Forms, so Prp_BtnSize can
            ' give the buttons any size.
            rdoBtn(i).MinimumSize = New Size(0, 0)
            rdoBtn(i).MaximumSize = New Size(0, 0)
            tbnBtn(i).MinimumSize = New Size(0, 0)
            tbnBtn(i).MaximumSize = New Size(0, 0)

            ' Handlers are attached only after the defaults above are applied, so building the
            ' control never raises the public events.
            AddHandler rdoBtn(i).CheckedChanged, AddressOf rdoCheckedChanged
            AddHandler tbnBtn(i).EvtToggleBtn_Click, AddressOf subToggleBtn_Click
        Next

    End Sub

    ''' <summary>
    ''' ラジオボタン選択時イベント
    ''' </summary>
    Private Sub rdoCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' CheckedChanged also fires on the radio that loses its check; only the newly checked one
        ' goes on.
        If Not sender.checked Then Exit Sub
        Dim i As Integer
        ' The slot index is found by comparing references; the loop leaves i at the matching
        ' position.
        For i = 0 To rdoBtn.Length - 1
            If rdoBtn(i).Equals(sender) Then Exit For
        Next
        ' This writes the field rather than the property, so the setter does not run again from
        ' inside its own Checked assignment; the toggle buttons are brought in line here.
        If _Prp_BtnSelectedIdx > -1 Then
            Me.tbnBtn(_Prp_BtnSelectedIdx).Prp_Selected = False
            Me.tbnBtn(_Prp_BtnSelectedIdx).TabStop = False
        End If
        Me.tbnBtn(i).Prp_Selected = True
        Me.tbnBtn(i).TabStop = True
        _Prp_BtnSelectedIdx = i
        RaiseEvent evtCheckedChanged(i)
        RaiseEvent evtCheckedChangedSender(Me, i)
    End Sub

    ''' <summary>
    ''' トグルボタン押下時イベント
    ''' </summary>
    Private Sub subToggleBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer
        ' The toggle's index is found by reference, the same way rdoCheckedChanged finds a radio's
        ' index.
        For i = 0 To tbnBtn.Length - 1
            If tbnBtn(i).Equals(sender) Then Exit For
        Next
        ' With Prp_BtnEvtRaise False, clicking the toggle that is already selected is ignored.
        ' With True, the cancel check and evtToggleBtnClick still run for a repeat click.
        If Not _Prp_BtnEvtRaise Then
            If _Prp_BtnSelectedIdx = i Then Exit Sub
        End If
        Dim Cancel As Boolean = False
        RaiseEvent evtBeforeToggleBtnClick(Cancel)
        If Cancel Then Exit Sub
        ' Going through the property checks the matching radio. If that radio was not already
        ' checked, evtCheckedChanged and evtCheckedChangedSender are raised before
        ' evtToggleBtnClick.
        Me.Prp_BtnSelectedIdx = i
        RaiseEvent evtToggleBtnClick(i)
    End Sub

    ''' <summary>
    ''' ボタン表示
    ''' </summary>
    Private Sub subBtnVisible()
        ' Null titles become empty strings so each slot can be tested with a plain comparison
        ' against "".
        Dim btnList As String() = New String() { _
                            If(IsNothing(Prp_BtnTitle1), "", Prp_BtnTitle1), _
                            If(IsNothing(Prp_BtnTitle2), "", Prp_BtnTitle2), _
                            If(IsNothing(Prp_BtnTitle3), "", Prp_BtnTitle3), _
                            If(IsNothing(Prp_BtnTitle4), "", Prp_BtnTitle4), _
                            If(IsNothing(Prp_BtnTitle5), "", Prp_BtnTitle5), _
                            If(IsNothing(Prp_BtnTitle6), "", Prp_BtnTitle6), _
                            If(IsNothing(Prp_BtnTitle7), "", Prp_BtnTitle7), _
                            If(IsNothing(Prp_BtnTitle8), "", Prp_BtnTitle8), _
                            If(IsNothing(Prp_BtnTitle9), "", Prp_BtnTitle9), _
                            If(IsNothing(Prp_BtnTitle10), "", Prp_BtnTitle10), _
                            If(IsNothing(Prp_BtnTitle11), "", Prp_BtnTitle11), _
                            If(IsNothing(Prp_BtnTitle12), "", Prp_BtnTitle12)}
        'Visible設定
        If Not _Prp_TbnMode Then
            ' In radio mode a whitespace-only title such as " " still shows its radio. Toggle mode
            ' treats such a title differently in subSetBtn.
            rdoBtn1.Visible = btnList(0) <> ""
            rdoBtn2.Visible = btnList(1) <> ""
            rdoBtn3.Visible = btnList(2) <> ""
            rdoBtn4.Visible = btnList(3) <> ""
            rdoBtn5.Visible = btnList(4) <> ""
            rdoBtn6.Visible = btnList(5) <> ""
            rdoBtn7.Visible = btnList(6) <> ""
            rdoBtn8.Visible = btnList(7) <> ""
            rdoBtn9.Visible = btnList(8) <> ""
            rdoBtn10.Visible = btnList(9) <> ""
            rdoBtn11.Visible = btnList(10) <> ""
            rdoBtn12.Visible = btnList(11) <> ""
            tbnBtn1.Visible = False
            tbnBtn2.Visible = False
            tbnBtn3.Visible = False
            tbnBtn4.Visible = False
            tbnBtn5.Visible = False
            tbnBtn6.Visible = False
            tbnBtn7.Visible = False
            tbnBtn8.Visible = False
            tbnBtn9.Visible = False
            tbnBtn10.Visible = False
            tbnBtn11.Visible = False
            tbnBtn12.Visible = False
        Else
            ' Hidden radios keep their checked state, so the selection survives a switch between
            ' modes.
            rdoBtn1.Visible = False
            rdoBtn2.Visible = False
            rdoBtn3.Visible = False
            rdoBtn4.Visible = False
            rdoBtn5.Visible = False
            rdoBtn6.Visible = False
            rdoBtn7.Visible = False
            rdoBtn8.Visible = False
            rdoBtn9.Visible = False
            rdoBtn10.Visible = False
            rdoBtn11.Visible = False
            rdoBtn12.Visible = False
            ' The raw title is passed on; subSetBtn handles Nothing itself.
            subSetBtn(tbnBtn1, Prp_BtnTitle1)
            subSetBtn(tbnBtn2, Prp_BtnTitle2)
            subSetBtn(tbnBtn3, Prp_BtnTitle3)
            subSetBtn(tbnBtn4, Prp_BtnTitle4)
            subSetBtn(tbnBtn5, Prp_BtnTitle5)
            subSetBtn(tbnBtn6, Prp_BtnTitle6)
            subSetBtn(tbnBtn7, Prp_BtnTitle7)
            subSetBtn(tbnBtn8, Prp_BtnTitle8)
            subSetBtn(tbnBtn9, Prp_BtnTitle9)
            subSetBtn(tbnBtn10, Prp_BtnTitle10)
            subSetBtn(tbnBtn11, Prp_BtnTitle11)
            subSetBtn(tbnBtn12, Prp_BtnTitle12)
        End If
    End Sub

    ''' <summary>
    ''' RdoBtn,TbnBtnのテキスト設定
    ''' </summary>
    Private Sub subSetBtnText(ByVal value As String, ByRef rdoBtn As System.Windows.Forms.RadioButton, _
                              ByRef tbnBtn As tbnToggleBtn)
        ' Both controls get the same caption so a mode switch shows identical text and
        ' fncGetBntCnt can read the toggle text in either mode.
        rdoBtn.Text = value
        tbnBtn.Text = value
    End Sub

    ''' <summary>
    ''' 選択中ボタンのタイトルを取得
    ''' </summary>
    Public Function fncGetBtnSelectedTitle() As String
        Dim strBtnTitle As String = ""
        ' Any index outside 0 to 11, such as -1, returns "". Trim is called directly, so the title
        ' at the selected index must not be Nothing.
        Select Case Prp_BtnSelectedIdx
            Case 0
                strBtnTitle = Prp_BtnTitle1.Trim
            Case 1
                strBtnTitle = Prp_BtnTitle2.Trim
            Case 2
                strBtnTitle = Prp_BtnTitle3.Trim
            Case 3
                strBtnTitle = Prp_BtnTitle4.Trim
            Case 4
                strBtnTitle = Prp_BtnTitle5.Trim
            Case 5
                strBtnTitle = Prp_BtnTitle6.Trim
            Case 6
                strBtnTitle = Prp_BtnTitle7.Trim
            Case 7
                strBtnTitle = Prp_BtnTitle8.Trim
            Case 8
                strBtnTitle = Prp_BtnTitle9.Trim
            Case 9
                strBtnTitle = Prp_BtnTitle10.Trim
            Case 10
                strBtnTitle = Prp_BtnTitle11.Trim
            Case 11
                strBtnTitle = Prp_BtnTitle12.Trim
        End Select
        Return strBtnTitle
    End Function

    ''' <summary>
    ''' ラジオボタンの数取得
    ''' </summary>
    Public Function fncGetBntCnt() As Integer
        '2015/12/18 Ver.2.8.0.0  条件追加
        'ボタン数を12までに変更 
        Dim intCnt As Integer = 0
        Dim i As Integer
        For i = 0 To rdoBtn.Length - 1
            ' Counts the slots whose toggle caption is not blank, whatever the mode or visibility.
            ' For titles "A", " ", "B" with the rest empty, the result is 2.
            If tbnBtn(i).Text.Trim.Length > 0 Then
                intCnt = intCnt + 1
            End If
        Next
        Return intCnt
    End Function

    ''' <summary>
    ''' TbnBtnによる、ボタン表示設定処理
    ''' </summary>
    ''' <param name="prm_btn">対象ボタン</param>
    ''' <param name="prm_btn_text">設定テキスト</param>
    Private Sub subSetBtn(ByVal prm_btn As tbnToggleBtn, ByVal prm_btn_text As String)
        ' An empty or null title hides the toggle. A whitespace-only title shows it disabled,
        ' which keeps a gap in the layout, and any other title shows it enabled.
        Dim btn_text As String = If(IsNothing(prm_btn_text), "", prm_btn_text)
        'テキストが無い場合は、削除
        If btn_text.Length() = 0 Then
            prm_btn.visible = False
        Else
            prm_btn.visible = True
            'テキストが空白のみの場合は、非アクティブ
            If btn_text.Trim().Length() = 0 Then
                prm_btn.Enabled = False
            Else
                prm_btn.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' ボタン押下制御
    ''' </summary>
    ''' <param name="prm_intIdx">対象インデキス</param>
    ''' <param name="prm_blnEnable">押下制御フラグ</param>
    Public Sub subBntEnable(ByVal prm_intIdx As Integer, Optional ByVal prm_blnEnable As Boolean = True)
        '一覧数以上はエラー
        If prm_intIdx < 0 Or prm_intIdx >= rdoBtn.Length Then
            Exit Sub
        End If
        ' Only the set for the current mode is changed. In toggle mode the next title or mode
        ' change resets Enabled through subSetBtn, replacing this value.
        If _Prp_TbnMode Then
            tbnBtn(prm_intIdx).Enabled = prm_blnEnable
        Else
            rdoBtn(prm_intIdx).Enabled = prm_blnEnable
        End If
    End Sub

    ''' <summary>
    ''' ボタン表示制御
    ''' </summary>
    ''' <param name="prm_intIdx">対象インデキス</param>
    ''' <param name="prm_blnVisible">表示制御フラグ</param>
    Public Sub subBtnVisible(ByVal prm_intIdx As Integer, Optional ByVal prm_blnVisible As Boolean = True)
        '一覧数以上はエラー
        If prm_intIdx < 0 Or prm_intIdx >= rdoBtn.Length Then
            Exit Sub
        End If
        ' This per-slot setting lasts only until a title or the mode changes, because the
        ' parameterless subBtnVisible recomputes every slot.
        If _Prp_TbnMode Then
            tbnBtn(prm_intIdx).Visible = prm_blnVisible
        Else
            rdoBtn(prm_intIdx).Visible = prm_blnVisible
        End If
    End Sub

    ''' <summary>
    ''' 指定ボタンのVisibleを取得する。
    ''' </summary>
    ''' <param name="prm_intIdx">インデックス</param>
    Public Function fncGetBtnVisible(ByVal prm_intIdx As Integer) As Boolean
        ' An out-of-range index reports False.
        Dim blnRet As Boolean = False
        '一覧数以上はエラー
        If prm_intIdx < 0 Or prm_intIdx >= rdoBtn.Length Then
            Return blnRet
        End If
        If _Prp_TbnMode Then
            ' The Visible getter also returns False while the control or one of its parents is not
            ' shown.
            blnRet = tbnBtn(prm_intIdx).Visible
        Else
            blnRet = rdoBtn(prm_intIdx).Visible
        End If
        Return blnRet
    End Function

    ''' <summary>
    ''' 最大ボタン数を取得する
    ''' </summary>
    Public Function fncGetMaxBtnCnt() As Integer
        ' This is the array length, 12, as set in the constructor.
        Return rdoBtn.Length
    End Function

#Region "プロパティ定義"
    <Description(""), DefaultValue(GetType(System.Drawing.Size), pri_conBtnSizeStr)> _
    Public Property Prp_BtnSize As System.Drawing.Size
        Get
            Return _Prp_BtnSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            ' Every control in the flow panel needs a name of at least three characters. Names
            ' starting with "pnl" are spacers and are skipped; radios and toggles are resized.
            For Each ctl As Control In Me.flpFlpPnl.Controls
                Dim ctlName As String = ctl.Name.Substring(0, 3)
                If ctlName <> "pnl" Then
                    ctl.Size = value
                    If ctlName = "tbn" Then
                        With CType(ctl, tbnToggleBtn)
                            ' Assigning Prp_Selected its own value makes the toggle's setter run
                            ' again after the resize.
                            .Prp_Selected = .Prp_Selected
                        End With
                    End If
                End If
            Next
            _Prp_BtnSize = value
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conPaddingLeft)> _
    Public Property Prp_PaddingLeft As Integer
        Get
            Return _Prp_PaddingLeft
        End Get
        Set(ByVal value As Integer)
            _Prp_PaddingLeft = value
            ' Only the left padding of the flow panel is set; the other sides are set to zero.
            Me.flpFlpPnl.Padding = New System.Windows.Forms.Padding(value, 0, 0, 0)
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle1)> _
    Public Property Prp_BtnTitle1 As String
        Get
            Return _Prp_BtnTitle1
        End Get
        Set(ByVal value As String)
            ' Each title setter updates both controls of its slot and then recomputes visibility
            ' for all twelve slots, not just this one.
            _Prp_BtnTitle1 = value
            subSetBtnText(value, Me.rdoBtn1, Me.tbnBtn1)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle2)> _
    Public Property Prp_BtnTitle2 As String
        Get
            Return _Prp_BtnTitle2
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle2 = value
            subSetBtnText(value, Me.rdoBtn2, Me.tbnBtn2)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle3)> _
    Public Property Prp_BtnTitle3 As String
        Get
            Return _Prp_BtnTitle3
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle3 = value
            subSetBtnText(value, Me.rdoBtn3, Me.tbnBtn3)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle4)> _
    Public Property Prp_BtnTitle4 As String
        Get
            Return _Prp_BtnTitle4
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle4 = value
            subSetBtnText(value, Me.rdoBtn4, Me.tbnBtn4)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle5)> _
    Public Property Prp_BtnTitle5 As String
        Get
            Return _Prp_BtnTitle5
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle5 = value
            subSetBtnText(value, Me.rdoBtn5, Me.tbnBtn5)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle6)> _
    Public Property Prp_BtnTitle6 As String
        Get
            Return _Prp_BtnTitle6
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle6 = value
            subSetBtnText(value, Me.rdoBtn6, Me.tbnBtn6)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle7)> _
    Public Property Prp_BtnTitle7 As String
        Get
            Return _Prp_BtnTitle7
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle7 = value
            subSetBtnText(value, Me.rdoBtn7, Me.tbnBtn7)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle8)> _
    Public Property Prp_BtnTitle8 As String
        Get
            Return _Prp_BtnTitle8
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle8 = value
            subSetBtnText(value, Me.rdoBtn8, Me.tbnBtn8)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle9)> _
    Public Property Prp_BtnTitle9 As String
        Get
            Return _Prp_BtnTitle9
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle9 = value
            subSetBtnText(value, Me.rdoBtn9, Me.tbnBtn9)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle10)> _
    Public Property Prp_BtnTitle10 As String
        Get
            Return _Prp_BtnTitle10
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle10 = value
            subSetBtnText(value, Me.rdoBtn10, Me.tbnBtn10)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle11)> _
    Public Property Prp_BtnTitle11 As String
        Get
            Return _Prp_BtnTitle11
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle11 = value
            subSetBtnText(value, Me.rdoBtn11, Me.tbnBtn11)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnTitle12)> _
    Public Property Prp_BtnTitle12 As String
        Get
            Return _Prp_BtnTitle12
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle12 = value
            subSetBtnText(value, Me.rdoBtn12, Me.tbnBtn12)
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conTbnMode)> _
    Public Property Prp_TbnMode As Boolean
        Get
            Return _Prp_TbnMode
        End Get
        Set(ByVal value As Boolean)
            ' Switching the mode swaps which set is shown, while titles and the selected index
            ' stay as they are.
            _Prp_TbnMode = value
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(pri_conBtnSelectedIdx)> _
    Public Property Prp_BtnSelectedIdx As Integer
        Get
            Return _Prp_BtnSelectedIdx
        End Get
        Set(ByVal value As Integer)
            ' The previous toggle is cleared first, while the field still holds the old index.
            If _Prp_BtnSelectedIdx > -1 Then
                Me.tbnBtn(_Prp_BtnSelectedIdx).Prp_Selected = False
                Me.tbnBtn(_Prp_BtnSelectedIdx).TabStop = False
            End If
            If value > -1 Then
                Me.tbnBtn(value).Prp_Selected = True
                ' If the radio was not already checked, this raises CheckedChanged and runs
                ' rdoCheckedChanged, which sets the field and raises the selection events. If it
                ' was already checked, nothing is raised.
                Me.rdoBtn(value).Checked = True
                Me.tbnBtn(value).TabStop = True
                _Prp_BtnSelectedIdx = value
            End If
            ' A negative value only deselects the current toggle. The stored index becomes that
            ' negative value only in toggle mode; in radio mode it keeps the old index.
            If Prp_TbnMode Then
                _Prp_BtnSelectedIdx = value
            End If
            Me.Invalidate()
        End Set
    End Property
    <Description("FLPパネルの、フォントサイズを取得・設定します。"), DefaultValue(pri_conFontSize)> _
    Public Property Prp_FlpFontSize As clsEnum.e_font_size
        Get
            Return _Prp_FlpFontSize
        End Get
        Set(ByVal value As clsEnum.e_font_size)
            _Prp_FlpFontSize = value
            Me.flpFlpPnl.Prp_FontSize = value
            ' The enum value, cast to Integer, is used as the font's point size.
            Me.flpFlpPnl.Font = New System.Drawing.Font("ＭＳ ゴシック", CType(value, Integer))
            Me.Invalidate()
        End Set
    End Property
    <Description("前回の選択インデックスと同一の場合にイベントを発生させるかを取得・設定します。"), DefaultValue(pri_conBtnEvtRaise)> _
    Public Property Prp_BtnEvtRaise As Boolean
        Get
            Return _Prp_BtnEvtRaise
        End Get
        Set(ByVal value As Boolean)
            ' This only changes how subToggleBtn_Click treats a click on the toggle that is
            ' already selected.
            _Prp_BtnEvtRaise = value
            Me.Invalidate()
        End Set
    End Property
    <Description(""), DefaultValue(GetType(System.Drawing.Size), pri_conSpaceSizeStr)> _
    Public Property Prp_SpaceSize As System.Drawing.Size
        Get
            Return _Prp_SpaceSize
        End Get
        Set(ByVal Value As System.Drawing.Size)
            For Each ctl As Control In Me.flpFlpPnl.Controls
                Dim ctlName As String = ctl.Name.Substring(0, 3)
                If ctlName = "pnl" Then
                    ' A zero width or height, as in (0, 10), hides every spacer and leaves its
                    ' size unchanged. Otherwise the spacers take the size and are shown.
                    If Value.Height = 0 Or Value.Width = 0 Then
                        ctl.Visible = False
                    Else
                        ctl.Size = Value
                        ctl.Visible = True
                    End If
                End If
            Next
            _Prp_SpaceSize = Value
            Me.Invalidate()
        End Set
    End Property
    <Description("オプションのみ表示の場合に、フォーカスを設定するかの設定")>
    <DefaultValue(pri_conBorderLineVisible)>
    Public Property Prp_BoderLineVisible() As Boolean
        Get
            Return _Prp_BorderLineVisible
        End Get
        Set(ByVal Value As Boolean)
            _Prp_BorderLineVisible = Value
            Dim i As Integer
            ' Only the radio buttons receive this value; the toggles are not touched, and no
            ' repaint is requested.
            For i = 0 To rdoBtn.Length - 1
                rdoBtn(i).Prp_BoderLineVisible = Value
            Next
        End Set
    End Property
#End Region
End Class
