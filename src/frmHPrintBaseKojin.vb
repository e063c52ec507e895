'*************************************************************************************
'　処理概要：保健_各票発行（個人）フォーム
'*************************************************************************************
Public Class frmHPrintBaseKojin
    Inherits frmBasePrintItem

    ''' <summary>日付区分コントロールの種類</summary>
    Public Enum e_ctrl_timeKbn
        ''' <summary>なし</summary>
        none
        ''' <summary>時間区分コンボボックス</summary>
        combo
        ''' <summary>時間区分コンボボックス（全て有）</summary>
        combo_all
        ''' <summary>時間区分10分岐(朝昼夕食前後)</summary>
        check_3
        ''' <summary>時間区分7分岐</summary>
        check_7
        ''' <summary>ラジオボタン(全て/朝昼夕のみ)</summary>
        radio
    End Enum

    '*************************************************************************************
    '　処理内容：コンストラクタ
    '　注意事項：なし
    '*************************************************************************************
    Public Sub New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'コントロールの初期値設定
        Me.Prp_VisibleCmbShokushu = True
        ' Each visibility setter touches controls, so these assignments rely on
        ' InitializeComponent having run first; the shokushu and sel setters both call
        ' subVisibleCmb, which copies both stored flags to their combos each time.
        Me.Prp_VisibleCmbSel = True
        Me.Prp_VisibleBtnDateToSet = False
        ' Prp_PosDateBottom only stores the flag and re-applies combo visibility; nothing in this
        ' class moves the date control from it.
        Me.Prp_PosDateBottom = True

        ' Setting none hides all three time controls through subVisibleTimeKbnCtrl, and
        ' subOvrInitBefore then initialises none of them.
        Me.Prp_CtrlTimeKbn = e_ctrl_timeKbn.none

        ' Setting the tou flag also sets the room flag to the same value, so the room assignment
        ' must come after it to keep its own value.
        Me.Prp_VisibleCmbTou = True
        Me.Prp_VisibleCmbRoom = True
        Me.Prp_VisibleCmbNyusho = True

    End Sub

    ''' <summary>
    ''' Passed as the last argument when the date button builds its parameter key; this class never
    ''' assigns it, so it keeps the enum's default unless a derived form sets it.
    ''' </summary>
    Protected pro_intKonKind As clsEnum.e_kon_kind

    '--------------------------------------------------------------------------------------
    '　処理内容：コンボボックスの属性
    '--------------------------------------------------------------------------------------
    Protected pro_blnShokushuAll As Boolean = True

    ''' <summary>
    ''' Initial checked values handed to the time checkbox control in subOvrInitBefore for the
    ''' check_3 and check_7 kinds; it must be filled before initialisation runs to have any effect.
    ''' </summary>
    Protected pro_intTimeKbnCheckedVal As Integer()

    ''' <summary>
    ''' Kojin codes the printout targets: Nothing means none, one element after a pick from the list
    ''' form, and one element per distinct code after a filter lookup in subOvrSetKojinId.
    ''' </summary>
    Protected pro_kojin_code As Integer()

    '*************************************************************************************
    '　処理内容：施設が変更された時の処理
    '　注意事項：なし
    '*************************************************************************************
    Private Sub uscSisetuCmb_evtSelectedIndexChanged() Handles uscCmbShisetsu.evtSelectedIndexChanged
        ' Rebuilds the facility-dependent shokushu list and drops any chosen person whenever the
        ' facility changes; errors are shown to the user here rather than rethrown, since this is
        ' an event entry point.
        Try
            '---------------------------------------------------------------------------
            '食種コンボボックスの初期表示
            '---------------------------------------------------------------------------
            pro_srtPrmkey.subSetKey(, uscCmbShisetsu.Prp_SelectedValue)
            ' With pro_blnShokushuAll set, the list gets a leading entry of value 0 for all
            ' shokushu, which is also the default of the shokushu argument in subOvrSetKojinId.
            If pro_blnShokushuAll = False Then
                uscCmbShokushu.subSetInit(pro_srtPrmkey, "")
            Else
                uscCmbShokushu.subSetInit(pro_srtPrmkey, 0, "全ての食種")
            End If
            ' Clears the kojin code and label and re-enables the filter controls, so a person
            ' picked under the previous facility is not carried over.
            Call subOvrKojinEnable(False)
        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.pro_strGmnNm, oExcept.Message, MessageBoxIcon.Error, oExcept.strBiko)
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
        End Try
    End Sub

    '*************************************************************************************
    '　処理内容：日付ボタンが押された時の処理
    '　引数　　：fromTo
    '           prmkey
    '　注意事項：なし
    '*************************************************************************************
    Private Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.evtBtnClick
        Try
            ' The derived hook runs before the key is rebuilt below; prmkey is passed ByRef, so
            ' the key filled here is what the date control gets back after this handler returns.
            Call subOvrEvtDateBtnClick(fromTo, prmkey)

            Dim strDate As String = ""
            ' The from or to date is used according to which button raised the event.
            If fromTo = clsEnum.e_from_to.date_from Then
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    strDate = uscDate.Prp_FromDate.ToString("yyyyMMdd")
                Else
                    ' In month-only format the day is pinned to 01, so the key carries an
                    ' eight-digit yyyyMMdd string in both formats.
                    strDate = uscDate.Prp_FromDate.ToString("yyyyMM") & "01"
                End If
            Else
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    strDate = uscDate.Prp_ToDate.ToString("yyyyMMdd")
                Else
                    strDate = uscDate.Prp_ToDate.ToString("yyyyMM") & "01"
                End If
            End If
            ' Fills the key positionally with facility, the date string, a fixed "0", shokushu,
            ' sel and pro_intKonKind; the omitted arguments keep whatever subSetKey gives them by
            ' default.
            prmkey.subSetKey(, uscCmbShisetsu.Prp_SelectedValue, strDate, "0", uscCmbShokushu.Prp_SelectedValue, uscCmbSel.Prp_SelectedValue, , pro_intKonKind)

        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error)
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error)
        Finally
            'カーソルをデフォルトに設定する
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '*************************************************************************************
    '　処理内容：日付が選択された時の処理
    '　引数　　：fromTo
    '        　：prmkey
    '　注意事項：なし
    '*************************************************************************************
    Private Sub uscDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.evtSelected
        ' The inner Try reports errors while the outer Finally restores the default cursor even if
        ' showing the message itself fails.
        Try
            Try

                ' The returned facility is applied only when the combo accepts it as one of its
                ' values, so an unknown code leaves the current facility selected.
                If uscCmbShisetsu.fncChkValue(prmkey.select_inf(0)) = True Then
                    uscCmbShisetsu.Prp_SelectedValue = prmkey.select_inf(0)
                End If

                ' Shokushu and sel are restored only when their combos are visible and enabled, so
                ' while a person is chosen, which disables them, the returned values are ignored.
                If uscCmbShokushu.Visible = True And uscCmbShokushu.Enabled = True Then
                    uscCmbShokushu.Prp_SelectedValue = prmkey.select_inf(2)
                    ' Any value that leaves the combo at 0 falls back to index 0, which is the
                    ' leading all-shokushu entry when pro_blnShokushuAll is set.
                    If uscCmbShokushu.Prp_SelectedValue = 0 Then
                        uscCmbShokushu.Prp_SelectedIndex = 0
                    End If
                End If

                If uscCmbSel.Visible = True And uscCmbSel.Enabled Then
                    uscCmbSel.Prp_SelectedValue = prmkey.select_inf(3)
                End If

                ' select_inf(4) passes through fncSetYmdSlash before CDate; a value CDate cannot
                ' parse throws into the catch below and is reported, leaving the date unchanged.
                Dim strDate As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4))
                If fromTo = clsEnum.e_from_to.date_from Then
                    uscDate.Prp_FromDate = CDate(strDate)
                Else
                    uscDate.Prp_ToDate = CDate(strDate)
                End If

                ' The time combo is restored from select_inf(1) only when it is the visible,
                ' enabled time control.
                If uscCmbTime.Visible = True And uscCmbTime.Enabled Then
                    uscCmbTime.Prp_SelectedValue = prmkey.select_inf(1)
                End If

                ' The derived hook runs after every control above has been updated, so it sees the
                ' restored values.
                Call subOvrEvtDateSelected(fromTo, prmkey)
            Catch oExcept As clsShard.ThrowException
                oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.Text, oExcept.Message, MessageBoxIcon.Error)
            Catch ex As Exception
                Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
                oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error)
            End Try
        Finally
            'カーソルをデフォルトに設定する
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '*************************************************************************************
    '　処理内容：個人一覧ボタンが押された時の処理
    '　注意事項：なし
    '*************************************************************************************
    Private Sub btnList_Click(sender As System.Object, e As System.EventArgs) Handles btnList.Click
        ' Opens the kojin list form for the current facility and, when a person is chosen there,
        ' stores that single code and name and locks the filter controls.
        Try
            Dim conGamenName As String = "frmListSelKojin"
            Dim lenCutNo As Integer = 0

            ' The result array is cleared first so a stale name from an earlier visit is not read
            ' back.
            pro_srtPrmkey.prm_ary_key = Nothing
            pro_srtPrmkey.subSetKey(, uscCmbShisetsu.Prp_SelectedValue)
            pro_clsCom.subShowNextForm(Me, conGamenName, pro_srtPrmkey, False, True)

            If pro_srtPrmkey.selected = True Then
                Dim intKojinCode As Integer = pro_srtPrmkey.select_inf(0)
                Dim strKojinName As String = pro_srtPrmkey.prm_ary_key(0)
                ' The facility is assigned before the code and name, so if the facility change
                ' handler runs, its reset through subOvrKojinEnable(False) happens before the
                ' selection is stored rather than wiping it afterwards.
                uscCmbShisetsu.Prp_SelectedValue = pro_srtPrmkey.sisetu
                pro_kojin_code = Nothing
                ReDim pro_kojin_code(0)
                pro_kojin_code(0) = intKojinCode
                lblKojinName.Text = strKojinName
                ' Passing True disables the tou panel, shokushu, sel and nyuusho controls and
                ' keeps pro_kojin_code and the label, since only the False path clears them.
                Call subOvrKojinEnable(True)
            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.pro_strGmnNm, oExcept.Message, MessageBoxIcon.Error, oExcept.strBiko)
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'カーソルをデフォルトに設定する
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '*************************************************************************************
    '　処理内容：クリアボタンが押された時の処理
    '　注意事項：なし
    '*************************************************************************************
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        Try
            ' Drops the chosen person and re-enables every filter, returning the form to selection
            ' by facility and filters.
            Call subOvrKojinEnable(False)
        Catch oExcept As clsShard.ThrowException
            oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.pro_strGmnNm, oExcept.Message, MessageBoxIcon.Error, oExcept.strBiko)
        Catch ex As Exception
            Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'カーソルをデフォルトに設定する
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '*************************************************************************************
    '　処理内容：棟が変更された時の処理
    '　注意事項：なし
    '*************************************************************************************
    Private Sub uscCmbTou_evtSelectedIndexChanged() Handles uscCmbTou.evtSelectedIndexChanged
        Try
            Try
                ' The tou value becomes the key's parameter, so the room list built next is
                ' initialised from that tou, with a leading all-rooms entry at 0.
                pro_srtPrmkey.subSetPrmKey(uscCmbTou.Prp_SelectedValue)
                uscCmbRoom.subSetInit(pro_srtPrmkey, 0, "全ての部屋")
            Catch oExcept As clsShard.ThrowException
                oExcept.subErrMsgDisp(oExcept.strClassName, oExcept.strMethodName, Me.pro_strGmnNm, oExcept.Message, MessageBoxIcon.Error, oExcept.strBiko)
            Catch ex As Exception
                Dim oExcept As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
                oExcept.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
            End Try
        Finally
            'カーソルをデフォルトに設定する
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '*************************************************************************************
    '　処理概要：フォーム初期化前の処理
    '　注意事項：なし
    '*************************************************************************************
    Protected Overrides Sub subOvrInitBefore()
        ' Runs the base step, then fills the facility combo and every control that depends on the
        ' facility key, and ends in the no-person state; errors are rethrown rather than shown, so
        ' the caller decides how to report them.
        Try
            MyBase.subOvrInitBefore()
            ' The facility combo starts from pro_srtPrmkey.sisetu, then the key is reset to
            ' whatever the combo actually selected, so the sel and date controls below are built
            ' for that facility.
            Me.uscCmbShisetsu.subSetInit(Me.pro_srtPrmkey, pro_srtPrmkey.sisetu)
            pro_srtPrmkey.subSetKey(, uscCmbShisetsu.Prp_SelectedValue)
            Me.uscCmbSel.subSetInit(Me.pro_srtPrmkey, "")
            Me.uscDate.subSetInit(Me.pro_srtPrmkey, "")

            With Me.uscDate
                ' When the date control starts on today and shows a to-date, the range is
                ' collapsed to a single day by copying the from-date.
                If .Prp_InitDate = clsEnum.e_init_date.today Then
                    If .Prp_VisibleTo Then
                        .Prp_ToDate = .Prp_FromDate
                    End If
                End If
            End With

            ' Only the time control chosen by Prp_CtrlTimeKbn is initialised; radio and none need
            ' no data here.
            Select Case Me.Prp_CtrlTimeKbn
                Case e_ctrl_timeKbn.combo
                    Me.uscCmbTime.subSetInit(Me.pro_srtPrmkey, "")
                Case e_ctrl_timeKbn.combo_all
                    Me.uscCmbTime.subSetInit(Me.pro_srtPrmkey, 0, "全ての時間区分")
                Case e_ctrl_timeKbn.check_3
                    ' check_3 and check_7 both start from pro_intTimeKbnCheckedVal; their
                    ' different layouts were already applied by subVisibleTimeKbnCtrl.
                    Me.uscChkTime.subSetInit(Me.pro_srtPrmkey, pro_intTimeKbnCheckedVal)
                Case e_ctrl_timeKbn.check_7
                    Me.uscChkTime.subSetInit(Me.pro_srtPrmkey, pro_intTimeKbnCheckedVal)
                Case e_ctrl_timeKbn.radio
                Case Else
            End Select
            ' Ends in the no-person state, which also builds the shokushu, tou, room and nyuusho
            ' lists from the current key.
            Call subOvrKojinEnable(False)

        Catch oExcept As clsShard.ThrowException
            ' A ThrowException gets this method added to its route and is rethrown as is, while
            ' any other exception is wrapped once, so the route grows by one entry per level.
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#Region "チェック"
    '*************************************************************************************
    '　処理概要：チェック処理
    '*************************************************************************************
    Protected Overrides Function fncOvrChkInputData() As Boolean
        ' The extra checks run only when the base checks pass; the result is False if the base
        ' fails or no kojin codes are found.
        Dim blnRtn As Boolean = MyBase.fncOvrChkInputData()
        If blnRtn = True Then

            ' An empty label means no person was picked from the list, so codes are gathered from
            ' the current filters: today's date, both inclusion flags False, no id or name, and
            ' the tou, room, shokushu and nyuusho values.
            If Me.lblKojinName.Text.Length = 0 Then
                subOvrSetKojinId(uscCmbShisetsu.Prp_SelectedValue, Date.Today.ToString("yyyyMMdd"), False, False, "", "", uscCmbTou.Prp_SelectedValue, uscCmbRoom.Prp_SelectedValue, uscCmbShokushu.Prp_SelectedValue, uscCmbNyuusho.Prp_SelectedValue)

            End If


            ' A lookup that matched no rows leaves pro_kojin_code Nothing, which is reported as no
            ' data and makes the check fail.
            If IsNothing(pro_kojin_code) = True Then
                clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, Me.pro_strGmnNm)
                blnRtn = False
            End If

        End If
        Return blnRtn
    End Function

#End Region

#Region "Overridable"
    '*************************************************************************************
    '　処理内容：外部フォームが日付ボタンが押された時の処理をオーバーライドする為のメソッド
    '　注意事項：なし
    '*************************************************************************************
    Protected Overridable Sub subOvrEvtDateBtnClick(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey)
    End Sub

    '*************************************************************************************
    '　処理内容：外部フォームが日付が選択された時の処理をオーバーライドする為のメソッド
    '　注意事項：なし
    '*************************************************************************************
    Protected Overridable Sub subOvrEvtDateSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey)
    End Sub

    '*************************************************************************************
    '　処理内容：外部フォームが個人指定された時の処理をオーバーライドする為のメソッド
    '　注意事項：なし
    '*************************************************************************************
    Protected Overridable Sub subOvrKojinEnable(ByVal prm_kojin_set As Boolean)
        Try
            ' blnEnabled is the inverse of prm_kojin_set: choosing a person disables the filter
            ' controls, clearing re-enables them.
            Dim blnEnabled As Boolean = If(prm_kojin_set, False, True)
            ' The shokushu, tou, room and nyuusho lists are rebuilt in both cases, so filter
            ' values chosen earlier go back to their initial state.
            If pro_blnShokushuAll = False Then
                uscCmbShokushu.subSetInit(pro_srtPrmkey, "")
            Else
                uscCmbShokushu.subSetInit(pro_srtPrmkey, 0, "全ての食種")
            End If
            Me.uscCmbTou.subSetInit(Me.pro_srtPrmkey, 0, "全ての棟")
            ' The parameter is reset to 0 between the tou and room lists, so the room list is not
            ' built from a previously chosen tou; uscCmbTou_evtSelectedIndexChanged sets it again
            ' when a tou is picked.
            pro_srtPrmkey.subSetPrmKey(0)
            Me.uscCmbRoom.subSetInit(Me.pro_srtPrmkey, 0, "全ての部屋")
            Me.uscCmbNyuusho.subSetInit(Me.pro_srtPrmkey, 0, "全ての入所者区分")
            ' Only the False path clears the code and label; with True, the values already stored
            ' by the caller are kept.
            If prm_kojin_set = False Then
                pro_kojin_code = Nothing
                lblKojinName.Text = ""
            Else

            End If
            ' Only the tou panel, shokushu, sel and nyuusho follow blnEnabled; the room and time
            ' controls are not toggled here.
            pnlTou.Enabled = blnEnabled
            uscCmbShokushu.Enabled = blnEnabled
            uscCmbSel.Enabled = blnEnabled
            uscCmbNyuusho.Enabled = blnEnabled

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

#End Region

#Region "コントロール値取得"
    Protected Function fncGetShisetsuNo() As Integer
        Return Me.uscCmbShisetsu.Prp_SelectedValue
    End Function
    Protected Function fncGetShisetsuNm() As String
        ' Unlike the other name getters, the facility name passes through fncGetCutNo before being
        ' trimmed.
        Return fncGetCutNo(Me.uscCmbShisetsu.fncGetSelectedText).Trim
    End Function
    Protected Function fncGetShokushuNo() As Integer
        Return Me.uscCmbShokushu.Prp_SelectedValue
    End Function
    Protected Function fncGetShokushuNm() As String
        Return Me.uscCmbShokushu.fncGetSelectedText.Trim
    End Function
    Protected Function fncGetSelNo() As Integer
        Return Me.uscCmbSel.Prp_SelectedValue
    End Function
    Protected Function fncGetSelNm() As String
        Return Me.uscCmbSel.fncGetSelectedText.Trim
    End Function
    Protected Function fncGetDateS() As String
        ' The text is formatted by fncGetDateString according to the date control's year-month-day
        ' kind.
        Return fncGetDateString(Me.uscDate.Prp_FromDate, uscDate.Prp_FmtYmd)
    End Function
    Protected Function fncGetDateE() As String
        ' Returns an empty string when the to-date is hidden, so callers never get a to-date the
        ' user cannot see.
        If Me.uscDate.Prp_VisibleTo = True Then
            Return fncGetDateString(Me.uscDate.Prp_ToDate, uscDate.Prp_FmtYmd)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns the time codes from whichever time control is visible and enabled, checked in the
    ''' order combo, radio, checkbox; with none active the result is an empty array, never Nothing.
    ''' </summary>
    Protected Function fncGetTimeKbnNo() As Integer()
        Dim itmNo() As Integer = New Integer() {}
        If Me.uscCmbTime.Visible = True And Me.uscCmbTime.Enabled = True Then
            ' Combo value 0 is the all entry added for combo_all and expands to all seven codes in
            ' the order 1, 3, 5, 2, 4, 6, 7; any other value gives a one-element array, for
            ' example value 4 gives {4}.
            If Me.uscCmbTime.Prp_SelectedValue = 0 Then
                itmNo = New Integer() {1, 3, 5, 2, 4, 6, 7} 'すべて
            Else
                itmNo = New Integer() {Me.uscCmbTime.Prp_SelectedValue}
            End If
        ElseIf Me.uscRdoTime.Visible = True And Me.uscRdoTime.Enabled = True Then
            ' Radio index 0 gives all seven codes; any other index gives only 1, 3 and 5.
            If Me.uscRdoTime.Prp_BtnSelectedIdx = 0 Then
                itmNo = New Integer() {1, 3, 5, 2, 4, 6, 7} 'すべて
            Else
                itmNo = New Integer() {1, 3, 5}
            End If
        ElseIf Me.uscChkTime.Visible = True And Me.uscChkTime.Enabled = True Then
            itmNo = Me.uscChkTime.fncGetCheckedVal()
        End If
        Return itmNo
    End Function

    ''' <summary>
    ''' Names follow the same control order as fncGetTimeKbnNo, but the radio branch supplies no
    ''' names and returns an empty array.
    ''' </summary>
    Protected Function fncGetTimeKbnNm() As String()
        Dim itmNm() As String = New String() {}
        If Me.uscCmbTime.Visible = True And Me.uscCmbTime.Enabled = True Then
            itmNm = New String() {Me.uscCmbTime.fncGetSelectedText.Trim}
        ElseIf Me.uscRdoTime.Visible = True And Me.uscRdoTime.Enabled = True Then
        ElseIf Me.uscChkTime.Visible = True And Me.uscChkTime.Enabled = True Then
            itmNm = Me.uscChkTime.fncGetCheckedNm()
        End If
        Return itmNm
    End Function

    Protected Function fncGetTouNo() As Integer
        Return Me.uscCmbTou.Prp_SelectedValue
    End Function
    Protected Function fncGetRoomNo() As Integer
        Return Me.uscCmbRoom.Prp_SelectedValue
    End Function
    Protected Function fncGetNyushoNo() As Integer
        Return Me.uscCmbNyuusho.Prp_SelectedValue
    End Function


    ''' <summary>
    ''' Runs the kojin query with the given filters and replaces pro_kojin_code with the distinct
    ''' codes found; prm_time_kbn is 7 when not given.
    ''' </summary>
    Protected Overridable Sub subOvrSetKojinId(ByVal prm_sisetu As Integer, ByVal prm_date As String, ByVal prm_taisyo_komi As Boolean, ByVal prm_spot_komi As Boolean, Optional prm_id As String = "", Optional prm_name As String = "", Optional ByVal prm_tou As Integer = 0, Optional ByVal prm_heya As Integer = 0, Optional ByVal prm_shokusyu_kbn As Integer = 0, Optional ByVal prm_nyusho_kbn As Integer = 0, Optional ByVal prm_time_kbn As Integer = 7, Optional ByVal prm_date_to As String = "", Optional ByVal prm_month_first_taisyo_only_komi As Boolean = False)
        Dim ht As New Hashtable

        ' Using disposes the table as soon as the codes have been copied out.
        Using dt As DataTable = pro_clsCom.fncGetKojinDt(prm_sisetu, prm_date, prm_taisyo_komi, prm_spot_komi, True, , , prm_id, prm_name, prm_tou, prm_heya, prm_shokusyu_kbn, _
                                                       prm_nyusho_kbn, prm_time_kbn, prm_date_to, , prm_month_first_taisyo_only_komi)
            For i As Integer = 0 To (dt.Rows.Count - 1)
                ' Codes are used as Hashtable keys so a person appearing on several rows is kept
                ' once; the empty string value is never read.
                ht(dt.Rows(i)("個人情報_個人コード")) = ""
            Next
        End Using

        ' The previous codes are discarded before collecting, so with zero rows the field ends as
        ' Nothing rather than an empty array.
        pro_kojin_code = Nothing

        Dim cnt As Integer = 0
        ' Hashtable key order is not defined, so the codes do not keep row order; the array grows
        ' one slot per key with ReDim Preserve, for example three distinct codes fill indices 0 to
        ' 2.
        For Each kojinCode As Integer In ht.Keys
            ReDim Preserve pro_kojin_code(cnt)
            pro_kojin_code(cnt) = kojinCode
            cnt += 1
        Next
    End Sub


#End Region

#Region "コントロールの属性"

    '--------------------------------------------------------------------------------------
    '　処理概要：食種コンボボックスの表示状態を取得・設定します。
    '--------------------------------------------------------------------------------------
    <System.ComponentModel.Description("食種コンボボックスの表示状態を取得・設定します。"), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleCmbShokushu() As Boolean
        Get
            Return Me._Prp_VisibleCmbShokushu
        End Get
        Set(ByVal value As Boolean)
            Me._Prp_VisibleCmbShokushu = value
            ' Both shokushu and sel visibility are re-applied from their stored flags, not only
            ' this one.
            subVisibleCmb()
        End Set
    End Property
    Private Const pri_conVisibleCmbShokushu As Boolean = True
    Private _Prp_VisibleCmbShokushu As Boolean

    '--------------------------------------------------------------------------------------
    '　処理概要：選択ﾒﾆｭｰコンボボックスの表示状態を取得・設定します。
    '--------------------------------------------------------------------------------------
    <System.ComponentModel.Description("選択ﾒﾆｭｰコンボボックスの表示状態を取得・設定します。"), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleCmbSel() As Boolean
        Get
            Return Me._Prp_VisibleCmbSel
        End Get
        Set(ByVal value As Boolean)
            Me._Prp_VisibleCmbSel = value
            subVisibleCmb()
        End Set
    End Property
    Private Const pri_conVisibleCmbSel As Boolean = True
    Private _Prp_VisibleCmbSel As Boolean

    '--------------------------------------------------------------------------------------
    '　処理概要：終了日設定ボタンの表示状態を取得・設定します。
    '--------------------------------------------------------------------------------------
    <System.ComponentModel.Description("終了日設定ボタンの表示状態を取得・設定します。"), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property Prp_VisibleBtnDateToSet() As Boolean
        Get
            Return Me._Prp_VisibleBtnDateToSet
        End Get
        Set(ByVal value As Boolean)
            Me._Prp_VisibleBtnDateToSet = value
            ' The flag is also pushed to the date control's to-date set button.
            uscDate.Prp_VisibleToSetBtn = value
            subVisibleCmb()
        End Set
    End Property
    Private Const pri_conVisibleBtnDateToSet As Boolean = False
    Private _Prp_VisibleBtnDateToSet As Boolean

    '--------------------------------------------------------------------------------------
    '　処理概要：日付の表示位置を取得・設定します。
    '--------------------------------------------------------------------------------------
    <System.ComponentModel.Description("日付の表示位置を取得・設定します。"), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_PosDateBottom() As Boolean
        Get
            Return Me._Prp_PosDateBottom
        End Get
        Set(ByVal value As Boolean)
            Me._Prp_PosDateBottom = value
            subVisibleCmb()
        End Set
    End Property
    Private Const pri_conPosDateBottom As Boolean = True
    Private _Prp_PosDateBottom As Boolean

    '--------------------------------------------------------------------------------------
    '　処理概要：時間区分コントロールの種類を取得・設定します。
    '--------------------------------------------------------------------------------------
    <System.ComponentModel.Description("時間区分コントロールの種類を取得・設定します。"), _
     System.ComponentModel.DefaultValue(e_ctrl_timeKbn.none)> _
    Public Property Prp_CtrlTimeKbn() As e_ctrl_timeKbn
        Get
            Return Me._Prp_CtrlTimeKbn
        End Get
        Set(ByVal value As e_ctrl_timeKbn)
            Me._Prp_CtrlTimeKbn = value
            ' Changing the kind at once shows the matching time control and hides the others; its
            ' data is only loaded later in subOvrInitBefore.
            subVisibleTimeKbnCtrl()
        End Set
    End Property
    Private Const pri_conCtrlTimeKbn As e_ctrl_timeKbn = e_ctrl_timeKbn.none
    Private _Prp_CtrlTimeKbn As e_ctrl_timeKbn

    '--------------------------------------------------------------------------------------
    '　処理概要：棟コンボボックスの表示状態を取得・設定します。
    '--------------------------------------------------------------------------------------
    <System.ComponentModel.Description("棟コンボボックスの表示状態を取得・設定します。"), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleCmbTou() As Boolean
        Get
            Return Me._Prp_VisibleCmbTou
        End Get
        Set(ByVal value As Boolean)
            Me._Prp_VisibleCmbTou = value
            Me.uscCmbTou.Visible = value
            Me.pnlTou.Visible = value
            ' Room visibility follows tou here, so hiding tou hides room too and showing tou shows
            ' room again.
            If Me._Prp_VisibleCmbTou = False Then
                Me.Prp_VisibleCmbRoom = False
            Else
                Me.Prp_VisibleCmbRoom = True
            End If
        End Set
    End Property
    Private Const pri_conVisibleCmbTou As Boolean = True
    Private _Prp_VisibleCmbTou As Boolean

    '--------------------------------------------------------------------------------------
    '　処理概要：部屋コンボボックスの表示状態を取得・設定します。
    '--------------------------------------------------------------------------------------
    <System.ComponentModel.Description("部屋コンボボックスの表示状態を取得・設定します。"), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleCmbRoom() As Boolean
        Get
            Return Me._Prp_VisibleCmbRoom
        End Get
        Set(ByVal value As Boolean)
            Me._Prp_VisibleCmbRoom = value
            ' Only the room combo is affected; setting this alone leaves tou unchanged.
            Me.uscCmbRoom.Visible = value
        End Set
    End Property
    Private Const pri_conVisibleCmbRoom As Boolean = True
    Private _Prp_VisibleCmbRoom As Boolean

    '--------------------------------------------------------------------------------------
    '　処理概要：入所区分コンボボックスの表示状態を取得・設定します。
    '--------------------------------------------------------------------------------------
    <System.ComponentModel.Description("入所区分コンボボックスの表示状態を取得・設定します。"), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleCmbNyusho() As Boolean
        Get
            Return Me._Prp_VisibleCmbNyusho
        End Get
        Set(ByVal value As Boolean)
            Me._Prp_VisibleCmbNyusho = value
            Me.uscCmbNyuusho.Visible = value
        End Set
    End Property
    Private Const pri_conVisibleCmbNyusho As Boolean = True
    Private _Prp_VisibleCmbNyusho As Boolean

#End Region


    Private Sub subVisibleCmb()
        Me.uscCmbShokushu.Visible = Me.Prp_VisibleCmbShokushu
        Me.uscCmbSel.Visible = Me.Prp_VisibleCmbSel
    End Sub

    Private Sub subVisibleTimeKbnCtrl()
        ' All three time controls are hidden first, so at most the one matching the kind ends
        ' visible, and none for none.
        Me.uscRdoTime.Visible = False
        Me.uscChkTime.Visible = False
        Me.uscCmbTime.Visible = False
        Select Case Me.Prp_CtrlTimeKbn
            Case e_ctrl_timeKbn.combo, e_ctrl_timeKbn.combo_all
                Me.uscCmbTime.Visible = True
            Case e_ctrl_timeKbn.check_3
                Me.uscChkTime.Visible = True
            Case e_ctrl_timeKbn.check_7
                ' check_7 reconfigures the shared checkbox control: seven titled buttons laid out
                ' top-down in a 400 by 210 box with 150 by 23 buttons and the time_kbn check kind;
                ' check_3 leaves the control's current settings as they are.
                With Me.uscChkTime
                    .Visible = True
                    .Prp_FlowDirection = System.Windows.Forms.FlowDirection.TopDown
                    .Prp_BtnTitle1 = "Chk1"
                    .Prp_BtnTitle2 = "Chk2"
                    .Prp_BtnTitle3 = "Chk3"
                    .Prp_BtnTitle4 = "Chk4"
                    .Prp_BtnTitle5 = "Chk5"
                    .Prp_BtnTitle6 = "Chk6"
                    .Prp_BtnTitle7 = "Chk7"

                    .Size = New System.Drawing.Size(400, 210)
                    .Prp_BtnSize = New System.Drawing.Size(150, 23)

                    .Prp_ChkKind = clsEnum.e_chk_kind.time_kbn

                End With
            Case e_ctrl_timeKbn.radio
                Me.uscRdoTime.Visible = True
            Case Else
        End Select
    End Sub

End Class
