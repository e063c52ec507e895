' A user control that edits one date through separate year, month and day numeric fields with spin
' buttons, plus weekday and Japanese-era labels and a list button. Typing in the fields or
' clicking a spinner builds a new date, clamps it to Prp_MinDate..Prp_MaxDate and stores it
' through Prp_Date. The Prp_Date setter writes the parts back into the fields and refreshes the
' labels. pri_blnLoadFlg starts True, and while it is True both ValueChanged handlers do nothing;
' the first Prp_Date assignment, subSetInit or subSetLoadFlg(False) clears it. The display
' properties all re-run subSetVisiblePos, which lays the labels and button out left to right from
' the last visible field.
Option Explicit On

Imports System.ComponentModel
Public Class uscBaseDateLarge

#Region "メンバー"

#Region "private"
    Private pri_type As Type

    Private pri_srtPrmkey As clsShard.srtPrmKey
    '共通クラス
    Private pri_clsCom As New clsCommon

    '日付クラス
    Private pri_clsDate As New clsDate

    ''' <summary>
    ''' Guards both ValueChanged handlers so that filling the fields from code does not feed back
    ''' into Prp_Date or raise evtYmdChanged.
    ''' </summary>
    Private pri_blnLoadFlg As Boolean = True

    ''' <summary>
    ''' Holiday rows loaded by subSetInit for the Min..Max range; while it is Nothing, subLableUpd
    ''' leaves the weekday colour unchanged.
    ''' </summary>
    Private pri_holiday As DataTable
    '残りボリュームのスタートX座標
    Private pri_start_xpos As Integer

#End Region

#End Region

#Region "デリゲート"

    ''' <summary>
    ''' Raised from the list button's Click, passing the button as sender.
    ''' </summary>
    Public Delegate Sub evtBtnClickEventHandler(ByVal sender As Object)
    Public Event evtBtnClick As evtBtnClickEventHandler
    ''' <summary>
    ''' Raised only after a user edit handled in the ValueChanged handlers, not when Prp_Date is set
    ''' from code or by the LostFocus path.
    ''' </summary>
    Public Delegate Sub evtYmdChangedEventHandler()
    Public Event evtYmdChanged As evtYmdChangedEventHandler

#End Region

#Region "定数"

    ''' <summary>
    ''' These constants serve both as designer DefaultValue attributes and as the values the
    ''' constructor assigns, so the two stay in step.
    ''' </summary>
    Private Const pri_conVisibleTo As Boolean = True
    Private Const pri_conVisibleWeek As Boolean = True
    Private Const pri_conVisibleListBtn As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_btm
    Private Const pri_conFmtYmd As clsEnum.e_ymd_kind = clsEnum.e_ymd_kind.yyyymmdd
    Private Const pri_conVisibleWareki As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_btm
    Private Const pri_conGenan As Boolean = False
    ''' <summary>
    ''' Parsed with CDate in the constructor, so the string is read in the current culture.
    ''' </summary>
    Private Const pri_conMaxDate As String = "2030/12/31"
    Private Const pri_conMinDate As String = "1995/1/1"

#End Region

#Region "プロパティー"

    '値
    Private _Prp_Date As Date = Date.Today

#Region " 値・プロパティをテストする"

    <Description("日を取得・設定します。（初期値・規定値なし）")> _
    Public Property Prp_Date() As Date

        Get
            Return Me._Prp_Date
        End Get
        Set(ByVal value As Date)

            Me._Prp_Date = value

            ' The eight-digit yyyyMMdd form gives fixed offsets, so for example "20301231" splits
            ' at 0, 4 and 6 into 2030, 12 and 31.
            Dim ymd As String = value.ToString("yyyyMMdd")

            ' Set True so that the three assignments below do not re-enter nudText_ValueChanged,
            ' which would set Prp_Date again and raise evtYmdChanged.
            pri_blnLoadFlg = True
            Me.nudYText.Value = Integer.Parse(ymd.Substring(0, 4))
            Me.nudMText.Value = Integer.Parse(ymd.Substring(4, 2))
            Me.nudDText.Value = Integer.Parse(ymd.Substring(6, 2))
            ' Cleared unconditionally, so assigning Prp_Date also undoes an earlier
            ' subSetLoadFlg(True).
            pri_blnLoadFlg = False
            Call subLableUpd()
            Me.Invalidate()

        End Set

    End Property

