''' <summary>
''' Groups up to thirteen options in a flow panel, each backed by a radio button and a toggle button
''' at the same index, and shows one set or the other depending on Prp_TbnMode. Title properties
''' write the text to both controls of a pair and then rebuild visibility for all thirteen, so a
''' blank title removes that option. Selection is one index shared by both sets. The radio
''' CheckedChanged handler and Prp_BtnSelectedIdx keep the toggle highlight and the checked radio in
''' step and raise the change events. Toggle clicks pass through a cancellable before-event and then
''' through the selection property.
''' </summary>
Public Class uscRadioGrpEx2
    Inherits uscBaseOrg
#Region "定数宣言"
    '★親画面でプロパティ設定
    Private Const pri_conBtnSizeWidth As String = "120"       '各ボタンデフォルトの幅
    Private Const pri_conBtnSizeHeight As String = "23"      '各ボタンデフォルトの高さ

    ''' <summary>
    ''' Must stay equal to the width and height constants above, because the designer parses this
    ''' text as a Size through DefaultValue to decide whether Prp_BtnSize differs from its default.
    ''' </summary>
    Private Const pri_conBtnSizeStr As String = "120, 23"
    Private Const pri_conBtnHeight As Integer = 23            'ボタン高さ
    Private Const pri_conPaddingLeft As Integer = 18
    Private Const pri_conMultiSelMode As Boolean = False      '複数選択モード

    'プロパティに初期値を設定する定数
    Private Const pri_conBtnSelectedIdx As Integer = 0        '初期状態の選択済みボタン。e_rdo_btn_idx列挙で指定
    ''' <summary>
    ''' Only titles 1 to 3 are non-empty, so a new instance shows three options. The constructor
    ''' writes these three from the constants and blanks the rest with literals.
    ''' </summary>
    Private Const pri_conBtnTitle1 As String = "Rdo1"         'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle2 As String = "Rdo2"         'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle3 As String = "Rdo3"         'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle4 As String = ""        'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle5 As String = ""         'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle6 As String = ""         'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle7 As String = ""         'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle8 As String = ""         'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle9 As String = ""         'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle10 As String = ""        'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle11 As String = ""        'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle12 As String = ""        'ボタンのタイトル設定。初期状態にての書き込み
    Private Const pri_conBtnTitle13 As String = ""        'ボタンのタイトル設定。初期状態にての書き込み

    Private Const pri_conTbnMode As Boolean = False                '押下したボタンよりも再選択させるか
    Private Const pri_conBtnEvtRaise As Boolean = False           '押下したボタンよりもイベントを上げるかを
    Private Const pri_conSpaceSizeWidth As String = "0"
    Private Const pri_conSpaceSizeHeight As String = "0"
    Private Const pri_conSpaceSizeStr As String = pri_conSpaceSizeWidth & ", " & pri_conSpaceSizeHeight

    Private Const pri_conBorderLineVisible As Boolean = False

#End Region

#Region "クラスプライベート変数"
    'プロパティに連動していないコントロール制御のための変数
    Private rdoBtn() As rdoRadioButton
    ''' <summary>
    ''' Index i of rdoBtn and tbnBtn form one option pair, matching Prp_BtnTitle(i+1) and the
    ''' selection index i.
    ''' </summary>
    Private tbnBtn() As tbnToggleBtn

#End Region

#Region "イベントプロパティ"
    ''' <summary>
    ''' Raised from rdoCheckedChanged whenever a radio becomes checked, with the zero-based index.
    ''' This includes changes made through Prp_BtnSelectedIdx in either mode, since that setter
    ''' always checks the radio.
    ''' </summary>
    Public Event evtCheckedChanged(ByVal prm_Index As Integer)
    Public Event evtCheckedChangedSender(ByVal sender As Object, ByVal prm_Index As Integer)
    Public Event evtToggleBtnClick(ByVal prm_Index As Integer)
    ''' <summary>
    ''' Raised before a toggle click is applied; a handler sets prm_Cancel to True to leave the
    ''' selection unchanged and suppress evtToggleBtnClick.
    ''' </summary>
    Public Event evtBeforeToggleBtnClick(ByRef prm_Cancel As Boolean)
#End Region

