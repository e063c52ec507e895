''' <summary>
''' Lets the user pick a set of menus to reuse and where they go, then records that choice in the
''' shared key pro_srtPrmkey and closes. subOvrInitBefore reads the incoming key and assigns
''' Prp_RecycleMode from prm_ary_key(0). That setter picks the source tab and swaps the destination
''' between a number field (genan) and a date field (any other mode); the method then prefills both
''' sides. While the form is open, search-button handlers copy the current source fields into the
''' key given to each picker, and selection handlers copy a picked row's select_inf values back into
''' the fields. btnExecute_Click checks, in yotei mode only, that the destination month still has a
''' weekday, and checks that at least one source row with 料理数 &gt; 0 exists; it then writes the
''' result with subSetPrmKey and calls subOvrFormClose. Event handlers show their own errors, while
''' subOvrInitBefore adds its route and rethrows to its caller.
''' </summary>
Public Class frmBaseEditRcy
    Inherits frmBaseOrgSub

    ''' <summary>
    ''' Shared date helper used to turn yyyyMMdd strings into slash form, find the last day of a
    ''' month and build the calendar for the weekday check.
    ''' </summary>
    Protected pro_clsDate As New clsDate

    Private Const pri_RecycleMode As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei

    ''' <summary>
    ''' Moves uscSakiNo to uscSakiDate's X position so the number and date fields share one spot,
    ''' since the mode setter shows only one of them; the three destination info labels start blank
    ''' and are filled in subOvrInitBefore.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        uscSakiNo.Location = New Point(uscSakiDate.Location.X, uscSakiNo.Location.Y)
        uscSakiInf1.Prp_Text = ""
        uscSakiInf2.Prp_Text = ""
        uscSakiInf3.Prp_Text = ""
        tabMoto.SizeMode = TabSizeMode.Normal
        tabMoto.SizeMode = TabSizeMode.Fixed

    End Sub

    ''' <summary>
    ''' The setter reshapes the layout at once, so it may only be assigned after InitializeComponent
    ''' has created the controls; subOvrInitBefore does this.
    ''' </summary>
    <System.ComponentModel.DefaultValue(2), _
     System.ComponentModel.Description("再利用動作モードを取得・設定します。")> _
    Public Property Prp_RecycleMode As clsEnum.e_kon_kind
        Get
            Return _Prp_RecycleMode
        End Get
        Set(value As clsEnum.e_kon_kind)
            Dim blnGenan As Boolean = False

            ' genan shows the number-based source on tab 0; every other value uses tab 1, which
            ' holds the facility and date range.
            Select Case value
                Case clsEnum.e_kon_kind.genan
                    blnGenan = True
                    tabMoto.SelectedIndex = 0
                Case Else
                    tabMoto.SelectedIndex = 1
            End Select

            ' In genan mode the title and width are left as they are; in any other mode the first
            ' destination label is retitled and widened to the facility selector's width.
            uscSakiInf1.Prp_LblTitle = If(blnGenan, uscSakiInf1.Prp_LblTitle, "学　校")
            uscSakiInf1.Width = If(blnGenan, uscSakiInf1.Width, uscMotoYtiSisetu.Width)
            ' The Integer 0 or 1 converts to False or True, so the destination date is shown
            ' exactly when the number field on the next line is hidden.
            uscSakiDate.Visible = If(blnGenan, 0, 1)
            uscSakiNo.Visible = blnGenan
            lblKara.Visible = Not (blnGenan)
            ' The group loses 30 pixels on each genan assignment, so assigning genan twice shrinks
            ' it by 60; other modes leave the height unchanged.
            grpRcyTo.Height = If(blnGenan, grpRcyTo.Height - 30, grpRcyTo.Height)
            ' The value is stored after the layout changes; btnExecute_Click reads this backing
            ' field directly.
            _Prp_RecycleMode = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Holds whatever value was last assigned; no range check is made on the enum.
    ''' </summary>
    Private _Prp_RecycleMode As clsEnum.e_kon_kind

#Region "イベント"
    ''' <summary>
    ''' 予定献立検索ボタン押下時処理
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscMotoYtiDate_Click(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) _
    Handles uscMotoYtiDate.evtBtnClick
        ' prmkey is passed by reference, so the values set here are what the date picker's search
        ' uses: kind, facility, eda and the day of whichever end was clicked.
        Try
            ' Radio index 1 maps to yotei and any other index to jissi; uscMotoYtiDate_evtSelected
            ' and btnExecute_Click use the same mapping.
            If uscKonKind.Prp_rdoSelectedIdx = 1 Then
                prmkey.kon_kind = Integer.Parse(clsEnum.e_kon_kind.yotei)
            Else
                prmkey.kon_kind = Integer.Parse(clsEnum.e_kon_kind.jissi)
            End If
            prmkey.sisetu = uscMotoYtiSisetu.Prp_SelectedValue
            prmkey.eda = uscMotoYtiEda.Prp_SelectedValue
            ' fromTo picks the From or To date, so each end of the range searches around its own
            ' day.
            prmkey.kon_day = If(fromTo = clsEnum.e_from_to.date_from, _
                                uscMotoYtiDate.Prp_FromDate, uscMotoYtiDate.Prp_ToDate).ToString("yyyyMMdd")

        Catch ThEx As clsShard.ThrowException
            'エラー処理
            ThEx.subErrMsgDisp(ThEx.strClassName, ThEx.strMethodName, pro_strGmnNm, ThEx.Message, _
                               MessageBoxIcon.Error, ThEx.strBiko)
        Catch ex As Exception
            ' Any other failure is wrapped with this class and method name so it goes through the
            ' same message display; the handler then returns without rethrowing.
            Dim ThEx As New clsShard.ThrowException(ex.Message, ex, _
                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                       System.Reflection.MethodBase.GetCurrentMethod.Name)

            ThEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, _
                               ex.Message, _
                               MessageBoxIcon.Error, _
                               "なし")
        Finally
            'スプラッシュ表示ステータス終了
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' メイン画面設定日付変更時処理
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscMotoYtiDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) _
    Handles uscMotoYtiDate.evtSelected
        Dim strYmd As String
        Try
            ' select_inf(4) holds the picked row's day as yyyyMMdd; it is put into slash form
            ' before being written to the chosen end of the range.
            strYmd = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)
            '選択項目を画面にセットする（学校に設定と同じ動作をさせる）

            If fromTo = clsEnum.e_from_to.date_from Then
                uscMotoYtiDate.Prp_FromDate = strYmd
            Else
                uscMotoYtiDate.Prp_ToDate = strYmd
            End If

            ' The radio follows the picked row's kind so that later searches and the execute check
            ' use the same table: 1 for yotei, 2 for anything else.
            If prmkey.kon_kind = Integer.Parse(clsEnum.e_kon_kind.yotei) Then
                uscKonKind.Prp_rdoSelectedIdx = 1
            Else
                uscKonKind.Prp_rdoSelectedIdx = 2
            End If
            ' In this picker's rows select_inf(0) is the facility and select_inf(3) the eda.
            uscMotoYtiSisetu.Prp_SelectedValue = prmkey.select_inf(0)
            uscMotoYtiEda.Prp_SelectedValue = prmkey.select_inf(3)

        Catch ThEx As clsShard.ThrowException
            'エラー処理
            ThEx.subErrMsgDisp(ThEx.strClassName, ThEx.strMethodName, pro_strGmnNm, ThEx.Message, _
                               MessageBoxIcon.Error, ThEx.strBiko)
        Catch ex As Exception
            Dim ThEx As New clsShard.ThrowException(ex.Message, ex, _
                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                       System.Reflection.MethodBase.GetCurrentMethod.Name)

            ThEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, _
                               ex.Message, _
                               MessageBoxIcon.Error, _
                               "なし")
        Finally
            'スプラッシュ表示ステータス終了
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try


    End Sub
    ''' <summary>
    ''' 献立検索ボタン押下時処理
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <param name="prm_Cancel"></param>
    ''' <remarks></remarks>
    Private Sub uscMotoGenDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey, ByRef prm_Cancel As Boolean) _
    Handles uscMotoGenDate.evtBtnClick
        Try

            ' Only FromDate is sent, whatever fromTo is, because this source has a single month
            ' rather than a range; prm_Cancel is never set here, so the search is not cancelled.
            prmkey.eda = uscMotoGenEda.Prp_SelectedValue
            prmkey.kon_day = uscMotoGenDate.Prp_FromDate.ToString("yyyyMMdd")
            ' The key carries only the start number of the range.
            prmkey.kon_no = uscMotoGenNoFrom.Prp_Value
        Catch ThEx As clsShard.ThrowException
            'エラー処理
            ThEx.subErrMsgDisp(ThEx.strClassName, ThEx.strMethodName, pro_strGmnNm, ThEx.Message, _
                               MessageBoxIcon.Error, ThEx.strBiko)
        Catch ex As Exception
            Dim ThEx As New clsShard.ThrowException(ex.Message, ex, _
                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                       System.Reflection.MethodBase.GetCurrentMethod.Name)

            ThEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, _
                               ex.Message, _
                               MessageBoxIcon.Error, _
                               "なし")
        Finally
            'スプラッシュ表示ステータス終了
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try

    End Sub

    
    ''' <summary>
    ''' メイン画面設定日付変更時処理
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscMotoGenDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) _
    Handles uscMotoGenDate.evtSelected
        Dim strYmd As String
        Try
            ' In this picker's rows the day is select_inf(1), the eda select_inf(4) and the number
            ' select_inf(5).
            strYmd = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(1), True)
            '選択項目を画面にセットする
            uscMotoGenDate.Prp_FromDate = strYmd
            uscMotoGenEda.Prp_SelectedValue = prmkey.select_inf(4)
            ' Both ends get the same number, so a pick narrows the range to that single number;
            ' once both lines have run the ends are equal, whether or not the range handler fires
            ' in between.
            uscMotoGenNoFrom.Prp_Value = prmkey.select_inf(5)
            uscMotoGenNoTo.Prp_Value = prmkey.select_inf(5)

        Catch ThEx As clsShard.ThrowException
            'エラー処理
            ThEx.subErrMsgDisp(ThEx.strClassName, ThEx.strMethodName, pro_strGmnNm, ThEx.Message, _
                               MessageBoxIcon.Error, ThEx.strBiko)
        Catch ex As Exception
            Dim ThEx As New clsShard.ThrowException(ex.Message, ex, _
                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                       System.Reflection.MethodBase.GetCurrentMethod.Name)

            ThEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, _
                               ex.Message, _
                               MessageBoxIcon.Error, _
                               "なし")
        Finally
            'スプラッシュ表示ステータス終了
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try


    End Sub
    '原案献立の終番号は開始番号未満にならないようにする
    Private Sub uscMotoGenNo_evtValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles uscMotoGenNoFrom.evtValueChanged, uscMotoGenNoTo.evtValueChanged
        Try
            ' One handler serves both number fields, and only To is ever moved: whenever From
            ' exceeds To, To is raised to From. Example: From 5 and To 3 gives To 5; lowering To
            ' to 2 while From is 4 puts it back to 4.
            If uscMotoGenNoFrom.Prp_Value > uscMotoGenNoTo.Prp_Value Then
                uscMotoGenNoTo.Prp_Value = uscMotoGenNoFrom.Prp_Value
            End If
        Catch ThEx As clsShard.ThrowException
            'エラー処理
            ThEx.subErrMsgDisp(ThEx.strClassName, ThEx.strMethodName, pro_strGmnNm, ThEx.Message, _
                               MessageBoxIcon.Error, ThEx.strBiko)
        Catch ex As Exception
            Dim ThEx As New clsShard.ThrowException(ex.Message, ex, _
                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                       System.Reflection.MethodBase.GetCurrentMethod.Name)

            ThEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, _
                               ex.Message, _
                               MessageBoxIcon.Error, _
                               "なし")
        Finally
            'スプラッシュ表示ステータス終了
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try

    End Sub
    
    ''' <summary>
    ''' メイン画面設定日付変更時処理
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscSakiDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) _
    Handles uscSakiDate.evtSelected
        Dim strYmd As String
        Try
            ' The picked day is clamped into the destination month that subOvrInitBefore set as
            ' MinDate and MaxDate. A day before MinDate becomes MinDate, a day after MaxDate
            ' becomes MaxDate, and anything between is used as picked.
            strYmd = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)
            '選択項目を画面にセットする
            If CDate(strYmd) < uscSakiDate.Prp_MinDate Then
                uscSakiDate.Prp_FromDate = uscSakiDate.Prp_MinDate
            ElseIf CDate(strYmd) > uscSakiDate.Prp_MaxDate Then
                uscSakiDate.Prp_FromDate = uscSakiDate.Prp_MaxDate
            Else
                uscSakiDate.Prp_FromDate = strYmd
            End If
        Catch ThEx As clsShard.ThrowException
            'エラー処理
            ThEx.subErrMsgDisp(ThEx.strClassName, ThEx.strMethodName, pro_strGmnNm, ThEx.Message, _
                               MessageBoxIcon.Error, ThEx.strBiko)
        Catch ex As Exception
            Dim ThEx As New clsShard.ThrowException(ex.Message, ex, _
                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                       System.Reflection.MethodBase.GetCurrentMethod.Name)

            ThEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, _
                               ex.Message, _
                               MessageBoxIcon.Error, _
                               "なし")
        Finally
            'スプラッシュ表示ステータス終了
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try

    End Sub