#End Region


    <Description("曜日表示／非表示を取得・設定します。")> _
    <DefaultValue(pri_conVisibleWeek)> _
    Public Property Prp_VisibleWeek() As Boolean
        Get
            Return _Prp_VisibleWeek
        End Get
        Set(ByVal value As Boolean)

            ' The weekday can only be shown in the full yyyymmdd format; in any other format the
            ' request is stored as False.
            Select Case _Prp_FmtYmd

                Case clsEnum.e_ymd_kind.yyyymmdd
                    _Prp_VisibleWeek = value

                Case Else
                    _Prp_VisibleWeek = False

            End Select

            Call subSetVisiblePos()
            Me.Invalidate()

        End Set
    End Property
    Dim _Prp_VisibleWeek As Boolean

    <DefaultValue(pri_conVisibleListBtn)> _
    <Description("一覧ボタン表示／非表示を取得・設定します。")> _
    Public Property Prp_VisibleListBtn() As clsEnum.e_visible_pos
        Get
            Return _Prp_VisibleListBtn
        End Get
        Set(ByVal value As clsEnum.e_visible_pos)
            _Prp_VisibleListBtn = value
            Call subSetVisiblePos()
            Me.Invalidate()
        End Set
    End Property
    Dim _Prp_VisibleListBtn As clsEnum.e_visible_pos

    <Description("日付フォーマットを取得・設定します。")> _
    <DefaultValue(pri_conFmtYmd)> _
    Public Property Prp_FmtYmd() As clsEnum.e_ymd_kind
        Get
            Return _Prp_FmtYmd
        End Get
        Set(ByVal value As clsEnum.e_ymd_kind)

            ' The y and yymm cases turn off the weekday, but the yyyymmdd case does not turn it
            ' back on, so Prp_VisibleWeek must be set again after switching back. Any other format
            ' value changes no visibility.
            Select Case value

                Case clsEnum.e_ymd_kind.y

                    Me.Prp_VisibleWeek = False
                    Me.nudM.Visible = False
                    Me.nudD.Visible = False
                    Me.nudMText.Visible = False
                    Me.nudDText.Visible = False
                    Me.lblM.Visible = False
                    Me.lblD.Visible = False

                Case clsEnum.e_ymd_kind.yymm
                    Me.Prp_VisibleWeek = False
                    Me.nudM.Visible = True
                    Me.nudD.Visible = False
                    Me.nudMText.Visible = True
                    Me.nudDText.Visible = False
                    Me.lblM.Visible = True
                    Me.lblD.Visible = False

                Case clsEnum.e_ymd_kind.yyyymmdd
                    Me.nudM.Visible = True
                    Me.nudD.Visible = True
                    Me.nudMText.Visible = True
                    Me.nudDText.Visible = True
                    Me.lblM.Visible = True
                    Me.lblD.Visible = True

            End Select

            ' Stored after the controls are toggled, so that subSetVisiblePos measures from the
            ' label of the new format.
            _Prp_FmtYmd = value
            Call subSetVisiblePos()
            Me.Invalidate()
        End Set
    End Property
    Dim _Prp_FmtYmd As clsEnum.e_ymd_kind

    <Description("和暦表示／非表示を取得・設定します。")> _
    <DefaultValue(pri_conVisibleWareki)> _
    Public Property Prp_VisibleWareki() As clsEnum.e_visible_pos
        Get
            Return _Prp_VisibleWareki
        End Get
        Set(ByVal value As clsEnum.e_visible_pos)
            _Prp_VisibleWareki = value
            Call subSetVisiblePos()
            Me.Invalidate()
        End Set
    End Property
    Dim _Prp_VisibleWareki As clsEnum.e_visible_pos

    <DefaultValue(pri_conGenan)> _
    <Description("原案モードを取得・設定します。")> _
    Public Property Prp_Genan() As Boolean
        Get
            Return _Prp_Genan
        End Get
        Set(ByVal value As Boolean)
            _Prp_Genan = value
            If value Then
                btnList.Text = "原案一覧▼"
            Else
                btnList.Text = "献立一覧▼"
            End If
            Me.Invalidate()
        End Set
    End Property
    Dim _Prp_Genan As Boolean


    <Description("日付最大値を設定")> _
    <DefaultValue(GetType(Date), pri_conMaxDate)> _
    Public Property Prp_MaxDate() As Date
        Get
            Return _Prp_MaxDate
        End Get
        Set(ByVal value As Date)
            ' Only stored. The current Prp_Date is not re-clamped; the new limit applies at the
            ' next ValueChanged, and subSetInit uses it as the holiday range.
            _Prp_MaxDate = value
            Me.Invalidate()
        End Set
    End Property
    Dim _Prp_MaxDate As Date

    <Description("日付最小値を設定")> _
    <DefaultValue(GetType(Date), pri_conMinDate)> _
    Public Property Prp_MinDate() As Date
        Get
            Return _Prp_MinDate
        End Get
        Set(ByVal value As Date)
            _Prp_MinDate = value
            Me.Invalidate()
        End Set
    End Property
    Dim _Prp_MinDate As Date