#Region "クラスプライベートプロパティ"

#End Region

#Region "クラスコンストラクタ"
    ''' <summary>
    ''' Builds the index arrays first because the property setters below index into them, then
    ''' applies defaults. The CheckedChanged and click handlers are attached only in the final loop,
    ''' so checking rdoBtn(0) while setting Prp_BtnSelectedIdx raises no events during construction.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        With Me
            'プロパティに連動していないコントロール制御のための配列
            rdoBtn = New rdoRadioButton() {rdoBtn1, rdoBtn2, rdoBtn3, rdoBtn4, rdoBtn5, rdoBtn6,
                                           rdoBtn7, rdoBtn8, rdoBtn9, rdoBtn10, rdoBtn11, rdoBtn12, rdoBtn13}

            tbnBtn = New tbnToggleBtn() {tbnBtn1, tbnBtn2, tbnBtn3, tbnBtn4, tbnBtn5, tbnBtn6,
                                         tbnBtn7, tbnBtn8, tbnBtn9, tbnBtn10, tbnBtn11, tbnBtn12, tbnBtn13}

            'プロパティ初期化
            .Prp_BtnSize = New Size(pri_conBtnSizeWidth, pri_conBtnSizeHeight)
            Prp_PaddingLeft = pri_conPaddingLeft
            Prp_BtnTitle1 = pri_conBtnTitle1
            Prp_BtnTitle2 = pri_conBtnTitle2
            Prp_BtnTitle3 = pri_conBtnTitle3
            Prp_BtnTitle4 = ""
            Prp_BtnTitle5 = ""
            Prp_BtnTitle6 = ""
            Prp_BtnTitle7 = ""
            Prp_BtnTitle8 = ""
            Prp_BtnTitle9 = ""
            Prp_BtnTitle10 = ""
            Prp_BtnTitle11 = ""
            Prp_BtnTitle12 = ""
            Prp_BtnTitle13 = ""

            Prp_TbnMode = False

            ' The field is still 0 at this point, so the setter clears toggle 0, then highlights
            ' toggle 0 and checks radio 0.
            Prp_BtnSelectedIdx = pri_conBtnSelectedIdx

            ' The setter passes the enum's underlying value as the font's em size.
            Prp_FlpFontSize = clsEnum.e_font_size.fontsize_12

            Prp_BtnEvtRaise = pri_conBtnEvtRaise

            'つらいので、最高サイズを限りなく小さくしておく
            For i As Integer = 0 To rdoBtn.Length - 1
                rdoBtn(i).MinimumSize = New Size(0, 0)
                rdoBtn(i).MaximumSize = New Size(0, 0)
                tbnBtn(i).MinimumSize = New Size(0, 0)
                tbnBtn(i).MaximumSize = New Size(0, 0)

                ' Every radio shares one handler, which finds the sender's index by reference in
                ' rdoBtn; every toggle likewise shares one click handler.
                AddHandler rdoBtn(i).CheckedChanged, AddressOf rdoCheckedChanged
                AddHandler tbnBtn(i).EvtToggleBtn_Click, AddressOf subToggleBtn_Click
            Next
        End With

    End Sub
#End Region

