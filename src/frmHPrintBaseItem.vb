''' <summary>
''' Base form for print-condition screens. It holds a facility combo, a diet-type combo, a selection
''' combo, a date-range control and one time-category control (combo, check or radio) chosen by
''' Prp_CtrlTimeKbn. The layout property setters re-run subVisibleCmb or subVisibleTimeKbnCtrl, so
''' positions and visibility follow each assignment. subOvrInitBefore fills the controls, facility
''' first, because the shared key pro_srtPrmkey must carry the facility before the dependent combos
''' are built. Date events copy values between the controls and a srtPrmKey, derived forms hook in
''' through the Overridable subOvr* subs, and the protected fncGet* functions read the current
''' selections.
''' </summary>
Public Class frmHPrintBaseItem

    ''' <summary>
    ''' 時間区分コントロールの種類
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum e_ctrl_timeKbn
        none = 0      '時間区分未使用
        combo = 1     '時間区分(コンボﾎﾞｯｸｽ)　引数の設定値指定なし "" 
        ''' <summary>
        ''' In subOvrInitBefore this kind passes "0" and an all-categories caption to
        ''' uscCmbTime.subSetInit. When 0 is selected, fncGetTimeKbnNo expands it to the fixed
        ''' seven-value list.
        ''' </summary>
        combo_all = 2 '時間区分(コンボﾎﾞｯｸｽ)　引数の設定値0でコンボボックスを設定。0を選択した場合"全ての食事区分"を選択
        check_3 = 3   '時間区分(チェック)　4〜6固定
        ''' <summary>
        ''' subVisibleTimeKbnCtrl gives this kind its own layout: seven check buttons stacked
        ''' top-down in a 400x210 box.
        ''' </summary>
        check_7 = 4   '時間区分(チェック)　フレキシブル設定
        ''' <summary>
        ''' Only switches uscRdoTime visible. subOvrInitBefore does no initialization for this kind.
        ''' </summary>
        radio = 5     '時間区分(ラジオ)
    End Enum

#Region " 印刷区分コントロール共通宣言 "

    ''' <summary>
    ''' Passed as the eighth argument of subSetKey when the date button is clicked.
    ''' </summary>
    Protected pro_intKonKind As clsEnum.e_kon_kind
    ''' <summary>
    ''' Checked during init and on each facility change. When True, the diet-type combo is built
    ''' with a "0" entry captioned as all types, so derived forms must set it before initialization
    ''' runs.
    ''' </summary>
    Protected pro_blnShokushuAll As Boolean = False '食種コンボの"全て"表示の有無

#End Region

    'この画面の初期値設定値
    Private Const pri_conVisibleCmbShokushu As Boolean = True
    ''' <summary>
    ''' Each constant feeds both the constructor and the matching DefaultValue attribute, so editing
    ''' one here keeps the designer default and the runtime starting value in step.
    ''' </summary>
    Private Const pri_conVisibleCmbSel As Boolean = True
    Private Const pri_conVisibleBtnDateToSet As Boolean = False
    Private Const pri_conPosDateBottom As Boolean = True
    Private Const pri_conCtrlTimeKbn As e_ctrl_timeKbn = e_ctrl_timeKbn.none

#Region " 印刷区分コントロールさんぷる "

    ''' <summary>
    ''' Passed to uscChkTime.subSetInit for both check kinds. A derived form must assign it before
    ''' subOvrInitBefore runs, or Nothing is passed.
    ''' </summary>
    Protected pro_intTimeKbnCheckedVal() As Integer
    '----------------------------------------------------------------------------
    '機能：コンストラクタ
    '
    '引数：なし
    '
    '戻値：なし
    '
    '備考：なし
    '----------------------------------------------------------------------------
    Public Sub New()


        ' この呼び出しは、ﾃﾞｻﾞｲﾅｰで必要です。
        InitializeComponent()


        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        '初期表示設定
        Prp_VisibleCmbShokushu = pri_conVisibleCmbShokushu
        ' Each assignment goes through a property setter, so subVisibleCmb re-runs for each of
        ' these layout properties. The last assignment hides every time control except the one its
        ' kind needs; with none, all three stay hidden.
        Prp_VisibleCmbSel = pri_conVisibleCmbSel
        Prp_VisibleBtnDateToSet = pri_conVisibleBtnDateToSet
        Prp_PosDateBottom = pri_conPosDateBottom
        Prp_CtrlTimeKbn = pri_conCtrlTimeKbn


    End Sub

