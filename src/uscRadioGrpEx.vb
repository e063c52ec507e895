''' <summary>
''' ラジオボタングループ拡張版
''' </summary>
''' <remarks></remarks>
Public Class uscRadioGrpEx
    Inherits uscBaseOrg

    ''' <summary>
    ''' Width and height are kept as strings and parsed with Int32.Parse in the constructor, so they
    ''' must stay equal to the numbers in pri_conBtnSizeStr for the runtime default to match the
    ''' designer default.
    ''' </summary>
    Private Const pri_conBtnSizeWidth As String = "120"
    Private Const pri_conBtnSizeHeight As String = "23"
    ''' <summary>
    ''' DefaultValue(GetType(Size), ...) converts this string through the Size type converter, so
    ''' "120, 23" becomes a 120 by 23 size. When Prp_BtnSize equals it, the designer treats the
    ''' property as unchanged.
    ''' </summary>
    Private Const pri_conBtnSizeStr As String = "120, 23"
    Private Const pri_conBtnHeight As Integer = 23
    Private Const pri_conPaddingLeft As Integer = 18
    Private Const pri_conMultiSelMode As Boolean = False
    Private Const pri_conBtnSelectedIdx As Integer = 0
    ''' <summary>
    ''' Only the first three titles are non-empty, and subBtnVisible hides any button whose title is
    ''' empty. A new control therefore shows three buttons labelled Rdo1 to Rdo3 and hides the other
    ''' nine.
    ''' </summary>
    Private Const pri_conBtnTitle1 As String = "Rdo1"
    Private Const pri_conBtnTitle2 As String = "Rdo2"
    Private Const pri_conBtnTitle3 As String = "Rdo3"
    Private Const pri_conBtnTitle4 As String = ""
    Private Const pri_conBtnTitle5 As String = ""
    Private Const pri_conBtnTitle6 As String = ""
    Private Const pri_conBtnTitle7 As String = ""
    Private Const pri_conBtnTitle8 As String = ""
    Private Const pri_conBtnTitle9 As String = ""
    Private Const pri_conBtnTitle10 As String = ""
    Private Const pri_conBtnTitle11 As String = ""
    Private Const pri_conBtnTitle12 As String = ""
    Private Const pri_conTbnMode As Boolean = False
    Private Const pri_conBtnEvtRaise As Boolean = False
    Private Const pri_conSpaceSizeWidth As String = "0"
    Private Const pri_conSpaceSizeHeight As String = "0"
    Private Const pri_conSpaceSizeStr As String = "0, 0"
    Private Const pri_conBorderLineVisible As Boolean = False


    ''' <summary>
    ''' These parallel arrays are filled in the constructor, and index i in either array is button
    ''' i+1 of that kind. This shared index is the value held by Prp_BtnSelectedIdx and passed with
    ''' every event, so both arrays must keep the same order and a length of twelve.
    ''' </summary>
    Private rdoBtn() As rdoRadioButton
    Private tbnBtn() As tbnToggleBtn

    ''' <summary>
    ''' ラジオボタンチェック変更イベント
    ''' </summary>
    ''' <remarks></remarks>
    Public Event evtCheckedChanged(ByVal prm_Index As Integer)
    ''' <summary>
    ''' Raised together with evtCheckedChanged, with the control itself as sender, so one handler
    ''' can tell apart several groups on a form.
    ''' </summary>
    Public Event evtCheckedChangedSender(ByVal sender As Object, ByVal prm_Index As Integer)

    ''' <summary>
    ''' トグルボタンクリックイベント
    ''' </summary>
    ''' <remarks>趣旨的にラジオボタンとは合わないイベントですが選択値は保存したい時なので用意しました</remarks>
    Public Event evtToggleBtnClick(ByVal prm_Index As Integer)

    ''' <summary>
    ''' トグルボタンクリック(クリック前)イベント
    ''' </summary>
    ''' <remarks>趣旨的にラジオボタンとは合わないイベントですが選択値は保存したい時なので用意しました</remarks>
    Public Event evtBeforeToggleBtnClick(ByRef prm_Cancel As Boolean)

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()
        ' The arrays must be built before any Prp_ property is assigned below, because the
        ' selection setter indexes tbnBtn and rdoBtn and would fail on an unassigned array.
        rdoBtn = New rdoRadioButton() {rdoBtn1, rdoBtn2, rdoBtn3, rdoBtn4, rdoBtn5, _
                                         rdoBtn6, rdoBtn7, rdoBtn8, rdoBtn9, rdoBtn10, _
                                         rdoBtn11, rdoBtn12}
        tbnBtn = New tbnToggleBtn() {tbnBtn1, tbnBtn2, tbnBtn3, tbnBtn4, tbnBtn5, _
                                         tbnBtn6, tbnBtn7, tbnBtn8, tbnBtn9, tbnBtn10, _
                                         tbnBtn11, tbnBtn12}

        ' Assigning through the properties rather than the fields runs their setters, which push
        ' sizes, padding, texts and visibility into the child controls.
        Prp_BtnSize = New Size(Int32.Parse(pri_conBtnSizeWidth), Int32.Parse(pri_conBtnSizeHeight))
        Prp_PaddingLeft = pri_conPaddingLeft

        Prp_BtnTitle1 = pri_conBtnTitle1
        Prp_BtnTitle2 = pri_conBtnTitle2
        Prp_BtnTitle3 = pri_conBtnTitle3
        Prp_BtnTitle4 = pri_conBtnTitle4
        Prp_BtnTitle5 = pri_conBtnTitle5
        Prp_BtnTitle6 = pri_conBtnTitle6
        Prp_BtnTitle7 = pri_conBtnTitle7
        Prp_BtnTitle8 = pri_conBtnTitle8
        Prp_BtnTitle9 = pri_conBtnTitle9
        Prp_BtnTitle10 = pri_conBtnTitle10
        Prp_BtnTitle11 = pri_conBtnTitle11
        Prp_BtnTitle12 = pri_conBtnTitle12

        Prp_TbnMode = pri_conTbnMode
        ' Setting index 0 checks rdoBtn1 and marks tbnBtn1 selected. The CheckedChanged handlers
        ' are only attached in the loop below, so this initial selection raises no
        ' evtCheckedChanged.
        Prp_BtnSelectedIdx = pri_conBtnSelectedIdx
        Prp_FlpFontSize = clsEnum.e_font_size.fontsize_12

        Prp_BtnEvtRaise = pri_conBtnEvtRaise


        'サイズ0をradioボタンの最低、最大に設定できるようにする
        For intIdx As Integer = 0 To rdoBtn.Length - 1
            ' In Windows Forms a minimum or maximum size of 0 by 0 means no limit, so clearing
            ' both lets Prp_BtnSize give the buttons any size, zero included.
            rdoBtn(intIdx).MinimumSize = New Size(0, 0)
            rdoBtn(intIdx).MaximumSize = New Size(0, 0)
            tbnBtn(intIdx).MinimumSize = New Size(0, 0)
            tbnBtn(intIdx).MaximumSize = New Size(0, 0)

            ' Every radio and toggle button shares the same two handlers, which find the button's
            ' index by searching the arrays for the sender.
            AddHandler rdoBtn(intIdx).CheckedChanged, AddressOf rdoCheckedChanged
            AddHandler tbnBtn(intIdx).EvtToggleBtn_Click, AddressOf subToggleBtn_Click
        Next

    End Sub

    ''' <summary>
    ''' Handles CheckedChanged for all twelve radio buttons. A change of selection raises this for
    ''' the button that turns off as well as the one that turns on, so only the checked sender is
    ''' processed. For that button it moves the toggle selection and tab stop to the same index,
    ''' stores the index and raises both change events.
    ''' </summary>
    Private Sub rdoCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        '何も選択してない場合は処理せず
        If Not sender.checked Then
        Else
            Dim intIdx As Integer = 0
            For intIdx = 0 To rdoBtn.Length - 1
                ' Equals compares references here, so the loop stops at the array slot holding the
                ' sender; for example, a sender of rdoBtn3 leaves intIdx at 2.
                If rdoBtn(intIdx).Equals(sender) Then Exit For
            Next
            ' Writes the field rather than the property. That avoids re-running the selection
            ' setter, which would set Checked again; the toggle buttons are brought in line here.
            If _Prp_BtnSelectedIdx > -1 Then
                tbnBtn(_Prp_BtnSelectedIdx).Prp_Selected = False
                tbnBtn(_Prp_BtnSelectedIdx).TabStop = False
            End If
            ' Giving TabStop to the newly selected toggle and taking it from the previous one
            ' keeps keyboard tabbing on the current choice.
            tbnBtn(intIdx).Prp_Selected = True
            tbnBtn(intIdx).TabStop = True
            _Prp_BtnSelectedIdx = intIdx   'index取得
            ' Both events carry the zero-based index, for example 2 when the third button is
            ' checked.
            RaiseEvent evtCheckedChanged(intIdx)
            RaiseEvent evtCheckedChangedSender(Me, intIdx)
        End If
    End Sub

    ''' <summary>
    ''' Handles EvtToggleBtn_Click for all twelve toggle buttons. Clicking a different toggle, or
    ''' any toggle when Prp_BtnEvtRaise is True, first raises evtBeforeToggleBtnClick so handlers
    ''' can veto. It then selects the toggle through the Prp_BtnSelectedIdx setter and raises
    ''' evtToggleBtnClick.
    ''' </summary>
    Private Sub subToggleBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intIdx As Integer = 0
        For intIdx = 0 To tbnBtn.Length - 1
            If tbnBtn(intIdx).Equals(sender) Then Exit For
        Next

        'イベント処理が必要なら
        If _Prp_BtnEvtRaise OrElse (_Prp_BtnSelectedIdx <> intIdx) Then
            Dim blnCancel As Boolean = False
            ' blnCancel is passed ByRef, so any handler that sets it to True stops both the
            ' selection and the click event.
            RaiseEvent evtBeforeToggleBtnClick(blnCancel)
            If Not blnCancel Then   'キャンセルされてない
                ' The property setter is used rather than the field, so the matching radio button
                ' is checked as well. That check can raise CheckedChanged and run
                ' rdoCheckedChanged, which raises evtCheckedChanged before evtToggleBtnClick
                ' below.
                Prp_BtnSelectedIdx = intIdx   'index取得
                RaiseEvent evtToggleBtnClick(intIdx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' フォントサイズを設定する処理
    ''' </summary>
    ''' <param name="prm_value">設定値</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        ' Font size changes from the base class are passed on to subSetFontSizeEx.
        subSetFontSizeEx(prm_value)
    End Sub
    ''' <summary>
    ''' Recomputes the visibility of all 24 buttons from the twelve titles and the display mode.
    ''' Every title setter and the Prp_TbnMode setter call it, so a single change re-evaluates the
    ''' whole group.
    ''' </summary>
    Private Sub subBtnVisible()
        Dim strTitle(11) As String

        ' Nothing titles are read as empty strings, so the comparisons below never meet Nothing.
        strTitle(0) = If(IsNothing(Prp_BtnTitle1), "", Prp_BtnTitle1)
        strTitle(1) = If(IsNothing(Prp_BtnTitle2), "", Prp_BtnTitle2)
        strTitle(2) = If(IsNothing(Prp_BtnTitle3), "", Prp_BtnTitle3)
        strTitle(3) = If(IsNothing(Prp_BtnTitle4), "", Prp_BtnTitle4)
        strTitle(4) = If(IsNothing(Prp_BtnTitle5), "", Prp_BtnTitle5)
        strTitle(5) = If(IsNothing(Prp_BtnTitle6), "", Prp_BtnTitle6)
        strTitle(6) = If(IsNothing(Prp_BtnTitle7), "", Prp_BtnTitle7)
        strTitle(7) = If(IsNothing(Prp_BtnTitle8), "", Prp_BtnTitle8)
        strTitle(8) = If(IsNothing(Prp_BtnTitle9), "", Prp_BtnTitle9)
        strTitle(9) = If(IsNothing(Prp_BtnTitle10), "", Prp_BtnTitle10)
        strTitle(10) = If(IsNothing(Prp_BtnTitle11), "", Prp_BtnTitle11)
        strTitle(11) = If(IsNothing(Prp_BtnTitle12), "", Prp_BtnTitle12)
        'ラジオボタン表示
        If Not _Prp_TbnMode Then
            ' In radio mode a button shows when its title is not exactly empty, so a title of one
            ' space still shows an empty-looking radio button.
            rdoBtn1.Visible = If(strTitle(0) = "", False, True)
            rdoBtn2.Visible = If(strTitle(1) = "", False, True)
            rdoBtn3.Visible = If(strTitle(2) = "", False, True)
            rdoBtn4.Visible = If(strTitle(3) = "", False, True)
            rdoBtn5.Visible = If(strTitle(4) = "", False, True)
            rdoBtn6.Visible = If(strTitle(5) = "", False, True)
            rdoBtn7.Visible = If(strTitle(6) = "", False, True)
            rdoBtn8.Visible = If(strTitle(7) = "", False, True)
            rdoBtn9.Visible = If(strTitle(8) = "", False, True)
            rdoBtn10.Visible = If(strTitle(9) = "", False, True)
            rdoBtn11.Visible = If(strTitle(10) = "", False, True)
            rdoBtn12.Visible = If(strTitle(11) = "", False, True)

            ' In radio mode all toggle buttons are hidden, whatever their titles.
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

            ' In toggle mode each title goes to subSetBtn, which treats empty and blank titles
            ' differently: "" hides the toggle, " " shows it disabled, and "A" shows it enabled.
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
    ''' The ByRef parameters share names with the rdoBtn and tbnBtn arrays and hide them inside this
    ''' method, so here the names mean the single buttons passed in. Both buttons always get the
    ''' same text, which is why fncGetBntCnt can read the toggle texts even in radio mode.
    ''' </summary>
    Private Sub subSetBtnText(ByVal value As String, ByRef rdoBtn As System.Windows.Forms.RadioButton, _
                            ByRef tbnBtn As tbnToggleBtn)
        '表示用
        rdoBtn.Text = value
        tbnBtn.Text = value
    End Sub

    ''' <summary>
    ''' Returns the trimmed title of the selected button, so "  Yes " comes back as "Yes". For any
    ''' index outside 0 to 11, such as -1, no case matches and the empty string set first is
    ''' returned.
    ''' </summary>
    Public Function fncGetBtnSelectedTitle() As String
        fncGetBtnSelectedTitle = ""
        Select Case Prp_BtnSelectedIdx
            Case 0
                fncGetBtnSelectedTitle = Prp_BtnTitle1.Trim
            Case 1
                fncGetBtnSelectedTitle = Prp_BtnTitle2.Trim
            Case 2
                fncGetBtnSelectedTitle = Prp_BtnTitle3.Trim
            Case 3
                fncGetBtnSelectedTitle = Prp_BtnTitle4.Trim
            Case 4
                fncGetBtnSelectedTitle = Prp_BtnTitle5.Trim
            Case 5
                fncGetBtnSelectedTitle = Prp_BtnTitle6.Trim
            Case 6
                fncGetBtnSelectedTitle = Prp_BtnTitle7.Trim
            Case 7
                fncGetBtnSelectedTitle = Prp_BtnTitle8.Trim
            Case 8
                fncGetBtnSelectedTitle = Prp_BtnTitle9.Trim
            Case 9
                fncGetBtnSelectedTitle = Prp_BtnTitle10.Trim
            Case 10
                fncGetBtnSelectedTitle = Prp_BtnTitle11.Trim
            Case 11
                fncGetBtnSelectedTitle = Prp_BtnTitle12.Trim
        End Select
    End Function

    ''' <summary>
    ''' Counts the buttons whose text is not blank after trimming; with the default titles this
    ''' gives 3. Toggle texts mirror the titles in both modes, so the count does not depend on
    ''' Prp_TbnMode. A title of spaces is not counted even though it can be shown.
    ''' </summary>
    Public Function fncGetBntCnt() As Integer
        fncGetBntCnt = 0

        For intIdx As Integer = 0 To rdoBtn.Length - 1
            If tbnBtn(intIdx).Text.Trim.Length > 0 Then fncGetBntCnt += 1
        Next
    End Function
    ''' <summary>
    ''' Takes the button as Object, so Visible and Enabled are set through late binding on whatever
    ''' control is passed.
    ''' </summary>
    Private Sub subSetBtn(ByVal prm_btn As Object, ByVal prm_btn_text As String)
        Dim strName As String = prm_btn_text
        strName = If(IsNothing(strName), "", strName)

        ' An empty title hides the toggle and stops here, leaving its Enabled state as it was.
        If strName.Length = 0 Then
            prm_btn.visible = False
            Exit Sub
        End If
        prm_btn.visible = True

        ' A title of only spaces keeps the toggle visible but disabled, so it holds a place in the
        ' row without being clickable.
        If strName.Trim.Length = 0 Then
            prm_btn.Enabled = False
        Else
            prm_btn.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' ボタンの使用可能の設定（引数で渡された枝番のボタンを非アクティブにする
    '''     ※ラジオボタンのボタンは、Enabledをfalseにすると選択解除されバックグラウンドカラーも
    '''       変わってしまうため、非表示で対応する）
    ''' </summary>
    ''' <param name="prm_intIdx">使用不可能にするボタン</param>
    ''' <remarks></remarks>
    Public Sub subBntEnable(ByVal prm_intIdx As Integer, Optional ByVal prm_blnEnable As Boolean = True)
        ' Indexes outside 0 to 11 are ignored. The optional flag defaults to True, so a call with
        ' only an index enables the button; pass False to disable it.
        If prm_intIdx < 0 Or prm_intIdx >= rdoBtn.Length Then Exit Sub
        ' Only the button set of the current mode is changed. The other set keeps its Enabled
        ' state, so a later Prp_TbnMode switch shows buttons without this setting.
        If _Prp_TbnMode Then
            tbnBtn(prm_intIdx).Enabled = prm_blnEnable
        Else
            rdoBtn(prm_intIdx).Enabled = prm_blnEnable
        End If
    End Sub

#Region " プロパティ定義 "
    Private _Prp_BtnSize As Size
    ''' <summary>ボタンの完全サイズの取得／設定</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Size), pri_conBtnSizeStr), _
     System.ComponentModel.Description("")> _
    Public Property Prp_BtnSize() As Size
        Set(ByVal value As Size)
            ' Children of the flow panel are told apart by the first three letters of their names.
            ' Controls starting with "pnl" are spacers handled by Prp_SpaceSize and keep their
            ' size; all others are buttons resized to value. Substring(0, 3) needs every child
            ' name to be at least three characters long.
            For Each ctl As Windows.Forms.Control In flpFlpPnl.Controls
                Dim strCtrName As String = ctl.Name.Substring(0, 3)
                If Not strCtrName = "pnl" Then
                    ctl.Size = value

                    If strCtrName = "tbn" Then
                        With DirectCast(ctl, tbnToggleBtn)
                            ' Re-assigning the toggle's own Prp_Selected value runs its setter
                            ' again after the resize without changing which toggle is selected.
                            .Prp_Selected = .Prp_Selected
                        End With
                    End If
                End If
            Next

            _Prp_BtnSize = value
            'フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnSize
        End Get
    End Property

    Private _Prp_PaddingLeft As Integer
    ''' <summary>各ボタンの左側空隙の値の取得／設定</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(pri_conPaddingLeft), _
     System.ComponentModel.Description("")> _
    Public Property Prp_PaddingLeft() As Integer
        Set(ByVal value As Integer)
            _Prp_PaddingLeft = value
            ' Only the left padding of the flow panel is set, so every button shifts right by
            ' value pixels (18 by default) while the other sides stay at zero.
            flpFlpPnl.Padding = New Padding(value, 0, 0, 0)
            'フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_PaddingLeft
        End Get
    End Property

    Private _Prp_BtnTitle1 As String
    ''' <summary>ボタン名の取得／設定（ボタン1）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle1)> _
    Public Property Prp_BtnTitle1() As String
        Set(ByVal value As String)
            ' Every title setter follows the same order: store the title, copy it to the radio and
            ' toggle button of the same number, then recompute visibility of all buttons. The last
            ' step is needed because an empty or non-empty title decides whether the button shows.
            _Prp_BtnTitle1 = value
            subSetBtnText(value, rdoBtn1, tbnBtn1)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle1
        End Get
    End Property

    Private _Prp_BtnTitle2 As String
    ''' <summary>ボタン名の取得／設定（ボタン2）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle2)> _
    Public Property Prp_BtnTitle2() As String
        Set(ByVal value As String)
            _Prp_BtnTitle2 = value
            subSetBtnText(value, rdoBtn2, tbnBtn2)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle2
        End Get
    End Property


    Private _Prp_BtnTitle3 As String
    ''' <summary>ボタン名の取得／設定（ボタン3）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle3)> _
    Public Property Prp_BtnTitle3() As String
        Set(ByVal value As String)
            _Prp_BtnTitle3 = value
            subSetBtnText(value, rdoBtn3, tbnBtn3)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle3
        End Get
    End Property

    Private _Prp_BtnTitle4 As String
    ''' <summary>ボタン名の取得／設定（ボタン4）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle4)> _
    Public Property Prp_BtnTitle4() As String
        Set(ByVal value As String)
            _Prp_BtnTitle4 = value
            subSetBtnText(value, rdoBtn4, tbnBtn4)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle4
        End Get
    End Property

    Private _Prp_BtnTitle5 As String
    ''' <summary>ボタン名の取得／設定（ボタン5）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle5)> _
    Public Property Prp_BtnTitle5() As String
        Set(ByVal value As String)
            _Prp_BtnTitle5 = value
            subSetBtnText(value, rdoBtn5, tbnBtn5)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle5
        End Get
    End Property

    Private _Prp_BtnTitle6 As String
    ''' <summary>ボタン名の取得／設定（ボタン6）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle6)> _
    Public Property Prp_BtnTitle6() As String
        Set(ByVal value As String)
            _Prp_BtnTitle6 = value
            subSetBtnText(value, rdoBtn6, tbnBtn6)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle6
        End Get
    End Property

    Private _Prp_BtnTitle7 As String
    ''' <summary>ボタン名の取得／設定（ボタン7）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle7)> _
    Public Property Prp_BtnTitle7() As String
        Set(ByVal value As String)
            _Prp_BtnTitle7 = value
            subSetBtnText(value, rdoBtn7, tbnBtn7)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle7
        End Get
    End Property

    Private _Prp_BtnTitle8 As String
    ''' <summary>ボタン名の取得／設定（ボタン8）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle8)> _
    Public Property Prp_BtnTitle8() As String
        Set(ByVal value As String)
            _Prp_BtnTitle8 = value
            subSetBtnText(value, rdoBtn8, tbnBtn8)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle8
        End Get
    End Property



    Private _Prp_BtnTitle9 As String
    ''' <summary>ボタン名の取得／設定（ボタン9）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle9)> _
    Public Property Prp_BtnTitle9() As String
        Set(ByVal value As String)
            _Prp_BtnTitle9 = value
            subSetBtnText(value, rdoBtn9, tbnBtn9)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle9
        End Get
    End Property

    Private _Prp_BtnTitle10 As String
    ''' <summary>ボタン名の取得／設定（ボタン10）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle10)> _
    Public Property Prp_BtnTitle10() As String
        Set(ByVal value As String)
            _Prp_BtnTitle10 = value
            subSetBtnText(value, rdoBtn10, tbnBtn10)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle10
        End Get
    End Property


    Private _Prp_BtnTitle11 As String
    ''' <summary>ボタン名の取得／設定（ボタン11）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle11)> _
    Public Property Prp_BtnTitle11() As String
        Set(ByVal value As String)
            _Prp_BtnTitle11 = value
            subSetBtnText(value, rdoBtn11, tbnBtn11)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle11
        End Get
    End Property


    Private _Prp_BtnTitle12 As String
    ''' <summary>ボタン名の取得／設定（ボタン12）</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnTitle12)> _
    Public Property Prp_BtnTitle12() As String
        Set(ByVal value As String)
            ' Title 12 is the last slot, index 11 in both arrays and the last case read by
            ' fncGetBtnSelectedTitle.
            _Prp_BtnTitle12 = value
            subSetBtnText(value, rdoBtn12, tbnBtn12)
            subBtnVisible()
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnTitle12
        End Get
    End Property


    Private _Prp_TbnMode As Boolean
    ''' <summary>表示属性:true=トグルボタン表示,false=ラジオボタン表示の取得／設定</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conTbnMode)> _
    Public Property Prp_TbnMode() As Boolean
        Set(ByVal value As Boolean)
            ' The field is stored before subBtnVisible runs, because that method reads
            ' _Prp_TbnMode to choose which set of buttons to show.
            _Prp_TbnMode = value

            subBtnVisible()
            ' The title label keeps its X position and moves to Y 5 in toggle mode and Y 0 in
            ' radio mode.
            lblTitle.Location = New Point(lblTitle.Location.X, If(_Prp_TbnMode, 5, 0))
            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_TbnMode
        End Get
    End Property

    ''' <summary>
    ''' Written by this property's setter and directly by rdoCheckedChanged. The getter returns it
    ''' unchanged, so fncGetBtnSelectedTitle and subToggleBtn_Click see the latest choice from
    ''' either path.
    ''' </summary>
    Private _Prp_BtnSelectedIdx As Integer
    ''' <summary>選択インデックスの解除／設定</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description(""), _
    System.ComponentModel.DefaultValue(pri_conBtnSelectedIdx)> _
    Public Property Prp_BtnSelectedIdx() As Integer
        Set(ByVal value As Integer)
            ' Clears the old toggle first, using the stored index before it is overwritten; this
            ' needs the stored index to be -1 or within 0 to 11.
            If _Prp_BtnSelectedIdx > -1 Then
                'タブストップも変更
                tbnBtn(_Prp_BtnSelectedIdx).Prp_Selected = False
                tbnBtn(_Prp_BtnSelectedIdx).TabStop = False
            End If

            ' A value from 0 to 11 selects both the toggle and the radio button of that index and
            ' is stored. A value above 11 goes past the twelve-element arrays and throws.
            If value > -1 Then
                tbnBtn(value).Prp_Selected = True
                ' Checking the radio can raise CheckedChanged once the constructor has attached
                ' its handler, so rdoCheckedChanged may run here and update the same toggle and
                ' field before the lines below.
                rdoBtn(value).Checked = True
                'タブストップも変更
                tbnBtn(value).TabStop = True

                _Prp_BtnSelectedIdx = value
            End If

            ' For negative values only toggle mode stores the value; for example, -1 leaves no
            ' toggle selected and makes fncGetBtnSelectedTitle return an empty string. In radio
            ' mode, -1 clears the old toggle but the field and the checked radio keep the old
            ' index.
            If Prp_TbnMode Then
                _Prp_BtnSelectedIdx = value
            End If


            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnSelectedIdx
        End Get
    End Property


    Private _Prp_FlpFontSize As clsEnum.e_font_size
    ''' <summary>フォントサイズの取得／設定</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("FLPパネルの、フォントサイズを取得・設定します。"), _
    System.ComponentModel.DefaultValue(clsEnum.e_font_size.fontsize_12)> _
    Public Property Prp_FlpFontSize() As clsEnum.e_font_size
        Set(ByVal value As clsEnum.e_font_size)
            _Prp_FlpFontSize = value
            ' The enum value is converted to the font's em size and applied to the flow panel, and
            ' its child buttons inherit this font unless they set their own.
            flpFlpPnl.Font = New Font("ＭＳ ゴシック", value)

            '１行ではちょっと無理なので，フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_FlpFontSize
        End Get
    End Property

    Private _Prp_BtnEvtRaise As Boolean
    ''' <summary>選択ボタン変更イベント発生フラグの取得／設定</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("前回の選択インデックスと同一の場合にイベントを発生させるかを取得・設定します。"), _
     System.ComponentModel.DefaultValue(pri_conBtnEvtRaise)> _
    Public Property Prp_BtnEvtRaise() As Boolean
        Set(ByVal value As Boolean)
            ' Only stored here; subToggleBtn_Click reads the field to decide whether a click on
            ' the already selected toggle raises the events.
            _Prp_BtnEvtRaise = value

            'フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_BtnEvtRaise
        End Get
    End Property

    ''' <summary>
    ''' The constructor never assigns this property, so the field starts as 0 by 0 until a caller or
    ''' the designer sets it.
    ''' </summary>
    Private _Prp_SpaceSize As System.Drawing.Size
    ''' <summary>ボタン間スペースの「サイズ」の 取得／設定</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Size), pri_conSpaceSizeStr), _
     System.ComponentModel.Description("")> _
    Public Property Prp_SpaceSize() As System.Drawing.Size
        Set(ByVal value As System.Drawing.Size)
            Dim strPnlName As String

            For Each ctl As Windows.Forms.Control In flpFlpPnl.Controls
                strPnlName = ctl.Name.Substring(0, 3)
                ' Either dimension at 0 hides every spacer panel: 0 by 10 hides them, while 5 by
                ' 23 shows them all at 5 by 23. Hidden panels take no room in the flow layout.
                If strPnlName = "pnl" Then
                    If value.Height = 0 Or value.Width = 0 Then
                        ctl.Visible = False
                    Else
                        ctl.Size = value
                        ctl.Visible = True
                    End If
                End If
            Next

            _Prp_SpaceSize = value
            'フレームワークに再描画させる
            Invalidate()
        End Set
        Get
            Return _Prp_SpaceSize
        End Get
    End Property

    Private _Prp_BorderLineVisible As Boolean
    ''' <summary>ボーダープロパティの取得／設定</summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("オプションのみ表示の場合に、フォーカスを設定するかの設定"),
    System.ComponentModel.DefaultValue(pri_conBorderLineVisible)>
    Public Property Prp_BoderLineVisible() As Boolean
        Set(ByVal value As Boolean)
            _Prp_BorderLineVisible = value
            ' The flag is passed to each of the twelve radio buttons only; toggle buttons are not
            ' changed.
            For intIdx As Integer = 0 To rdoBtn.Length - 1
                rdoBtn(intIdx).Prp_BoderLineVisible = value
            Next
        End Set
        Get
            Return _Prp_BorderLineVisible
        End Get
    End Property
#End Region

End Class