#End Region

#Region "コンストラクタ"

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Each setter already runs subSetVisiblePos. The weekday setting is applied before the
        ' format, so it is judged against whatever _Prp_FmtYmd holds at that moment.
        Me.Prp_VisibleWeek = pri_conVisibleWeek
        Me.Prp_VisibleListBtn = pri_conVisibleListBtn
        Me.Prp_FmtYmd = pri_conFmtYmd
        Me.Prp_VisibleWareki = pri_conVisibleWareki
        Me.Prp_Genan = pri_conGenan
        Me.Prp_MaxDate = CDate(pri_conMaxDate)
        Me.Prp_MinDate = CDate(pri_conMinDate)

        Call subLableUpd()

        Call subSetVisiblePos()
        Me.nudYText.Tag = Int32.Parse(CStr(Me.nudYText.Value))

    End Sub

#End Region

#Region "イベント"

    Private Sub btnKonItiran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnList.Click
        RaiseEvent evtBtnClick(sender)
    End Sub

#Region "nudUpDown,nud設定"

#Region " LostFocus  "

    Private Sub nudYText_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudYText.LostFocus

        ' An emptied field is refilled from its last Value before the date is rebuilt.
        If nudYText.Text.Length = 0 Then
            nudYText.Text = CStr(nudYText.Value)
        End If
        Call subLostFocusDateSet()

    End Sub
    Private Sub nudMText_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMText.LostFocus
        If nudMText.Text.Length = 0 Then
            nudMText.Text = CStr(nudMText.Value)
        End If
        Call subLostFocusDateSet()
    End Sub

    Private Sub nudDText_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDText.LostFocus
        Dim day As Integer
        ' Day is read from Value, not Text. A zero Value with non-empty text is replaced by day 1.
        day = Integer.Parse(CStr(nudDText.Value))
        If nudDText.Text.Length = 0 Then
            nudDText.Text = CStr(nudDText.Value)
        Else
            If day = 0 Then
                nudDText.Text = "1"
            End If
        End If

        Call subLostFocusDateSet()
    End Sub

#End Region