#Region "年食_施設コンボチェンジ"

    '----------------------------------------------------------------------------
    'プロシージャ名	：(Common)uscSisetuCmb _ evtSelectedIndexChange() Handles uscCmbSisetu(ユーザーコントロール).evtSelectedIndexChanged
    '
    '機能		    ：施設コンボボックス値チェンジ時
    '
    '引数		    ：なし
    '
    '復帰値		    ：なし
    '
    '備考		    ：

    '----------------------------------------------------------------------------
    Private Sub uscSisetuCmb_evtSelectedIndexChanged() _
                                                    Handles uscCmbShisetsu.evtSelectedIndexChanged

        Dim expWk As clsShard.ThrowException

        Try

            ' Only the facility (second argument) is written into the shared key. The diet-type
            ' combo below is then rebuilt from a key that already carries the newly chosen
            ' facility.
            pro_srtPrmkey.subSetKey(Nothing, uscCmbShisetsu.Prp_SelectedValue, _
                                      Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                      Nothing, Nothing, Nothing, Nothing, _
                                      Nothing, Nothing)

            If pro_blnShokushuAll = False Then
                uscCmbShokushu.subSetInit(pro_srtPrmkey, "", "", "", "")    '食種コンボボックス初期化
            Else
                uscCmbShokushu.subSetInit(pro_srtPrmkey, "0", "全ての食種", "", "")         '食種コンボボックス初期化
            End If

            ' Called only after the diet-type combo has been reloaded, so an override sees the new
            ' list.
            subOvrChangedShisetsuCmb()

            Exit Sub
        Catch expThrow As clsShard.ThrowException
            ' A ThrowException already names the failing class and method, so those are shown
            ' as-is with this screen's name. The handler then swallows the error.
            expThrow.subErrMsgDisp(expThrow.strClassName, expThrow.strMethodName, pro_strGmnNm, expThrow.Message, MessageBoxIcon.Error, expThrow.strBiko)
            Exit Sub

        Catch exp As Exception
            ' Any other exception is wrapped with this method's class and name so the message has
            ' the same shape.
            expWk = New clsShard.ThrowException(exp.Message, exp, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                                              "")
            expWk.subErrMsgDisp( _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                    pro_strGmnNm, exp.Message, MessageBoxIcon.Error, "なし")
            Exit Sub
        Finally
        End Try

    End Sub

#End Region