#Region "クラスイベントプロシージャ"
    ''' <summary>
    ''' A radio switch fires CheckedChanged on both the button losing the check and the one gaining
    ''' it; only the gaining one is acted on, so each selection raises the events once. The handler
    ''' finds the sender's index, moves the toggle highlight and TabStop from the previous index to
    ''' it, stores the index and raises both change events. As a result, only the selected toggle is
    ''' reached by Tab.
    ''' </summary>
    Private Sub rdoCheckedChanged(sender As Object, e As EventArgs)
        If Not sender.checked Then
            Exit Sub
        End If
        Dim I As Integer = 0
        For I = 0 To rdoBtn.Length - 1
            If rdoBtn(I).Equals(sender) Then
                Exit For
            End If
        Next
        ' The field is written, not the property; the toggle buttons are brought in line here.
        If _Prp_BtnSelectedIdx > -1 Then
            tbnBtn(_Prp_BtnSelectedIdx).Prp_Selected = False
            tbnBtn(_Prp_BtnSelectedIdx).TabStop = False
        End If
        tbnBtn(I).Prp_Selected = True
        tbnBtn(I).TabStop = True
        _Prp_BtnSelectedIdx = I
        RaiseEvent evtCheckedChanged(I)
        RaiseEvent evtCheckedChangedSender(Me, I)
    End Sub

    ''' <summary>
    ''' Example: with index 2 selected and Prp_BtnEvtRaise False, clicking toggle 2 does nothing.
    ''' Clicking toggle 4 raises evtBeforeToggleBtnClick and, if not cancelled, sets
    ''' Prp_BtnSelectedIdx to 4. Checking rdoBtn(4) there raises evtCheckedChanged(4), and
    ''' evtToggleBtnClick(4) follows.
    ''' </summary>
    Private Sub subToggleBtn_Click(sender As Object, e As EventArgs)
        Dim I As Integer = 0
        For I = 0 To tbnBtn.Length - 1
            If tbnBtn(I).Equals(sender) Then
                Exit For
            End If
        Next

        ' With Prp_BtnEvtRaise True, a click on the already selected toggle still runs the
        ' before-event and raises evtToggleBtnClick. The radio is already checked in that case, so
        ' evtCheckedChanged is not raised again.
        If _Prp_BtnEvtRaise = True OrElse _Prp_BtnSelectedIdx <> I Then
            Dim blnCancel As Boolean = False
            RaiseEvent evtBeforeToggleBtnClick(blnCancel)

            If blnCancel = False Then
                ' Going through the property rather than the field also checks the matching radio,
                ' keeping both sets in step.
                Prp_BtnSelectedIdx = I
                RaiseEvent evtToggleBtnClick(I)
            End If
        End If

    End Sub
#End Region

#Region "クラスメソッド"
    ''' <summary>
    ''' Routes the base class's font-size hook to subSetFontSizeEx.
    ''' </summary>
    Protected Overrides Sub subSetFontSize(prm_value As clsEnum.e_font_size)
        subSetFontSizeEx(prm_value)
    End Sub

    ''' <summary>
    ''' Called by every title setter and by Prp_TbnMode, so it recomputes all thirteen pairs on each
    ''' call. Nothing titles are treated as empty strings.
    ''' </summary>
    Private Sub subBtnVisible()
        Dim BntText(12) As String

        BntText(0) = If(IsNothing(Prp_BtnTitle1), "", Prp_BtnTitle1)
        BntText(1) = If(IsNothing(Prp_BtnTitle2), "", Prp_BtnTitle2)
        BntText(2) = If(IsNothing(Prp_BtnTitle3), "", Prp_BtnTitle3)
        BntText(3) = If(IsNothing(Prp_BtnTitle4), "", Prp_BtnTitle4)
        BntText(4) = If(IsNothing(Prp_BtnTitle5), "", Prp_BtnTitle5)
        BntText(5) = If(IsNothing(Prp_BtnTitle6), "", Prp_BtnTitle6)
        BntText(6) = If(IsNothing(Prp_BtnTitle7), "", Prp_BtnTitle7)
        BntText(7) = If(IsNothing(Prp_BtnTitle8), "", Prp_BtnTitle8)
        BntText(8) = If(IsNothing(Prp_BtnTitle9), "", Prp_BtnTitle9)
        BntText(9) = If(IsNothing(Prp_BtnTitle10), "", Prp_BtnTitle10)
        BntText(10) = If(IsNothing(Prp_BtnTitle11), "", Prp_BtnTitle11)
        BntText(11) = If(IsNothing(Prp_BtnTitle12), "", Prp_BtnTitle12)
        BntText(12) = If(IsNothing(Prp_BtnTitle13), "", Prp_BtnTitle13)

        ' Radio mode: a radio is shown when its title is non-empty, even if it is only spaces, and
        ' every toggle is hidden.
        If _Prp_TbnMode = False Then

            rdoBtn1.Visible = If(BntText(0) = "", False, True)
            rdoBtn2.Visible = If(BntText(1) = "", False, True)
            rdoBtn3.Visible = If(BntText(2) = "", False, True)
            rdoBtn4.Visible = If(BntText(3) = "", False, True)
            rdoBtn5.Visible = If(BntText(4) = "", False, True)
            rdoBtn6.Visible = If(BntText(5) = "", False, True)
            rdoBtn7.Visible = If(BntText(6) = "", False, True)
            rdoBtn8.Visible = If(BntText(7) = "", False, True)
            rdoBtn9.Visible = If(BntText(8) = "", False, True)
            rdoBtn10.Visible = If(BntText(9) = "", False, True)
            rdoBtn11.Visible = If(BntText(10) = "", False, True)
            rdoBtn12.Visible = If(BntText(11) = "", False, True)
            rdoBtn13.Visible = If(BntText(12) = "", False, True)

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
            tbnBtn13.Visible = False
        Else

            ' Toggle mode: all radios are hidden, and subSetBtn decides each toggle's Visible and
            ' Enabled state from its title.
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
            rdoBtn13.Visible = False

            ' Because this re-applies Enabled on every toggle, any title change in toggle mode
            ' overrides an earlier subBntEnable call.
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
            subSetBtn(tbnBtn13, Prp_BtnTitle13)

        End If
    End Sub
    ''' <summary>
    ''' Writes the same text to both controls of a pair, so switching Prp_TbnMode needs no text copy
    ''' and fncGetBntCnt can read the toggle text in either mode.
    ''' </summary>
    Private Sub subSetBtnText(value As String, ByRef rdoBtn As RadioButton, ByRef tbnBtn As tbnToggleBtn)
        rdoBtn.Text = value
        tbnBtn.Text = value
    End Sub

    ''' <summary>
    ''' プロパティで設定したラベル名称を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetBtnSelectedTitle() As String
        ' Any index outside 0 to 12, such as -1 for no selection, falls through the Select Case
        ' and returns an empty string. Matched titles are returned trimmed.
        Dim strName As String = ""
        Select Case Prp_BtnSelectedIdx
            Case 0
                strName = Prp_BtnTitle1.Trim
            Case 1
                strName = Prp_BtnTitle2.Trim
            Case 2
                strName = Prp_BtnTitle3.Trim
            Case 3
                strName = Prp_BtnTitle4.Trim
            Case 4
                strName = Prp_BtnTitle5.Trim
            Case 5
                strName = Prp_BtnTitle6.Trim
            Case 6
                strName = Prp_BtnTitle7.Trim
            Case 7
                strName = Prp_BtnTitle8.Trim
            Case 8
                strName = Prp_BtnTitle9.Trim
            Case 9
                strName = Prp_BtnTitle10.Trim
            Case 10
                strName = Prp_BtnTitle11.Trim
            Case 11
                strName = Prp_BtnTitle12.Trim
            Case 12
                strName = Prp_BtnTitle13.Trim
        End Select

        Return strName
    End Function

    ''' <summary>
    ''' 表示ラジオボタン数を取得する(Visibleに依存しない)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetBntCnt() As Integer
        ' Counts toggle texts that are non-blank after trimming. Example: titles Rdo1, Rdo2, Rdo3
        ' plus a single space in slot 4 give 3, even though slot 4 is shown, disabled, in toggle
        ' mode.
        Dim intCnt_ As Integer = 0

        For i_ As Integer = 0 To rdoBtn.Length - 1
            If tbnBtn(i_).Text.Trim.Length > 0 Then
                intCnt_ += 1
            End If
        Next

        Return intCnt_


    End Function

    ''' <summary>
    ''' Empty text hides the toggle. Text of only spaces keeps it visible but disabled, holding a
    ''' slot in the flow layout. Any other text shows it enabled. The Object parameter makes Visible
    ''' and Enabled late-bound calls.
    ''' </summary>
    Private Sub subSetBtn(prm_btn As Object, prm_btn_text As String)
        Dim strBtnText_ As String = If(IsNothing(prm_btn_text), "", prm_btn_text)
        If strBtnText_.Length = 0 Then
            prm_btn.visible = False
        Else
            prm_btn.visible = True

            If strBtnText_.Trim.Length = 0 Then
                prm_btn.Enabled = False
            Else
                prm_btn.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>無効・有効を設定する：工事中</summary>
    ''' <param name="prm_intIdx">対象インデックス</param>
    ''' <param name="prm_blnEnable">変更値</param>
    ''' <remarks></remarks>
    Public Sub subBntEnable(prm_intIdx As Int32, Optional prm_blnEnable As Boolean = True)
        ' Indexes outside 0 to 12 are ignored without error.
        If prm_intIdx < 0 Or prm_intIdx >= rdoBtn.Length Then
            Exit Sub
        End If

        ' Only the control of the current mode is changed, so switching Prp_TbnMode afterwards
        ' does not carry the setting to the other set.
        If _Prp_TbnMode Then
            tbnBtn(prm_intIdx).Enabled = prm_blnEnable
        Else
            rdoBtn(prm_intIdx).Enabled = prm_blnEnable
        End If
    End Sub

    ''' <summary>
    ''' Tooltips are set only on the toggle buttons: each shows its current text when
    ''' prm_tool_tip_view is True and is cleared otherwise. Later title changes do not refresh them.
    ''' </summary>
    Public Sub subSetBtnText(prm_tool_tip_view As Boolean)
        For i_ As Integer = 0 To rdoBtn.Length - 1
            ToolTip1.SetToolTip(tbnBtn(i_), If(prm_tool_tip_view = True, tbnBtn(i_).Text, ""))
        Next

    End Sub