#Region "KeyDown"

    Private Sub nudYText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudYText.KeyDown
        Call subDateText_KeyDown(e, nudYText, 4)
    End Sub
    Private Sub nudMText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudMText.KeyDown
        Call subDateText_KeyDown(e, nudMText, 2)
    End Sub
    Private Sub nudDText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudDText.KeyDown
        Call subDateText_KeyDown(e, nudDText, 2)
    End Sub

    ''' <summary>
    ''' Blocks a digit when the field is already full once any selected characters are discounted.
    ''' With "2030" in the year field and nothing selected, 4 - 0 = 4 and the key is suppressed;
    ''' with two characters selected, 4 - 2 = 2 and it goes through. Editing and arrow keys pass,
    ''' and every other key is dropped unless Alt is held.
    ''' </summary>
    Private Sub subDateText_KeyDown(ByVal e As System.Windows.Forms.KeyEventArgs, ByVal ctl As NumericUpDown, ByVal prm_max_length As Integer)
        Dim text_length As Integer

        Dim sellen As Integer

        Select Case e.KeyCode
            Case Keys.D0, Keys.D1, Keys.D2, Keys.D3, _
                 Keys.D4, Keys.D5, Keys.D6, Keys.D7, Keys.D8, Keys.D9, _
                 Keys.NumPad0, Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, _
                 Keys.NumPad4, Keys.NumPad5, Keys.NumPad6, Keys.NumPad7, Keys.NumPad8, Keys.NumPad9

                text_length = ctl.Text.Length
                ' Item(1) is taken as the NumericUpDown's inner TextBox, whose selection length is
                ' what gets typed over.
                sellen = CType(ctl.Controls.Item(1), TextBox).SelectionLength
                If text_length - sellen = prm_max_length Then
                    e.SuppressKeyPress = True
                End If

            Case Keys.Back, Keys.Delete, Keys.Left, Keys.Right,
                 Keys.Enter
                Exit Sub

            Case Else
                If Not e.Alt Then
                    e.SuppressKeyPress = True
                End If

        End Select

    End Sub

#End Region