#Region "日付コントロール"

    '----------------------------------------------------------------------------
    '機能：日付　ボタンクリック時処理
    '
    '引数：なし
    '
    '戻値：なし
    '
    '備考：なし
    '----------------------------------------------------------------------------
    Private Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.evtBtnClick

        Dim expWk As clsShard.ThrowException

        Try

            ' Runs before the key is filled below, so the hook sees the key as the date control
            ' passed it.
            subOvrEvtDateBtnClick(fromTo, prmkey)

            Dim strYmd As String = ""

            'キー情報へセット
            If fromTo = clsEnum.e_from_to.date_from Then
                ' In a month-only format the day is forced to "01", so any day of a month is
                ' stored as yyyyMM followed by 01.
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    strYmd = (uscDate.Prp_FromDate).ToString("yyyyMMdd")
                Else
                    strYmd = (uscDate.Prp_FromDate).ToString("yyyyMM") & "01"
                End If
            Else
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    strYmd = (uscDate.Prp_ToDate).ToString("yyyyMMdd")
                Else
                    strYmd = (uscDate.Prp_ToDate).ToString("yyyyMM") & "01"
                End If
            End If

            ' The time category defaults to "0" whenever the time combo is hidden or disabled, for
            ' example with check or radio kinds.
            Dim strTimeKbn As String = "0"
            If uscCmbTime.Visible = True And uscCmbTime.Enabled = True Then
                strTimeKbn = uscCmbTime.Prp_SelectedValue.ToString
            End If

            ' uscDate_evtSelected later reads select_inf(0) to (4) back as facility, time, diet
            ' type, selection and date. This is the same order as these arguments after the first,
            ' so both handlers must change together.
            prmkey.subSetKey(Nothing, uscCmbShisetsu.Prp_SelectedValue, _
                            strYmd, strTimeKbn, uscCmbShokushu.Prp_SelectedValue, uscCmbSel.Prp_SelectedValue, _
                            Nothing, pro_intKonKind, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Exit Sub


        Catch expThrow As clsShard.ThrowException
            expThrow.subErrMsgDisp(expThrow.strClassName, expThrow.strMethodName, MyClass.Text, expThrow.Message, MessageBoxIcon.Error, "なし")
            Exit Sub

        Catch exp As Exception
            expWk = New clsShard.ThrowException(exp.Message, exp, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                                              "")
            expWk.subErrMsgDisp( _
                    System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                    System.Reflection.MethodInfo.GetCurrentMethod.Name, MyClass.Text, exp.Message, MessageBoxIcon.Error, "なし")
            Exit Sub
        Finally
            ' The cursor is reset whether the handler returns normally or through either catch.
            Me.Cursor = Cursors.Default
        End Try

    End Sub


    '----------------------------------------------------------------------------
    '機能：日付　日付選択完了時処理
    '
    '引数：なし
    '
    '戻値：なし
    '
    '備考：なし
    '----------------------------------------------------------------------------
    Private Sub uscDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.evtSelected

        Dim expWk As clsShard.ThrowException

        Try

            Dim strWkYmd As String

            ' The inner Try lets both catches show their message and still pass through the outer
            ' Finally that restores the cursor.
            Try

                ' The facility is applied only if fncChkValue accepts the stored number; otherwise
                ' the current facility selection stays.
                If uscCmbShisetsu.fncChkValue(CInt(prmkey.select_inf(0))) = True Then uscCmbShisetsu.Prp_SelectedValue = CInt(prmkey.select_inf(0))
                If uscCmbShokushu.Visible = True And uscCmbShokushu.Enabled = True Then
                    uscCmbShokushu.Prp_SelectedValue = CInt(prmkey.select_inf(2))
                    ' A stored diet type of 0 falls back to the first list item.
                    If uscCmbShokushu.Prp_SelectedValue = 0 Then uscCmbShokushu.Prp_SelectedIndex = 0
                End If
                If uscCmbSel.Visible = True And uscCmbSel.Enabled = True Then uscCmbSel.Prp_SelectedValue = CInt(prmkey.select_inf(3))

                ' select_inf(4) is turned into a slashed date string for CDate. A value CDate
                ' cannot parse throws and ends in the generic catch.
                strWkYmd = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)
                If fromTo = clsEnum.e_from_to.date_from Then
                    uscDate.Prp_FromDate = CDate(strWkYmd)
                Else
                    uscDate.Prp_ToDate = CDate(strWkYmd)
                End If

                ' The time category is restored only into a visible, enabled combo; check and
                ' radio kinds are not restored from the key.
                If uscCmbTime.Visible = True And uscCmbTime.Enabled = True Then uscCmbTime.Prp_SelectedValue = CInt(prmkey.select_inf(1))

                ' Called after every control has been updated from prmkey, so an override sees the
                ' restored state.
                subOvrEvtDateSelected(fromTo, prmkey)

                Exit Sub

            Catch expThrow As clsShard.ThrowException
                expThrow.subErrMsgDisp(expThrow.strClassName, expThrow.strMethodName, MyClass.Text, expThrow.Message, MessageBoxIcon.Error, "なし")

                Exit Sub

            Catch exp As Exception
                expWk = New clsShard.ThrowException(exp.Message, exp, _
                                                  System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                                  System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                                                  "")
                expWk.subErrMsgDisp( _
                            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                            System.Reflection.MethodInfo.GetCurrentMethod.Name, MyClass.Text, exp.Message, MessageBoxIcon.Error, "なし")
                Exit Sub

            End Try

        Finally
            'カーソルを砂時計から元に戻す
            Me.Cursor = Cursors.Default
        End Try


    End Sub