#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Children are told apart by the first three letters of their Name. Spacer panels starting
    ''' with pnl keep their size; toggles and all other children take the new size.
    ''' </summary>
    <ComponentModel.DefaultValue(GetType(Size), pri_conBtnSizeStr)> _
    <ComponentModel.Description("")> _
    Public Property Prp_BtnSize As Size
        Get
            Return _Prp_BtnSize
        End Get
        Set(value As Size)
            For Each ctl As Control In flpFlpPnl.Controls
                Select Case ctl.Name.Substring(0, 3)
                    Case "pnl"
                        '何もしない
                    Case "tbn"
                        ctl.Size = value
                        Dim tgl_btn As tbnToggleBtn = DirectCast(ctl, tbnToggleBtn)
                        ' Assigning the current value back runs the Prp_Selected setter again
                        ' after the resize.
                        tgl_btn.Prp_Selected = tgl_btn.Prp_Selected
                    Case Else
                        ctl.Size = value
                End Select
            Next
            _Prp_BtnSize = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Only the flow panel's left padding is set; top, right and bottom are forced to 0.
    ''' </summary>
    <ComponentModel.Description("")> _
    <ComponentModel.DefaultValue(pri_conPaddingLeft)> _
    Public Property Prp_PaddingLeft As Integer
        Get
            Return _Prp_PaddingLeft
        End Get
        Set(value As Integer)
            _Prp_PaddingLeft = value
            flpFlpPnl.Padding = New Padding(value, 0, 0, 0)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Each title setter follows the same order: store the field, copy the text to both controls of
    ''' the pair, then rerun subBtnVisible so that an empty or Nothing title hides that option.
    ''' </summary>
    <ComponentModel.DefaultValue(pri_conBtnTitle1)> _
    <ComponentModel.Description("")> _
    Public Property Prp_BtnTitle1 As String
        Get
            Return _Prp_BtnTitle1
        End Get
        Set(value As String)
            _Prp_BtnTitle1 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn1, tbnBtn1)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The literal here must match pri_conBtnTitle2 for the designer to treat Rdo2 as the unchanged
    ''' default.
    ''' </summary>
    <ComponentModel.Description("")> _
    <ComponentModel.DefaultValue("Rdo2")> _
    Public Property Prp_BtnTitle2 As String
        Get
            Return _Prp_BtnTitle2
        End Get
        Set(value As String)
            _Prp_BtnTitle2 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn2, tbnBtn2)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.DefaultValue(pri_conBtnTitle3)> _
    <ComponentModel.Description("")> _
    Public Property Prp_BtnTitle3 As String
        Get
            Return _Prp_BtnTitle3
        End Get
        Set(value As String)
            _Prp_BtnTitle3 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn3, tbnBtn3)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Titles 4 to 13 default to empty, so their options stay hidden until a title is set.
    ''' </summary>
    <ComponentModel.DefaultValue("")> _
     <ComponentModel.Description("")> _
    Public Property Prp_BtnTitle4 As String
        Get
            Return _Prp_BtnTitle4
        End Get
        Set(value As String)
            _Prp_BtnTitle4 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn4, tbnBtn4)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.DefaultValue("")> _
    <ComponentModel.Description("")> _
    Public Property Prp_BtnTitle5 As String
        Get
            Return _Prp_BtnTitle5
        End Get
        Set(value As String)
            _Prp_BtnTitle5 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn5, tbnBtn5)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.Description("")> _
            <ComponentModel.DefaultValue("")> _
    Public Property Prp_BtnTitle6 As String
        Get
            Return _Prp_BtnTitle6
        End Get
        Set(value As String)
            _Prp_BtnTitle6 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn6, tbnBtn6)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.Description("")> _
                   <ComponentModel.DefaultValue("")> _
    Public Property Prp_BtnTitle7 As String
        Get
            Return _Prp_BtnTitle7
        End Get
        Set(value As String)
            _Prp_BtnTitle7 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn7, tbnBtn7)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.DefaultValue("")> _
     <ComponentModel.Description("")> _
    Public Property Prp_BtnTitle8 As String
        Get
            Return _Prp_BtnTitle8
        End Get
        Set(value As String)
            _Prp_BtnTitle8 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn8, tbnBtn8)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.Description("")> _
                    <ComponentModel.DefaultValue("")> _
    Public Property Prp_BtnTitle9 As String
        Get
            Return _Prp_BtnTitle9
        End Get
        Set(value As String)
            _Prp_BtnTitle9 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn9, tbnBtn9)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.DefaultValue("")> _
    <ComponentModel.Description("")> _
        Public Property Prp_BtnTitle10 As String
        Get
            Return _Prp_BtnTitle10
        End Get
        Set(value As String)
            _Prp_BtnTitle10 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn10, tbnBtn10)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.DefaultValue("")> _
     <ComponentModel.Description("")> _
    Public Property Prp_BtnTitle11 As String
        Get
            Return _Prp_BtnTitle11
        End Get
        Set(value As String)
            _Prp_BtnTitle11 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn11, tbnBtn11)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.Description("")> _
            <ComponentModel.DefaultValue("")> _
    Public Property Prp_BtnTitle12 As String
        Get
            Return _Prp_BtnTitle12
        End Get
        Set(value As String)
            _Prp_BtnTitle12 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn12, tbnBtn12)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    <ComponentModel.DefaultValue("")> _
     <ComponentModel.Description("")> _
    Public Property Prp_BtnTitle13 As String
        Get
            Return _Prp_BtnTitle13
        End Get
        Set(value As String)
            _Prp_BtnTitle13 = value

            'リセット①ボタンタイトルを変更する
            subSetBtnText(value, rdoBtn13, tbnBtn13)

            'リセット②ボタンタイトル
            subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Switching mode swaps which button set is visible and moves lblTitle down 5 pixels in toggle
    ''' mode, or back to 0 otherwise, keeping its X position. The selection carries over because
    ''' both sets share _Prp_BtnSelectedIdx.
    ''' </summary>
    <ComponentModel.DefaultValue(pri_conTbnMode)> _
     <ComponentModel.Description("")> _
    Public Property Prp_TbnMode As Boolean
        Get
            Return _Prp_TbnMode
        End Get
        Set(value As Boolean)
            _Prp_TbnMode = value
            subBtnVisible()
            Me.lblTitle.Location = New Point(Me.lblTitle.Location.X, If(_Prp_TbnMode, 5, 0))
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Clears the highlight and TabStop of the previous toggle, then for a non-negative value
    ''' highlights the new toggle and checks its radio. That Checked change fires rdoCheckedChanged,
    ''' which raises evtCheckedChanged if the radio was not already checked. A value of -1 only
    ''' clears the old toggle: in radio mode the field keeps the old index and that radio stays
    ''' checked, while in toggle mode the field becomes -1. Valid values are -1 to 12.
    ''' </summary>
    <ComponentModel.Description("")> _
     <ComponentModel.DefaultValue(pri_conBtnSelectedIdx)> _
    Public Property Prp_BtnSelectedIdx As Integer
        Get
            Return _Prp_BtnSelectedIdx
        End Get
        Set(value As Integer)
            If _Prp_BtnSelectedIdx > -1 Then
                tbnBtn(_Prp_BtnSelectedIdx).Prp_Selected = False
                tbnBtn(_Prp_BtnSelectedIdx).TabStop = False
            End If
            If value > -1 Then
                tbnBtn(value).Prp_Selected = True
                rdoBtn(value).Checked = True
                tbnBtn(value).TabStop = True
                _Prp_BtnSelectedIdx = value
            End If

            If Prp_TbnMode Then
                _Prp_BtnSelectedIdx = value
            End If

            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The enum's underlying value is used as the font's em size. Child buttons take this font from
    ''' flpFlpPnl unless they set their own.
    ''' </summary>
    <ComponentModel.Description("FLPパネルの、フォントサイズを取得・設定します。")> _
      <ComponentModel.DefaultValue(clsEnum.e_font_size.fontsize_12)> _
    Public Property Prp_FlpFontSize As clsEnum.e_font_size
        Get
            Return _Prp_FlpFontSize
        End Get
        Set(value As clsEnum.e_font_size)
            _Prp_FlpFontSize = value
            flpFlpPnl.Font = New Font("ＭＳ ゴシック", value)
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Read only in subToggleBtn_Click; radio selection does not depend on it.
    ''' </summary>
    <ComponentModel.DefaultValue(pri_conBtnEvtRaise)> _
    <ComponentModel.Description("前回の選択インデックスと同一の場合にイベントを発生させるかを取得・設定します。")> _
    Public Property Prp_BtnEvtRaise As Boolean
        Get
            Return _Prp_BtnEvtRaise
        End Get
        Set(value As Boolean)
            _Prp_BtnEvtRaise = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Acts only on children whose Name starts with pnl. If either dimension is 0, as with the
    ''' default 0, 0, the spacers are hidden; otherwise they take this size and are shown. The
    ''' constructor does not call this setter.
    ''' </summary>
    <ComponentModel.Description("")> _
    <ComponentModel.DefaultValue(GetType(Size), pri_conSpaceSizeStr)> _
    Public Property Prp_SpaceSize As Size
        Get
            Return _Prp_SpaceSize
        End Get
        Set(value As Size)
            For Each ctl As Control In flpFlpPnl.Controls
                Select Case ctl.Name.Substring(0, 3)
                    Case "pnl"
                        If value.Height = 0 Or value.Width = 0 Then
                            ctl.Visible = False
                        Else
                            ctl.Size = value
                            ctl.Visible = True

                        End If
                End Select
            Next
            _Prp_SpaceSize = value
            Me.Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Pushes the value to every radio button; the toggle buttons are left unchanged.
    ''' </summary>
    <ComponentModel.Description("オプションのみ表示の場合に、フォーカスを設定するかの設定")> _
        <ComponentModel.DefaultValue(False)> _
        Public Property Prp_BoderLineVisible As Boolean
        Get
            Return _Prp_BorderLineVisible
        End Get
        Set(value As Boolean)
            _Prp_BorderLineVisible = value
            For i_ As Integer = 0 To rdoBtn.Length - 1
                rdoBtn(i_).Prp_BoderLineVisible = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Colors slcPanel rather than the control's own BackColor; the field only echoes the value
    ''' back for the getter.
    ''' </summary>
    <ComponentModel.Description("背景色を設定します")> _
    Public Property Prp_BackColor As Color
        Get
            Return _Prp_BackColor
        End Get
        Set(value As Color)
            Me.slcPanel.BackColor = value
            _Prp_BackColor = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnSize As Size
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
    Private _Prp_BtnTitle13 As String
    Private _Prp_TbnMode As Boolean
    ''' <summary>
    ''' Shared by both button sets, with -1 meaning no selection. rdoCheckedChanged writes it
    ''' directly; all other writes go through Prp_BtnSelectedIdx.
    ''' </summary>
    Private _Prp_BtnSelectedIdx As Integer
    Private _Prp_FlpFontSize As clsEnum.e_font_size
    Private _Prp_BtnEvtRaise As Boolean

    Private _Prp_SpaceSize As Size
    Private _Prp_BorderLineVisible As Boolean
    Private _Prp_BackColor As Color

#End Region
End Class