#Region "ValueChanged "
    Private Sub nudText_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                                    nudYText.ValueChanged, _
                                    nudMText.ValueChanged, _
                                    nudDText.ValueChanged
        If Not pri_blnLoadFlg Then

            Dim strYmd As String
            Dim datYmd As Date
            ' Builds a "y/m/d" string from the three fields. If that is not a valid date, for
            ' example day 31 in a 30-day month, it falls back to the 1st of the same month.
            strYmd = nudYText.Value.ToString & "/" & nudMText.Value.ToString & "/" & nudDText.Value.ToString
            If Not IsDate(strYmd) Then
                strYmd = nudYText.Value.ToString & "/" & nudMText.Value.ToString & "/01"
            End If
            datYmd = CDate(strYmd)
            ' Clamped to the Min..Max range before storing, and the Prp_Date setter then rewrites
            ' all three fields with the clamped value.
            If datYmd > Me.Prp_MaxDate Then
                Me.Prp_Date = Me.Prp_MaxDate
            ElseIf datYmd < Me.Prp_MinDate Then
                Me.Prp_Date = Me.Prp_MinDate
            Else
                Me.Prp_Date = datYmd
            End If
            RaiseEvent evtYmdChanged()

        End If

    End Sub

    ''' <summary>
    ''' Spinner handler. sender is late-bound, so Value and Tag are resolved at run time. Tag holds
    ''' the spinner's previous value; while it is still Nothing it compares as zero, so the first
    ''' move counts as upward.
    ''' </summary>
    Private Sub nudValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudD.ValueChanged, nudM.ValueChanged, nudY.ValueChanged

        If Not pri_blnLoadFlg Then
            Dim setvalue As Integer
            Dim base As Date
            Dim datYmd As Date
            setvalue = 1
            If Integer.Parse(CStr(sender.Value)) < sender.Tag Then
                setvalue = -1
            End If
            ' The step is always exactly one unit from the current date, whatever number the
            ' spinner itself shows. AddMonths and AddYears keep the result inside the target
            ' month, so one month up from a 31st can land on that month's last day.
            base = _Prp_Date
            If sender.Equals(nudY) Then
                datYmd = base.AddYears(setvalue)
            ElseIf sender.Equals(nudM) Then
                datYmd = base.AddMonths(setvalue)
            Else
                datYmd = base.AddDays(setvalue)
            End If

            ' Only the limit in the direction of travel is checked.
            If setvalue = 1 AndAlso datYmd > Me.Prp_MaxDate Then
                Me.Prp_Date = Me.Prp_MaxDate
            ElseIf setvalue = -1 AndAlso datYmd < Me.Prp_MinDate Then
                Me.Prp_Date = Me.Prp_MinDate
            Else
                Me.Prp_Date = datYmd
            End If

            pri_blnLoadFlg = False
            ' Records the spinner's new value so that the next change can tell up from down.
            sender.Tag = Int32.Parse(CStr(sender.Value))
            RaiseEvent evtYmdChanged()

        End If

    End Sub

#End Region

#End Region

#End Region

#Region "メソッド"

    ''' <summary>
    ''' Enables change handling, then loads holidays for the range held by the Min and Max
    ''' properties at the time of the call; later changes to those limits do not reload the table.
    ''' </summary>
    Public Sub subSetInit()
        pri_blnLoadFlg = False
        Dim clsDate As New clsDate
        pri_holiday = clsDate.fncGetHolidayDt(_Prp_MinDate.ToString("yyyyMMdd"), _Prp_MaxDate.ToString("yyyyMMdd"))
        Call subLableUpd()
    End Sub

    Public Sub subLableUpd()

        ' The era text is built from CStr of the date, which uses the current culture's format.
        lblWareki.Text = "(" & pri_clsDate.fncGetWareki(CStr(_Prp_Date), clsEnum.e_ymd_kind.g, True) & ")"
        lblWeek.Text = pri_clsDate.fncGetYoubiName(_Prp_Date, clsEnum.e_week_fmt.str2)

        ' The weekday colour is only recomputed when holidays are loaded and the format includes a
        ' day; otherwise the previous colour stays.
        If Not IsNothing(pri_holiday) Then
            Select Case _Prp_FmtYmd
                Case clsEnum.e_ymd_kind.yymmdd, clsEnum.e_ymd_kind.yyyymmdd, clsEnum.e_ymd_kind.gmd
                    Dim chk_string As String
                    Dim day As String = _Prp_Date.ToString("yyyyMMdd")

                    ' Selects holiday spans that contain the date, with start <= day and end >=
                    ' day, using the yyyyMMdd value unquoted in the filter.
                    chk_string = "休日開始年月日 <= {0} AND 休日終了年月日 >= {1}"

                    chk_string = String.Format(chk_string, day, day)

                    ' The copied table is only used for its row count. A holiday match turns the
                    ' weekday red and takes precedence over Saturday blue.
                    Dim clone_tbl As DataTable = pri_holiday.Clone

                    For Each row As DataRow In pri_holiday.Select(chk_string)
                        clone_tbl.ImportRow(row)
                    Next

                    If clone_tbl.Rows.Count > 0 Then
                        lblWeek.ForeColor = Color.Red
                    Else
                        Select Case _Prp_Date.DayOfWeek
                            Case DayOfWeek.Saturday
                                lblWeek.ForeColor = Color.Blue
                            Case DayOfWeek.Sunday
                                lblWeek.ForeColor = Color.Red
                            Case Else
                                lblWeek.ForeColor = Color.Black
                        End Select
                    End If

            End Select

        End If

    End Sub
    Private Sub subSetVisiblePos()

        ' Puts the layout cursor 5 pixels right of the last visible field label. For a format not
        ' listed here, the cursor keeps its previous value.
        Select Case _Prp_FmtYmd
            Case clsEnum.e_ymd_kind.yyyymmdd
                Me.pri_start_xpos = Me.lblD.Location.X + Me.lblD.Width + 5
            Case clsEnum.e_ymd_kind.yymm
                Me.pri_start_xpos = Me.lblM.Location.X + Me.lblM.Width + 5
            Case clsEnum.e_ymd_kind.y
                Me.pri_start_xpos = Me.lblY.Location.X + Me.lblY.Width + 5
        End Select

        Me.lblWeek.Location = New Point(Me.pri_start_xpos, Me.lblWeek.Location.Y)
        Me.lblWeek.Visible = Me._Prp_VisibleWeek
        ' Advances the cursor only when the weekday label is shown.
        Me.pri_start_xpos += If(Me._Prp_VisibleWeek, Me.lblWeek.Width, 0)

        Select Case Me.Prp_VisibleWareki

            Case clsEnum.e_visible_pos.visible_btm
                ' In the bottom position the era label goes under the year field and does not move
                ' the cursor.
                Me.lblWareki.Location = New Point(Me.nudYText.Location.X, Me.nudYText.Location.Y + Me.nudYText.Height + 5)
                Me.lblWareki.Visible = True

            Case clsEnum.e_visible_pos.visible_right
                Me.lblWareki.Location = New Point(Me.pri_start_xpos, Me.lblWeek.Location.Y)
                Me.lblWareki.Visible = True
                Me.pri_start_xpos += Me.lblWareki.Width + 5

            Case clsEnum.e_visible_pos.no_visible
                Me.lblWareki.Visible = False
        End Select

        '一覧ボタン
        Select Case Me.Prp_VisibleListBtn
            Case clsEnum.e_visible_pos.no_visible
                Me.btnList.Visible = False
            Case clsEnum.e_visible_pos.visible_right
                ' Assigning Prp_VisibleWareki re-enters this method through the setter. The inner
                ' pass matches no era case, so lblWareki is left where it was; it resets the
                ' shared cursor to just after the weekday, and the outer pass then places the
                ' button there.
                If Me.Prp_VisibleWeek AndAlso _
                        Me.Prp_VisibleWareki = clsEnum.e_visible_pos.visible_right Then
                    Me.Prp_VisibleWareki = clsEnum.e_visible_pos.none
                End If
                Me.btnList.Location = New Point(Me.pri_start_xpos, Me.nudD.Location.Y)

                Me.btnList.Visible = True

            Case clsEnum.e_visible_pos.visible_btm
                ' In the bottom position the button sits under the day field, 20 pixels to its
                ' left.
                Me.btnList.Location = New System.Drawing.Point(Me.nudDText.Location.X - 20, _
                                                        Me.nudDText.Location.Y + Me.nudDText.Size.Height)

                Me.btnList.Visible = True
        End Select

    End Sub
    ''' <summary>
    ''' True suppresses both ValueChanged handlers until the next Prp_Date assignment or subSetInit
    ''' clears it.
    ''' </summary>
    Public Sub subSetLoadFlg(ByVal prm_flg As Boolean)
        pri_blnLoadFlg = prm_flg
    End Sub

    ''' <summary>
    ''' 日付コントロールのフォーカスがロストした時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subLostFocusDateSet()
        Dim strLastDate As String
        Dim intLastDays, intOldDays As Integer

        ' Takes the month's last day from a yyyyMMdd string at offset 6, then lowers the day field
        ' to it when it is larger, for example 31 becomes 30 in a 30-day month. The resulting date
        ' is stored without the Min/Max clamp and without raising evtYmdChanged.
        strLastDate = CStr(Me.pri_clsDate.fncGetMonthLastDay(Me.nudYText.Value.ToString & "/" & Me.nudMText.Value.ToString, clsEnum.e_date_type.text, "yyyyMMdd"))

        intLastDays = Integer.Parse(strLastDate.Substring(6, 2))

        intOldDays = Integer.Parse(CStr(Me.nudDText.Value))

        If intOldDays > intLastDays Then
            Me.nudDText.Text = intLastDays.ToString
        End If

        Me.Prp_Date = CDate(Me.nudYText.Value.ToString & "/" & Me.nudMText.Value.ToString & "/" & Me.nudDText.Value.ToString)
    End Sub

    ''' <summary>
    ''' Switches the three text fields and their spinners together; the list button is not affected.
    ''' </summary>
    Public Sub subSetDateEnable(ByVal prm_enable As Boolean)
        Me.nudYText.Enabled = prm_enable
        Me.nudY.Enabled = prm_enable

        Me.nudMText.Enabled = prm_enable
        Me.nudM.Enabled = prm_enable

        Me.nudDText.Enabled = prm_enable
        Me.nudD.Enabled = prm_enable

    End Sub

#End Region

End Class