#End Region

#End Region

    '----------------------------------------------------------------------------
    '機能：日付ボタンクリック時の追加処理
    '
    '引数：なし
    '
    '戻値：なし
    '
    '備考：なし
    '----------------------------------------------------------------------------
    Protected Overridable Sub subOvrEvtDateBtnClick(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey)
    End Sub
    '----------------------------------------------------------------------------
    '機能：日付選択完了時の追加処理
    '
    '引数：なし
    '
    '戻値：なし
    '
    '備考：なし
    '----------------------------------------------------------------------------
    Protected Overridable Sub subOvrEvtDateSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey)
    End Sub
    '----------------------------------------------------------------------------
    '機能：初期処理(コントロール初期化)
    '
    '引数：なし
    '
    '戻値：なし
    '
    '備考：なし
    '----------------------------------------------------------------------------
    Protected Overrides Sub subOvrInitBefore()


        ' Unlike the event handlers, errors here are not displayed. A ThrowException gets this
        ' method added to its route and is rethrown, and anything else is wrapped and thrown, so
        ' the caller reports it.
        Try
            '基底クラスメソッド変更後処理呼び出し
            MyBase.subOvrInitBefore()

            'コンボボックスの初期化
            If uscCmbShisetsu.Prp_CmbKind = clsEnum.e_cmb_kind.hattyu_grp_no Then
                ' For the order-group combo kind, the user's facility is first mapped by
                ' fncGetSisetuNoHattyuGrp and passed as text. Other kinds start on
                ' pro_srtPrmkey.sisetu.
                Dim sisetuNo As Integer = pro_clsCom.fncGetSisetuNoHattyuGrp(pro_srtPrmkey.user_sisetu) '発注グループ化
                uscCmbShisetsu.subSetInit(pro_srtPrmkey, CStr(sisetuNo), "", "", "")
            Else
                uscCmbShisetsu.subSetInit(pro_srtPrmkey, pro_srtPrmkey.sisetu, "", "", "")
            End If

            ' The key must take the selected facility before the diet-type combo is initialized
            ' from it, as in the facility-change handler.
            pro_srtPrmkey.subSetKey(Nothing, uscCmbShisetsu.Prp_SelectedValue, _
                                      Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                      Nothing, Nothing, Nothing, Nothing, _
                                      Nothing, Nothing)

            If pro_blnShokushuAll = False Then
                uscCmbShokushu.subSetInit(pro_srtPrmkey, "", "", "", "")    '食種コンボボックス初期化
            Else
                uscCmbShokushu.subSetInit(pro_srtPrmkey, "0", "全ての食種", "", "")         '食種コンボボックス初期化
            End If

            ' The selection combo starts with no preset value and no extra entry.
            uscCmbSel.subSetInit(pro_srtPrmkey, "", "", "", "")

            '日付(食事日期間)コントロール初期化
            uscDate.subSetInit(pro_srtPrmkey, "")
            With uscDate
                ' When the date initializes to today and the end date is shown, the end copies the
                ' start, so the range opens as a single day.
                If .Prp_InitDate = clsEnum.e_init_date.today Then
                    If .Prp_VisibleTo Then .Prp_ToDate = .Prp_FromDate
                End If
            End With

            ' Only the control matching the kind is filled. none and radio do nothing here, and
            ' both check kinds share the same call with pro_intTimeKbnCheckedVal.
            Select Case Prp_CtrlTimeKbn
                Case e_ctrl_timeKbn.combo 'combo(引数設定なし指定)
                    uscCmbTime.subSetInit(pro_srtPrmkey, "", "", "", "")
                Case e_ctrl_timeKbn.combo_all 'combo_all　*** 0を選択した場合"全ての食事区分"を選択 ***
                    uscCmbTime.subSetInit(pro_srtPrmkey, "0", "全ての時間区分", "", "")
                Case e_ctrl_timeKbn.check_3 'check_3
                    uscChkTime.subSetInit(pro_srtPrmkey, pro_intTimeKbnCheckedVal)
                Case e_ctrl_timeKbn.check_7 'check_7　*** フレキシブル設定 ***
                    uscChkTime.subSetInit(pro_srtPrmkey, pro_intTimeKbnCheckedVal)
                Case e_ctrl_timeKbn.radio 'radio
            End Select

        Catch expWk As clsShard.ThrowException
            expWk.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                              System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch exp As Exception
            Throw New clsShard.ThrowException(exp.Message, exp, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, _
                                              System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                                              "")
        End Try
    End Sub
    '----------------------------------------------------------------------------
    '機能：画面印刷項目表示切替
    '
    '引数：
    '
    '戻値：なし
    '
    '備考：
    '----------------------------------------------------------------------------
    Private Sub subVisibleCmb()

        ' Extra height reserved when the end-date set button is shown.
        Dim icnYSft As Integer = 0

        If Prp_VisibleBtnDateToSet Then icnYSft = 20

        ' With both combos hidden the date sits at y=65 and the panel is 137 high. With the
        ' end-date button shown it becomes 137+20=157.
        If Prp_VisibleCmbShokushu = False And Prp_VisibleCmbSel = False Then
            uscDate.Location = New Point(10, 65)
            pnlCtrl1.Size = New Size(pnlCtrl1.Width, 137 + icnYSft)
        Else
            ' With either combo shown the panel is 187(+20). With the date at the bottom, the
            ' combos share the y=65 row; the selection combo takes x=10 when the diet-type combo
            ' is hidden, else x=435.
            pnlCtrl1.Size = New Size(pnlCtrl1.Width, 187 + icnYSft)
            If Prp_PosDateBottom Then
                uscDate.Location = New Point(10, 120)
                If Prp_VisibleCmbShokushu Then uscCmbShokushu.Location = New Point(10, 65)
                If Prp_VisibleCmbSel Then
                    If Prp_VisibleCmbShokushu Then
                        uscCmbSel.Location = New Point(435, 65)
                    Else
                        uscCmbSel.Location = New Point(10, 65)
                    End If
                End If
            Else
                ' With the date on top, the combos move below it to y=133, plus 20 when the
                ' end-date button is shown.
                uscDate.Location = New Point(10, 65)
                If Prp_VisibleCmbShokushu Then uscCmbShokushu.Location = New Point(10, 133 + icnYSft)
                If Prp_VisibleCmbSel Then uscCmbSel.Location = New Point(435, 133 + icnYSft)
            End If
        End If
        ' Visibility is applied after positioning, so a combo shown again reappears at its
        ' computed place.
        uscCmbShokushu.Visible = Prp_VisibleCmbShokushu
        uscCmbSel.Visible = Prp_VisibleCmbSel


    End Sub
    '----------------------------------------------------------------------------
    '機能：時間区分コントロール非表示
    '
    '引数：なし
    '
    '戻値：なし
    '
    '備考：
    '----------------------------------------------------------------------------
    Private Sub subVisibleTimeKbnCtrl()

        ' All three are hidden first, so exactly one shows for combo, check or radio kinds and
        ' none shows for none.
        uscRdoTime.Visible = False
        uscChkTime.Visible = False
        uscCmbTime.Visible = False

        Select Case Prp_CtrlTimeKbn
            Case e_ctrl_timeKbn.combo, e_ctrl_timeKbn.combo_all
                uscCmbTime.Visible = True
            Case e_ctrl_timeKbn.check_3
                uscChkTime.Visible = True
            Case e_ctrl_timeKbn.check_7 'check_7　*** フレキシブル設定 ***
                ' These settings are re-applied each time Prp_CtrlTimeKbn is set to check_7,
                ' replacing any titles or sizes assigned earlier. Custom captions must therefore
                ' be set after the kind.
                With uscChkTime
                    .Visible = True
                    .Prp_FlowDirection = FlowDirection.TopDown
                    .Prp_BtnTitle1 = "Chk1"
                    .Prp_BtnTitle2 = "Chk2"
                    .Prp_BtnTitle3 = "Chk3"
                    .Prp_BtnTitle4 = "Chk4"
                    .Prp_BtnTitle5 = "Chk5"
                    .Prp_BtnTitle6 = "Chk6"
                    .Prp_BtnTitle7 = "Chk7"
                    .Size = New Size(400, 210)
                    .Prp_BtnSize = New Size(150, 23)
                    .Prp_ChkKind = clsEnum.e_chk_kind.time_kbn
                End With
            Case e_ctrl_timeKbn.radio
                uscRdoTime.Visible = True
        End Select

    End Sub

    Protected Function fncGetShisetsuNo() As Integer
        Return uscCmbShisetsu.Prp_SelectedValue
    End Function
    Protected Function fncGetShisetsuNm() As String
        ' The facility text goes through fncGetCutNo before trimming, unlike the other name
        ' getters.
        Return fncGetCutNo(uscCmbShisetsu.fncGetSelectedText()).Trim
    End Function
    Protected Function fncGetShokushuNo() As Integer
        Return uscCmbShokushu.Prp_SelectedValue
    End Function
    Protected Function fncGetShokushuNm() As String
        Return uscCmbShokushu.fncGetSelectedText.Trim
    End Function
    Protected Function fncGetSelNo() As Integer
        Return uscCmbSel.Prp_SelectedValue
    End Function
    Protected Function fncGetSelNm() As String
        Return uscCmbSel.fncGetSelectedText.Trim
    End Function

    ''' <summary>
    ''' Formatted by fncGetDateString according to the date control's year-month-day kind.
    ''' </summary>
    Protected Function fncGetDateS() As String
        Return fncGetDateString(uscDate.Prp_FromDate, uscDate.Prp_FmtYmd)
    End Function
    Protected Function fncGetDateE() As String
        ' Returns an empty string when the end date is not shown, so callers can tell a
        ' single-date screen.
        If uscDate.Prp_VisibleTo = True Then
            Return fncGetDateString(uscDate.Prp_ToDate, uscDate.Prp_FmtYmd)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Only the first visible, enabled control is read, in the order combo, radio, check. Combo 0
    ''' expands to {1,3,5,2,4,6,7} and another value n gives {n}. Radio index 0 gives the seven
    ''' values and any other index gives {1,3,5}. Check returns the checked values. With no active
    ''' control the result is an empty array.
    ''' </summary>
    Protected Function fncGetTimeKbnNo() As Integer()
        Dim wkVal() As Integer = New Integer() {}

        If uscCmbTime.Visible = True And uscCmbTime.Enabled = True Then
            If uscCmbTime.Prp_SelectedValue = 0 Then
                '時間区分コンボボックスの値が0の場合は固定人数の振分を行う
                Return New Integer() {1, 3, 5, 2, 4, 6, 7}
            Else
                wkVal = New Integer() {uscCmbTime.Prp_SelectedValue}
            End If
        ElseIf uscRdoTime.Visible = True And uscRdoTime.Enabled = True Then
            '時間区分ラジオボタンの場合は固定人数の振分を行う場合５番目まで
            If uscRdoTime.Prp_BtnSelectedIdx = 0 Then
                Return New Integer() {1, 3, 5, 2, 4, 6, 7}
            Else
                Return New Integer() {1, 3, 5}
            End If
        ElseIf uscChkTime.Visible = True And uscChkTime.Enabled = True Then
            wkVal = uscChkTime.fncGetCheckedVal(False, "")
        End If
        Return wkVal
    End Function
    ''' <summary>
    ''' Follows the same control priority as fncGetTimeKbnNo. The combo yields one trimmed caption
    ''' and check yields the checked names. The radio branch adds nothing, so it returns an empty
    ''' array.
    ''' </summary>
    Protected Function fncGetTimeKbnNm() As String()
        Dim wkVal() As String = New String() {}

        If uscCmbTime.Visible = True And uscCmbTime.Enabled = True Then
            wkVal = New String() {(uscCmbTime.fncGetSelectedText.Trim)}
        Else
            If uscRdoTime.Visible = True And uscRdoTime.Enabled = True Then

            ElseIf uscChkTime.Visible = True And uscChkTime.Enabled = True Then
                wkVal = uscChkTime.fncGetCheckedNm(False, "")
            End If
        End If
        Return wkVal
    End Function
    ''' <summary>
    ''' Empty hook called after the facility change has reloaded the diet-type combo.
    ''' </summary>
    Protected Overridable Sub subOvrChangedShisetsuCmb()

    End Sub

    <System.ComponentModel.Description("食種コンボボックスの表示状態を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(pri_conVisibleCmbShokushu)> _
    Public Property Prp_VisibleCmbShokushu() As Boolean '食種コンボボックス表示
        Get
            Return _Prp_VisibleCmbShokushu
        End Get
        Set(ByVal Value As Boolean)
            ' Storing the value and re-running subVisibleCmb keeps the layout current at design
            ' time and at run time.
            _Prp_VisibleCmbShokushu = Value
            subVisibleCmb()
        End Set
    End Property
    Private _Prp_VisibleCmbShokushu As Boolean '食種コンボボックス表示

    <System.ComponentModel.Description("選択ﾒﾆｭｰコンボボックスの表示状態を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(pri_conVisibleCmbSel)> _
    Public Property Prp_VisibleCmbSel() As Boolean '選択ﾒﾆｭｰコンボボックス表示
        Get
            Return _Prp_VisibleCmbSel
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleCmbSel = Value
            subVisibleCmb()
        End Set
    End Property
    Private _Prp_VisibleCmbSel As Boolean '選択ﾒﾆｭｰコンボボックス表示

    <System.ComponentModel.Description("終了日設定ボタンの表示状態を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(pri_conVisibleBtnDateToSet)> _
    Public Property Prp_VisibleBtnDateToSet() As Boolean   '終了日設定ボタン表示
        Get
            Return _Prp_VisibleBtnDateToSet
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleBtnDateToSet = Value
            ' Also forwarded to the date control, then the layout adds or removes the 20-pixel
            ' shift.
            uscDate.Prp_VisibleToSetBtn = Value
            subVisibleCmb()
        End Set
    End Property
    Private _Prp_VisibleBtnDateToSet As Boolean   '終了日設定ボタン表示

    <System.ComponentModel.Description("日付の表示位置を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(pri_conPosDateBottom)> _
    Public Property Prp_PosDateBottom() As Boolean   '日付位置表示(FALSE:上,TRUE:下)
        Get
            Return _Prp_PosDateBottom
        End Get
        Set(ByVal Value As Boolean)
            ' True puts the date below the combos and False puts it above them; see subVisibleCmb.
            _Prp_PosDateBottom = Value
            subVisibleCmb()
        End Set
    End Property
    Private _Prp_PosDateBottom As Boolean   '日付位置表示(FALSE:上,TRUE:下)

    <System.ComponentModel.Description("時間区分コントロールの種類を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(pri_conCtrlTimeKbn)> _
    Public Property Prp_CtrlTimeKbn() As e_ctrl_timeKbn '時間区分コントロールの種類
        Get
            Return _Prp_CtrlTimeKbn
        End Get
        Set(ByVal Value As e_ctrl_timeKbn)
            ' Setting the kind only changes visibility and layout. The chosen control is filled
            ' only by subOvrInitBefore, so changing the kind after init leaves it uninitialized.
            _Prp_CtrlTimeKbn = Value
            subVisibleTimeKbnCtrl()
        End Set
    End Property
    Private _Prp_CtrlTimeKbn As e_ctrl_timeKbn '時間区分コントロールの種類

End Class
