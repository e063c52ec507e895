
''' <summary>
''' Wraps one child date input, uscDateFrom, as a larger date control: it forwards display settings
''' to the child and adds a cancellable date-change protocol and a list-form lookup. Each display
''' property stores its value, pushes it to the child and repaints. Once subSetInit clears the load
''' flag, any date change from the child or from Prp_FromDate is first rolled back and announced
''' through evtBeforeYmdChanged. It is re-applied and reported through evtYmdChanged only if no
''' handler cancels. The list button raises evtBtnClick, opens the form chosen by fncGetListName
''' with the shared key, and raises evtSelected when that key comes back selected.
''' </summary>
Public Class uscComDateLarge
    '表示用コントロール
    Public Event evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As srtPrmKey, ByRef prm_Cancel As Boolean)
    ''' <summary>
    ''' Raised after the list form closes, and only when the shared key reports a selection.
    ''' </summary>
    Public Event evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As srtPrmKey)
    ''' <summary>
    ''' Raised only after a change that no evtBeforeYmdChanged handler cancelled, once the new date
    ''' has been accepted and applied.
    ''' </summary>
    Public Event evtYmdChanged(ByVal fromTo As clsEnum.e_from_to)
    '2013/04/02 入力値変更前イベントを追加
    Public Event evtBeforeYmdChanged(ByRef prm_Cancel As Boolean)

    ''' <summary>
    ''' Holds the result of fncGetType for the key and list name, and is assigned in subSetInit.
    ''' </summary>
    Private pri_type As Type
    ''' <summary>
    ''' Key received in subSetInit. It is passed ByRef to evtBtnClick handlers and to the list form,
    ''' and its selected flag decides whether evtSelected is raised.
    ''' </summary>
    Private pri_srtPrmkey As srtPrmKey

    Private pri_clsCom As New clsCommon
    Private pri_clsDate As New clsDate

    Private pri_intPanelDefWidth As Integer
    Private pri_intPanel1MinWidth As Integer

    ''' <summary>
    ''' True from construction until subSetInit runs. While it is True, dtpDate_ValueChanged ignores
    ''' every change, so no events fire.
    ''' </summary>
    Private pri_blnLoadFlg As Boolean = True
    ''' <summary>
    ''' Last accepted date as "yyyy/MM/dd" text. Because the comparison uses this text, two values
    ''' on the same day with different times count as no change.
    ''' </summary>
    Private pri_beforeSelectedDate As String = ""
    Private pri_beforeSelectedDateTo As String = ""

    '定数定義

    '2014/12/19 変更 表示・非表示項目周り============================
    Private Const pri_conVisibleTo As Boolean = False                   '終了日入力フィールド
    Private Const pri_conVisibleWeek As Boolean = True                  '曜日表示
    Private Const pri_conVisibleListBtn As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_btm     '一覧ボタン

    Private Const pri_conFmtYmd As clsEnum.e_ymd_kind = clsEnum.e_ymd_kind.yyyymmdd
    '2014/12/19 変更 規定値設定するため
    Private Const pri_conVisibleWareki As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_btm
    Private Const pri_conGenan As Boolean = False

    ''' <summary>
    ''' These three texts are parsed with CDate in the constructor, which follows the current
    ''' culture.
    ''' </summary>
    Private Const pri_conDate As String = "2000/12/10"
    Private Const pri_conMaxDate As String = "2030/12/31"
    Private Const pri_conMinDate As String = "1995/1/1"
    Private Const pri_conListMode As clsEnum.e_list_mode = clsEnum.e_list_mode.none

    '2014/12/19===============================================================

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Must run first, because every property setter below writes to uscDateFrom, which exists
        ' only after this call.
        Call InitializeComponent()

        '規定値設定
        Me.Prp_VisibleWeek = pri_conVisibleWeek
        Me.Prp_FmtYmd = pri_conFmtYmd
        Me.Prp_VisibleWareki = pri_conVisibleWareki
        Me.Prp_Genan = pri_conGenan
        ' Runs while pri_blnLoadFlg is still True, so the change check is skipped and the
        ' constructor raises no events.
        Me.Prp_FromDate = CDate(pri_conDate)
        Me.Prp_VisibleListBtn = pri_conVisibleListBtn
        Me.Prp_MaxDate = CDate(pri_conMaxDate)
        Me.Prp_MinDate = CDate(pri_conMinDate)
        Me.Prp_ListMode = pri_conListMode
    End Sub
 
#Region "表示プロパティー定義"
    '開始日
    <System.ComponentModel.Description("開始日を取得・設定します。（初期値・規定値なし）")> _
    Public Property Prp_FromDate() As Date
        Set(ByVal Value As Date)
            uscDateFrom.Prp_Date = Value
            ' Read once before and once after the change check, because the check may roll the
            ' child back to the previous date when a handler cancels. The second read keeps the
            ' getter equal to what the child shows.
            Me._Prp_FromDate = uscDateFrom.Prp_Date
            ' Does nothing when the new date falls on the same day as the last accepted one.
            Call dtpDate_ValueChanged()
            Me._Prp_FromDate = uscDateFrom.Prp_Date
            Call Me.Invalidate()
        End Set
        Get
            Return Me._Prp_FromDate
        End Get
    End Property
    Private _Prp_FromDate As Date

    ' 曜日
    <System.ComponentModel.Description("曜日表示／非表示を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleWeek() As Boolean
        Set(ByVal Value As Boolean)
            uscDateFrom.Prp_VisibleWeek = Value
            Me._Prp_VisibleWeek = Value
            Call Me.Invalidate()
        End Set
        Get
            Return Me._Prp_VisibleWeek
        End Get
    End Property
    Private _Prp_VisibleWeek As Boolean

    '一覧ボタン
    <System.ComponentModel.Description("一覧ボタン表示／非表示を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(clsEnum.e_visible_pos.visible_btm)> _
    Public Property Prp_VisibleListBtn() As clsEnum.e_visible_pos
        Set(ByVal Value As clsEnum.e_visible_pos)
            uscDateFrom.Prp_VisibleListBtn = Value
            Me._Prp_VisibleListBtn = Value
            Call Me.Invalidate()
        End Set
        Get
            Return Me._Prp_VisibleListBtn
        End Get
        
    End Property
    Private _Prp_VisibleListBtn As clsEnum.e_visible_pos

    ' 年月日表示形式
    <System.ComponentModel.Description("日付フォーマットを取得・設定します。")> _
    <System.ComponentModel.DefaultValue(clsEnum.e_ymd_kind.yyyymmdd)> _
    Public Property Prp_FmtYmd() As clsEnum.e_ymd_kind
        Set(ByVal Value As clsEnum.e_ymd_kind)
            uscDateFrom.Prp_FmtYmd = Value
            Me._Prp_FmtYmd = Value
            Call Me.Invalidate()
        End Set
        Get
            Return Me._Prp_FmtYmd
        End Get
        
    End Property
    Private _Prp_FmtYmd As clsEnum.e_ymd_kind

    '和暦
    '2014/12/19 デフォルトを設定するために
    <System.ComponentModel.Description("和暦表示／非表示を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(clsEnum.e_visible_pos.visible_btm)> _
    Public Property Prp_VisibleWareki() As clsEnum.e_visible_pos
        Set(ByVal Value As clsEnum.e_visible_pos)
            Me.uscDateFrom.Prp_VisibleWareki = Value
            Me._Prp_VisibleWareki = Value
            Call Me.Invalidate()
        End Set
        Get
            Return Me._Prp_VisibleWareki
        End Get
    End Property
    Private _Prp_VisibleWareki As clsEnum.e_visible_pos

    ' 原案
    <System.ComponentModel.Description("原案モードを取得・設定します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property Prp_Genan() As Boolean
        Set(ByVal Value As Boolean)
            uscDateFrom.Prp_Genan = Value
            Me._Prp_Genan = Value
            Call Me.Invalidate()
        End Set
        Get
            Return Me._Prp_Genan
        End Get
    End Property
    Private _Prp_Genan As Boolean

    '2012/11/15 カスタマイズ 日付 最大＆最小
    <System.ComponentModel.Description("日付最大値を設定")> _
    <System.ComponentModel.DefaultValue(GetType(Date), "2030/12/31")> _
    Public Property Prp_MaxDate() As Date
        Set(ByVal Value As Date)
            ' Stored for the getter and forwarded to the child. This class itself does not compare
            ' the value with Prp_MinDate or the current date.
            Me._Prp_MaxDate = Value
            'ユーザーコントロールにも設定
            Me.uscDateFrom.Prp_MaxDate = Value

            ''再描画
            Call Me.Invalidate()
        End Set
        Get
            Return Me._Prp_MaxDate
        End Get
    End Property
    Private _Prp_MaxDate As Date

    <System.ComponentModel.Description("日付最小値を設定")> _
        <System.ComponentModel.DefaultValue(GetType(Date), "1995/1/1")> _
        Public Property Prp_MinDate() As Date
        Set(ByVal Value As Date)
            ' Mirrors Prp_MaxDate: the value is kept locally and the same value is given to
            ' uscDateFrom.
            Me._Prp_MinDate = Value
            'ユーザーコントロールにも設定
            Me.uscDateFrom.Prp_MinDate = Value

            ''再描画
            Call Me.Invalidate()
        End Set
        Get
            Return Me._Prp_MinDate
        End Get
    End Property
    Private _Prp_MinDate As Date
    '日付 最大＆最小 ここまで --------------------

    '2014/12/02 一覧追加
    <System.ComponentModel.Description("表示する一覧を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(clsEnum.e_list_mode.none)> _
    Public Property Prp_ListMode() As clsEnum.e_list_mode
        Set(ByVal Value As clsEnum.e_list_mode)
            ' Only stored, neither forwarded nor repainted. It takes effect the next time
            ' fncGetListName runs, from the list button or from subSetInit.
            Me._Prp_ListMode = Value
        End Set
        Get
            Return Me._Prp_ListMode
        End Get
    End Property
    Private _Prp_ListMode As clsEnum.e_list_mode
    '2014/12/02 一覧追加ここまで

#End Region

#Region "イベント"
    ''' <summary>
    ''' 一覧ボタンがクリックされた際に発生します
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub btnKonItiran_Click(ByVal sender As Object) Handles uscDateFrom.evtBtnClick
        ' Handlers of evtBtnClick can set this to True to keep the list form from opening. Because
        ' the key is passed ByRef, they may also replace it.
        Dim blnCancel As Boolean = False

        RaiseEvent evtBtnClick(clsEnum.e_from_to.date_from, Me.pri_srtPrmkey, blnCancel)
        
        If Not blnCancel Then
            Dim clsCom As New clsCommon
            ' The key is updated only after the handlers have run, just before it is handed to the
            ' list form.
            Call Me.pri_srtPrmkey.subSetPrmKey(New Object() {False})
            'フォーム表示
            '2014/12/02 追加
            Dim strList As String = Me.fncGetListName()
            ' The last argument is False for "frmBaseListSelKon" and True for "frmListSelGen" and
            ' "frmListSelKon", because it tests the "frmBase" prefix.
            Call clsCom.subShowNextForm(Me.ParentForm, Me.fncGetListName, Me.pri_srtPrmkey, True, True, True, Not strList.StartsWith("frmBase"))
            ' Read from the same key after the form returns.
            If Me.pri_srtPrmkey.selected = True Then
                ' Only the From input exists, so the result is date_from when the sender is its
                ' btnList and date_to otherwise.
                RaiseEvent evtSelected(IIf(sender.Equals(uscDateFrom.btnList), clsEnum.e_from_to.date_from, clsEnum.e_from_to.date_to), Me.pri_srtPrmkey)
            End If

        End If

    End Sub

    Private Sub dtpDate_ValueChanged() Handles uscDateFrom.evtYmdChanged
        Dim strSelectedDate As String
        Dim blnRet As Boolean
        Dim blnCancel As Boolean

        If Not Me.pri_blnLoadFlg Then
            ' Formats the date to day precision so it can be compared with pri_beforeSelectedDate
            ' as text.
            strSelectedDate = uscDateFrom.Prp_Date.ToString("yyyy/MM/dd")
            blnRet = Not (Me.pri_beforeSelectedDate = strSelectedDate)

            If blnRet Then

                blnCancel = False
                ' The child is set back to the last accepted date before handlers are asked, so a
                ' cancelling handler leaves the old date on screen. Assigning the text relies on
                ' VB's string-to-Date conversion.
                uscDateFrom.Prp_Date = Me.pri_beforeSelectedDate
                RaiseEvent evtBeforeYmdChanged(blnCancel)
                If blnCancel Then
                    'キャンセルの場合
                Else
                    Me.pri_beforeSelectedDate = strSelectedDate
                    ' Re-applies the new date once no handler has cancelled.
                    uscDateFrom.Prp_Date = strSelectedDate


                    'プロパティ設定
                    uscDateFrom.subLableUpd()
                    ' Setting Prp_FromDate re-enters this method. The accepted date was already
                    ' updated above, so that second comparison finds no change and nothing is
                    ' raised twice; that is why the update must come first.
                    Me.Prp_FromDate = uscDateFrom.Prp_Date
                    RaiseEvent evtYmdChanged(clsEnum.e_from_to.date_from)
                End If

            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey, Optional ByVal strInitDate As String = "")
        Dim dateNow As Date
        ' An empty argument means today with no time of day. Any other text is parsed by
        ' fncSetYmdSlash.
        If strInitDate = "" Then
            ' This takes today's date with no time of day, independent of the current culture.
            dateNow = System.DateTime.Today
        Else
            dateNow = pri_clsDate.fncSetYmdSlash(strInitDate, True)
        End If

        '変数に設定
        Me.pri_srtPrmkey = prmKey
        ' The list name depends on Prp_Genan and Prp_ListMode, so those should be set before this
        ' call.
        Me.pri_type = Me.pri_clsCom.fncGetType(prmKey,Me.fncGetListName)

        Me.pri_blnLoadFlg = False                   'フォームロードフラグ
        ' Must come before Prp_FromDate below. With the flag cleared and the accepted date equal
        ' to the new value, the change check sees no difference, so neither change event fires
        ' during initialization.
        Me.pri_beforeSelectedDate = dateNow.ToString("yyyy/MM/dd")        'カレンダーで選択する前の日付を保持
        Me.Prp_FromDate = dateNow

        'コントロールの初期化
        Call Me.uscDateFrom.subSetInit()
    End Sub
    ''' <summary>
    ''' 日付入力のEnabled切替
    ''' </summary>
    ''' <param name="prm_enable"></param>
    ''' <remarks></remarks>
    Public Sub subSetDateEnable(ByVal prm_enable As Boolean)
        Call Me.uscDateFrom.subSetDateEnable(prm_enable)

    End Sub
    ''' <summary>
    ''' Moves focus forward, drilling into the listed composite controls through their ActiveControl
    ''' and passing over buttons. Returns True when focus cannot move (the last control). Once focus
    ''' lands on a non-button control the loop ends, and Return Nothing yields False.
    ''' </summary>
    Public Function fncNextCtl() As Boolean
        Dim ctl As System.Windows.Forms.Control
        Dim ctlActive As System.Windows.Forms.Control
        Dim blnReturn As Boolean = True
        ' Declared as Object so ActiveControl resolves late-bound on any of the composite types.
        ' It remembers the innermost container reached.
        Dim cast As Object = Nothing
        ctl = Me.ActiveControl
        ctlActive = Me.ActiveControl
        Do While blnReturn
            If (TypeOf ctl Is uscComUnit) OrElse (TypeOf ctl Is uscComDate) OrElse
                (TypeOf ctl Is uscShnCode) OrElse (TypeOf ctl Is uscBaseDateLarge) _
                OrElse (TypeOf ctl Is slcSplitContainer) Then
                cast = ctl
                ctl = cast.ActiveControl
                ctlActive = ctl
            Else
                '次のコントロールに移る
                Call Me.SelectNextControl(ctl, True, True, True, False)
                ' Reads the new focus from the container last descended into, falling back to this
                ' control's own ActiveControl.
                If cast IsNot Nothing Then ctl = cast.ActiveControl Else ctl = Nothing
                If IsNothing(ctl) Then
                    ctl = Me.ActiveControl
                End If

                If (TypeOf ctl Is uscComUnit) OrElse (TypeOf ctl Is uscComDate) OrElse
                    (TypeOf ctl Is uscShnCode) OrElse (TypeOf ctl Is uscBaseDateLarge) OrElse
                     (TypeOf ctl Is slcSplitContainer) Then
                    cast = ctl
                    ctl = cast.ActiveControl
                End If
                ' An unchanged name means SelectNextControl could not move focus any further.
                If ctlActive.Name = ctl.Name Then
                    'フォーカスが移らなかった場合(最終コントロール)
                    Return True
                Else
                    ' For a button, ctlActive advances and the loop tabs on from it.
                    If Not (TypeOf ctl Is Button OrElse TypeOf ctl Is btnButton) Then
                        blnReturn = False
                    End If

                    ctlActive = ctl
                End If
            End If
        Loop


        ' Nothing converts to False in a Boolean function.
        Return Nothing


    End Function
    ''' <summary>
    ''' 呼び出す一覧を選択する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Prp_ListModeプロパティと、原案モードから選択するnameを決定する</remarks>
    Private Function fncGetListName() As String
        Dim strName As String = ""
        ' Prp_Genan takes precedence over Prp_ListMode. For example, Genan True with list mode
        ' base still gives "frmListSelGen".
        If Me.Prp_Genan Then
            strName = "frmListSelGen"
        Else
            Select Case Me.Prp_ListMode
                Case clsEnum.e_list_mode.base
                    strName = "frmBaseListSelKon"
                Case Else
                    strName = "frmListSelKon"
            End Select
        End If

        Return strName
    End Function
 
End Class