#End Region

#Region "処理"

    ''' <summary>
    ''' 初期化処理：オーバーライド
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()

        ' Needs pro_srtPrmkey already filled: prm_ary_key(0) holds the mode and prm_ary_key(1) the
        ' destination, a number in genan mode and a yyyyMMdd day otherwise.
        Dim strWork As String
        Dim clsCom As New clsCommon
        Dim clsDB As New clsDbMain

        Try

            'エラーメッセージクリア
            strWork = ""

            'ボタンアイコン設定
            clsCom.subSetIconBtn(btnExecute, My.Resources.recycle, 3)

            'コンポ初期化
            uscMotoGenDate.subSetInit(pro_srtPrmkey, _
            "")
            uscMotoGenEda.subSetInit(pro_srtPrmkey, _
            "", _
            "", _
            "", "")
            uscMotoGenNo.subSetInit(pro_srtPrmkey, _
            "", _
            "", _
            "", "")
            uscMotoYtiDate.subSetInit(pro_srtPrmkey, _
            "")
            uscMotoYtiSisetu.subSetInit(pro_srtPrmkey, _
            "", _
            "", _
            "", "")
            uscMotoYtiEda.subSetInit(pro_srtPrmkey, _
            "", _
            "", _
            "", "")
            uscSakiDate.subSetInit(pro_srtPrmkey, _
            "")
            ' Assigning the property runs its setter, which picks the source tab and switches the
            ' destination fields before anything else is filled.
            Prp_RecycleMode = CInt(pro_srtPrmkey.prm_ary_key(0))

            ' pro_strGmnNm becomes the title of every message this form shows, including its error
            ' displays.
            If Prp_RecycleMode = clsEnum.e_kon_kind.genan Then
                pro_strGmnNm = "献立原案再利用"
            Else
                pro_strGmnNm = "献立再利用"
            End If

            '再利用元指定の各コンポーネントにメイン画面の情報を設定
            uscMotoGenDate.Prp_FromDate = CDate(pro_clsDate.fncSetYmdSlash(pro_srtPrmkey.kon_day, True)).AddMonths(-1)
            ' Source defaults lie one month before the key's kon_day. The genan date keeps the
            ' same day number, and the eda selectors start at the key's eda.
            uscMotoGenEda.Prp_SelectedValue = pro_srtPrmkey.eda
            uscMotoYtiDate.Prp_FromDate = CDate(pro_clsDate.fncSetYmdSlash(pro_srtPrmkey.kon_day, True)).AddMonths(-1)
            ' The yti range ends on the last day of that earlier month. Example: a kon_day on day
            ' 15 of a month gives From on day 15 of the previous month and To on that month's last
            ' day.
            uscMotoYtiDate.Prp_ToDate = pro_clsDate.fncGetMonthLastDay(CDate(pro_clsDate.fncSetYmdSlash(pro_srtPrmkey.kon_day, True)).AddMonths(-1), _
                                                                                clsEnum.e_date_type.date_time, _
                                                                                "yyyyMMdd")
            uscMotoYtiEda.Prp_SelectedValue = pro_srtPrmkey.eda
            If Prp_RecycleMode = clsEnum.e_kon_kind.genan Then
                uscMotoGenNo.Prp_SelectedValue = pro_srtPrmkey.kon_gen_no
                ' With gen_grp_flg on, the facility selector takes the first facility whose 献立原案番号
                ' matches the key's; with no match it keeps its current value.
                If pro_srtPrmkey.sys_inf.gen_grp_flg Then

                    strWork = " S.献立原案番号=" & pro_srtPrmkey.kon_gen_no

                    Using dtList As DataTable = clsDB.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, "", strWork)
                        If dtList.Rows.Count > 0 Then
                            uscMotoYtiSisetu.Prp_SelectedValue = CInt(dtList.Rows(0).Item("施設番号"))
                        End If
                    End Using
                End If
            Else
                ' The reverse lookup: with gen_grp_flg on, the number selector takes the 献立原案番号 of
                ' the key's facility, if that facility row exists.
                If pro_srtPrmkey.sys_inf.gen_grp_flg Then

                    strWork = " 施設番号=" & pro_srtPrmkey.sisetu

                    Using dtList As DataTable = clsDB.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, "", strWork)
                        If dtList.Rows.Count > 0 Then
                            uscMotoGenNo.Prp_SelectedValue = CInt(dtList.Rows(0).Item("献立原案番号"))
                        End If
                    End Using
                End If
                ' Outside genan mode the facility selector always starts at the key's own
                ' facility, whatever the flag says.
                uscMotoYtiSisetu.Prp_SelectedValue = pro_srtPrmkey.sisetu

            End If

            '再利用先指定の各コンポーネントを設定

            If Prp_RecycleMode = clsEnum.e_kon_kind.genan Then
                ' Shows the year-month from the first six characters of kon_day, formatted by
                ' fncGetYmdJp, after one leading space.
                uscSakiInf1.Prp_Text = Space(1) & pro_clsDate.fncGetYmdJp( _
                    Mid(pro_srtPrmkey.kon_day, 1, 6), _
                    False, True)

                strWork = "献立原案番号=" & pro_srtPrmkey.kon_gen_no
                ' prm_ary_key(1) must convert to Decimal; otherwise CDec throws and the error is
                ' rethrown below with this method added to its route.
                uscSakiNo.Prp_Value = CDec(pro_srtPrmkey.prm_ary_key(1))

            Else
                ' The facility number is right-aligned to width 2 and followed by a colon; the
                ' name is appended only if the facility row is found, so an unknown facility
                ' leaves just the number.
                uscSakiInf1.Prp_Text = pro_srtPrmkey.sisetu.PadLeft(2, Space(1)) & ":"

                strWork = " 施設番号=" & pro_srtPrmkey.sisetu

                Using dtList As DataTable = clsDB.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, "", strWork)
                    If dtList.Rows.Count > 0 Then
                        uscSakiInf1.Prp_Text &= dtList.Rows(0).Item("施設名")
                    End If
                End Using
                ' prm_ary_key(1) must be a yyyyMMdd day here; it becomes the default destination
                ' date.
                Dim strYmd As String = pro_clsDate.fncSetYmdSlash(CStr(pro_srtPrmkey.prm_ary_key(1)), True)
                uscSakiDate.Prp_FromDate = strYmd
                ' The first eight characters of the slash form are the year, the month and the
                ' trailing slash, so appending 01 gives the first of that month; MaxDate is that
                ' month's last day.
                uscSakiDate.Prp_MinDate = strYmd.Substring(0, 8) & "01"
                uscSakiDate.Prp_MaxDate = pro_clsDate.fncGetMonthLastDay(uscSakiDate.Prp_MinDate, _
                                                                                clsEnum.e_date_type.date_time, _
                                                                                "yyyyMMdd")
            End If
            ' The eda label is filled in every mode from m_eda; if no row matches, it stays blank.
            strWork = "献立枝番=" & pro_srtPrmkey.eda

            Using dtList As DataTable = clsDB.fncGetTblData(clsEnum.e_data_kind.m_eda, "", strWork)
                If dtList.Rows.Count > 0 Then
                    uscSakiInf2.Prp_Text = pro_srtPrmkey.eda.PadLeft(2, Space(1)) & ":" & dtList.Rows(0).Item("献立枝番名")
                End If
            End Using
            ' gen_grp_flg decides whether the number selector and the third destination label are
            ' shown at all.
            uscMotoGenNo.Visible = pro_srtPrmkey.sys_inf.gen_grp_flg
            uscSakiInf3.Visible = pro_srtPrmkey.sys_inf.gen_grp_flg

            ' With the selector shown, it sits 45 below the eda field and the From/To fields sit
            ' 45 below it; without it, From/To sit 60 below the eda field. The To field keeps its
            ' own X in both cases.
            If pro_srtPrmkey.sys_inf.gen_grp_flg Then
                uscMotoGenNo.Location = New Point(uscMotoGenEda.Location.X, uscMotoGenEda.Location.Y + 45)
                uscMotoGenNoFrom.Location = New Point(uscMotoGenEda.Location.X, uscMotoGenNo.Location.Y + 45)
                uscMotoGenNoTo.Location = New Point(uscMotoGenNoTo.Location.X, uscMotoGenNo.Location.Y + 45)

            Else
                uscMotoGenNoFrom.Location = New Point(uscMotoGenEda.Location.X, uscMotoGenEda.Location.Y + 60)
                uscMotoGenNoTo.Location = New Point(uscMotoGenNoTo.Location.X, uscMotoGenEda.Location.Y + 60)


            End If


        Catch ThEx As clsShard.ThrowException
            '経路追加してスロー
            ThEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                       System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' Adds this method to the exception's route and rethrows the same object, leaving the
            ' display to whoever called subOvrInitBefore.
            Throw

        Catch ex As Exception
            '例外をクラス外処理用クラスに移し変えスロー
            Throw New clsShard.ThrowException(ex.Message, ex, _
                           System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' 再処理ボタン押下時にメイン画面工程管理の再利用モードへ終了する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecute.Click

        Try

            Dim clsDB As New clsDbMain
            Dim eKind As clsEnum.e_data_kind
            Dim eMode As clsEnum.e_kon_kind
            Dim strCnd As String

            ' eMode describes the chosen source, not the form's mode: tab 0 means genan, and tab 1
            ' means yotei or jissi according to the radio.
            eMode = If(tabMoto.SelectedIndex = 0, clsEnum.e_kon_kind.genan, If(uscKonKind.Prp_rdoSelectedIdx = 1, clsEnum.e_kon_kind.yotei, clsEnum.e_kon_kind.jissi))

            Dim strKonDate As String
            Dim dtpSetTI As Date = uscSakiDate.Prp_FromDate
            ' The weekday check runs from the destination date to the last day of its month.
            Dim dtpSetToTI As Date = pro_clsDate.fncGetMonthLastDay(uscSakiDate.Prp_FromDate, _
                                                clsEnum.e_date_type.date_time, _
                                                "yyyyMMdd")
            ' Calendar for the destination month; fncGetWeekKind uses it to classify each day.
            Dim dtsTI As DataTable = pro_clsDate.fncGetCalenDt(uscSakiDate.Prp_FromDate.ToString("yyyyMM"), True, False)

            ' Runs only when the form itself is in yotei mode and walks forward one day at a time
            ' until a weekday is found. Example: if the destination is the month's last day and
            ' that day is not a weekday, the loop checks that one day, finds none and asks for
            ' another date.
            If _Prp_RecycleMode = clsEnum.e_kon_kind.yotei Then
                Dim blnKouSet As Boolean = False
                Do Until dtpSetTI > dtpSetToTI
                    strKonDate = dtpSetTI.ToString("yyyyMMdd")

                    If pro_clsDate.fncGetWeekKind(dtsTI, strKonDate) = clsEnum.e_week_kind.weekday Then
                        blnKouSet = True
                        Exit Do
                    Else
                        dtpSetTI = dtpSetTI.AddDays(1)
                    End If
                Loop

                If Not (blnKouSet) Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "再利用先の指定日以降は全て休日の為、再利用出来ません。" & Environment.NewLine & _
                                            "再度献立日を設定して下さい。", _
                                            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' Focus returns to the date text so the user can change it, and the form stays
                    ' open.
                    uscSakiDate.uscDateFrom.nudDText.Focus()
                    Exit Sub
                End If

            End If



            Dim blnExist As Boolean = False

            'キーデータ格納
            If tabMoto.SelectedIndex = 0 Then

                eKind = clsEnum.e_data_kind.k_gen1
                ' Tab 0 condition: the key's 献立原案番号, time_div and shokusyu_kbn, plus the month,
                ' eda and number range taken from the form.
                strCnd = "T_献立基本.献立原案番号  = {0} " & Environment.NewLine

                strCnd &= "AND T_献立基本.献立年月 ='{1}' " & Environment.NewLine
                strCnd &= "AND T_献立基本.時間区分 = {2} " & Environment.NewLine
                strCnd &= "AND T_献立基本.食種区分 = {3} " & Environment.NewLine
                strCnd &= "AND T_献立基本.献立枝番 = {4} " & Environment.NewLine
                ' The number bounds are inserted as the fields' text, so they appear in the
                ' condition unquoted, exactly as entered.
                strCnd &= "AND T_献立基本.献立番号 BETWEEN {5} AND {6}" & Environment.NewLine

                '料理数が１以上の献立のみ対象とする
                strCnd &= "AND T_献立基本.料理数 > 0" & Environment.NewLine
                strCnd = String.Format(strCnd, _
                                           pro_srtPrmkey.kon_gen_no, _
                                           uscMotoGenDate.Prp_FromDate.ToString("yyyyMM"), _
                                           pro_srtPrmkey.time_div, _
                                           pro_srtPrmkey.shokusyu_kbn, _
                                           uscMotoGenEda.Prp_SelectedValue, _
                                           uscMotoGenNoFrom.Prp_Text, _
                                           uscMotoGenNoTo.Prp_Text)
            Else
                ' The radio chooses both the data kind and the table name that fills {0}; the two
                ' must agree so that the condition refers to the table being queried.
                eKind = If(uscKonKind.Prp_rdoSelectedIdx = 1, clsEnum.e_data_kind.k_yot, clsEnum.e_data_kind.k_jis)

                strCnd = "{0}.施設番号 = {1} " & Environment.NewLine
                strCnd &= "AND {0}.時間区分 = {2} " & Environment.NewLine
                strCnd &= "AND {0}.食種区分 = {3} " & Environment.NewLine
                strCnd &= "AND {0}.献立枝番 = {4} " & Environment.NewLine
                ' The day bounds are quoted yyyyMMdd strings, so BETWEEN compares them as text;
                ' for this fixed-width format, text order matches date order.
                strCnd &= "AND {0}.献立日 BETWEEN '{5}' AND '{6}'" & Environment.NewLine

                '料理数が１以上の献立のみ対象とする
                strCnd &= "AND {0}.料理数 > 0" & Environment.NewLine
                strCnd = String.Format(strCnd, _
                                                       If(uscKonKind.Prp_rdoSelectedIdx = 1, "T_献立予定", "T_献立実績"), _
                                                       uscMotoYtiSisetu.Prp_SelectedValue, _
                                                       pro_srtPrmkey.time_div, _
                                                       pro_srtPrmkey.shokusyu_kbn, _
                                                       uscMotoYtiEda.Prp_SelectedValue, _
                                                       uscMotoYtiDate.Prp_FromDate.ToString("yyyyMMdd"), _
                                                       uscMotoYtiDate.Prp_ToDate.ToString("yyyyMMdd"))

            End If
            'キーレコードの存在確認
            Using dtKiwk As DataTable = clsDB.fncGetTblData(eKind, "", strCnd)
                ' One matching row is enough to allow the reuse.
                If dtKiwk.Rows.Count > 0 Then
                    blnExist = True
                End If
            End Using
            '存在しない場合は未作成メッセージ表示
            If Not blnExist Then

                clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, _
                                        "再利用元に献立が存在しません。", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' Returns with the form still open so the user can change the source.
                Exit Sub
            End If

            pro_srtPrmkey.subSetKey()
            If tabMoto.SelectedIndex = 0 Then
                ' The destination value is the yyyyMMdd date unless the form runs in genan mode,
                ' where it is the number's text; for tab 0 the last three arguments are the number
                ' range and the month.
                pro_srtPrmkey.subSetPrmKey((If(Prp_RecycleMode <> clsEnum.e_kon_kind.genan, _
                                               uscSakiDate.Prp_FromDate.ToString("yyyyMMdd"), uscSakiNo.Prp_Text)), _
                                               eMode, _
                                               uscMotoGenEda.Prp_SelectedValue, _
                                               uscMotoGenNoFrom.Prp_Text, _
                                               uscMotoGenNoTo.Prp_Text, _
                                               uscMotoGenDate.Prp_FromDate.ToString("yyyyMM"))
            Else
                ' For tab 1 the range is the two days and the last argument is the facility.
                pro_srtPrmkey.subSetPrmKey((If(Prp_RecycleMode <> clsEnum.e_kon_kind.genan, _
                                               uscSakiDate.Prp_FromDate.ToString("yyyyMMdd"), uscSakiNo.Prp_Text)), _
                                                                         eMode, _
                                                                         uscMotoYtiEda.Prp_SelectedValue, _
                                                                         uscMotoYtiDate.Prp_FromDate.ToString("yyyyMMdd"), _
                                                                         uscMotoYtiDate.Prp_ToDate.ToString("yyyyMMdd"), _
                                                                         uscMotoYtiSisetu.Prp_SelectedValue)

            End If

            ' Closing comes last, after the key is written; every earlier exit leaves the form
            ' open.
            subOvrFormClose()


        Catch ThEx As clsShard.ThrowException
            'エラー処理
            ThEx.subErrMsgDisp(ThEx.strClassName, ThEx.strMethodName, pro_strGmnNm, ThEx.Message, _
                               MessageBoxIcon.Error, ThEx.strBiko)
        Catch ex As Exception
            ' Failures here are shown in a message box, and the form stays open.
            Dim ThEx As New clsShard.ThrowException(ex.Message, ex, _
                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                       System.Reflection.MethodBase.GetCurrentMethod.Name)

            ThEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               System.Reflection.MethodBase.GetCurrentMethod.Name, _
                               pro_strGmnNm, _
                               ex.Message, _
                               MessageBoxIcon.Error, _
                               "なし")
        Finally
            'スプラッシュ表示ステータス終了
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try

    End Sub
#End Region


End Class
