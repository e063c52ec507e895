' Combines two child date controls, uscDateFrom and uscDateTo, into one start/end date picker. It
' keeps the end date consistent with the start date and a chosen range: a year starting April 1, a
' month, a week or a day count. Display settings written to this control are copied to the start
' control, and to the end control while the end part is shown. Child date changes are ignored
' until subSetInit clears the load flag. After that, each change is rolled back, offered to
' evtBeforeYmdChanged for cancelling, reapplied, and then the end date is moved by
' subChangeToValue or clipped by subCheckToValue. The list button opens a selection form named by
' fncGetListName and applies the same end-date adjustment after a pick.
Imports System.Math
Imports System.ComponentModel

Public Class uscComDateFromTo : Inherits uscBaseOrg

#Region "フィールド"

    ''' <summary>
    ''' Filled by subSetInit through clsCommon.fncGetType from the parameter key and the current
    ''' list form name.
    ''' </summary>
    Private pri_type As Type                        '種別
    ''' <summary>
    ''' Key shared with the list form: stored by subSetInit or subSetPrmKey, offered ByRef to
    ''' evtBtnClick handlers, and its selected flag is read after the form returns.
    ''' </summary>
    Private pri_srtPrmkey As clsShard.srtPrmKey     '前画面パラメーター
    Private pri_clsCom As New clsCommon             '前画面格納データ取得用
    Protected pro_clsDate As New clsDate            '日付クラス
    ''' <summary>
    ''' Set by subGetReSize from the font size, together with the minimum width below.
    ''' </summary>
    Private pri_intPanelDefWidth As Integer         'パネル１幅
    Private pri_intPanel1MinWidth As Integer         'パネル１最小値
    ''' <summary>
    ''' True from construction until subSetInit; while True both value-change handlers ignore child
    ''' events, so the dates set in the constructor raise nothing.
    ''' </summary>
    Private pri_blnLoadFlg As Boolean = True        '起動中フラグ
    ''' <summary>
    ''' Last accepted start date as yyyy/MM/dd text; the change handler compares the child's date
    ''' with it to tell a real change from a repeat, and puts it back in the child before asking
    ''' evtBeforeYmdChanged.
    ''' </summary>
    Private pri_beforeSelectedDate As String = ""   '変更前日付
    ''' <summary>
    ''' Same role as pri_beforeSelectedDate, for the end date.
    ''' </summary>
    Private pri_beforeSelectedDateTo As String = "" '変更前日付（終了日）


    ''' <summary>
    ''' Cleared while subCheckToValue runs and set again at its end, so the end-date handler and the
    ''' list-button path do not call it again while it is already moving the end date.
    ''' </summary>
    Private pri_blnToCheck As Boolean               '終了日チェック中
#End Region

#Region "コントロールイベント"

    ''' <summary>
    ''' Raised before the list form opens; the key is passed ByRef so a handler can change what the
    ''' form receives.
    ''' </summary>
    Public Event evtBtnClick(ByVal fromTo As e_from_to, ByRef prmkey As clsShard.srtPrmKey)

    ''' <summary>
    ''' Raised after the list form returns with the key's selected flag set, before the end date is
    ''' adjusted.
    ''' </summary>
    Public Event evtSelected(ByVal fromTo As e_from_to, ByVal prmkey As clsShard.srtPrmKey)

    ''' <summary>
    ''' Raised only after a start or end change has passed evtBeforeYmdChanged and the end date has
    ''' been adjusted.
    ''' </summary>
    Public Event evtYmdChanged(ByVal fromTo As e_from_to)

    ''' <summary>
    ''' Raised while the child shows the previous date again; a handler sets prm_Cancel to True to
    ''' keep that previous date.
    ''' </summary>
    Public Event evtBeforeYmdChanged(ByRef prm_Cancel As Boolean)

#End Region

#Region "固定値"
    '自身で持つ規定値
    Private Const pri_conVisibleTo As Boolean = True                                    '終了日表示
    Private Const pri_conVisibleWeek As Boolean = True                                  '曜日表示
    Private Const pri_conVisibleListBtn As Boolean = True                               '一覧ボタン表示
    Private Const pri_conFmtYmd As e_ymd_kind = e_ymd_kind.yyyymmdd                     '年月日書式
    Private Const pri_conVisibleWareki As e_visible_pos = e_visible_pos.visible_btm    '和暦表示
    Private Const pri_conGenan As Boolean = False                                       '原案表示

    ''' <summary>
    ''' The constructor gives this date to both start and end; subSetInit overwrites them.
    ''' </summary>
    Private Const pri_conDate As String = "2000/12/10"                                  '開始日  
    Private Const pri_conDateRange As e_date_range = e_date_range.none                  '日付範囲
    Private Const pri_conInitDate As e_init_date = e_init_date.this_m                   '初期化日付
    Private Const pri_conListMode As e_list_mode = e_list_mode.none                     '日付選択の際に表示する一覧
    ''' <summary>
    ''' Zero makes fncGetToDate leave the end equal to the start for the days range.
    ''' </summary>
    Private Const pri_conRangeDays As Integer = 0                                       '日付範囲が日数指定のときの日数。
    Private Const pri_conChangeToByFrom As Boolean = True                               '開始日の移動に伴い、終了日を移動する

#End Region

#Region "プロパティ関数"


#Region "コントロールプロパティ"

    Private _Prp_FromDate As Date
    Private _Prp_VisibleWeek As Boolean
    Private _Prp_VisibleListBtn As Boolean
    Private _Prp_FmtYmd As e_ymd_kind
    Private _Prp_VisibleWareki As e_visible_pos
    Private _Prp_Genan As Boolean
    Private _Prp_FontSize As clsEnum.e_font_size
    Private _Prp_ToDate As Date
    Private _Prp_VisibleTo As Boolean

    '-----------------------------------------------------
    '　コントロールプロパティ　[開始日]
    '-----------------------------------------------------
    <System.ComponentModel.Description("開始日を取得・設定します。（初期値・規定値なし）")>
    Public Property Prp_FromDate() As Date
        Get
            Return _Prp_FromDate
        End Get
        Set(ByVal prm_value As Date)
            ' The child is written first and then read back, so the stored value and
            ' pri_beforeSelectedDate hold what the child keeps, and the change handler treats this
            ' date as already current.
            uscDateFrom.Prp_Date = prm_value
            pri_beforeSelectedDate = uscDateFrom.Prp_Date.ToString("yyyy/MM/dd")
            _Prp_FromDate = uscDateFrom.Prp_Date

            Me.Invalidate()
        End Set
    End Property

    '-----------------------------------------------------
    '　コントロールプロパティ　[曜日表示／非表示]
    '-----------------------------------------------------
    <System.ComponentModel.Description("曜日表示／非表示を取得・設定します。")>
    <System.ComponentModel.DefaultValue(pri_conVisibleWeek)>
    Public Property Prp_VisibleWeek() As Boolean
        Get
            Return _Prp_VisibleWeek
        End Get
        Set(ByVal prm_value As Boolean)
            uscDateFrom.Prp_VisibleWeek() = prm_value
            ' Settings made while the end part is hidden reach only the start control; the end
            ' control keeps its earlier value until the setting is written again.
            If Me.Prp_VisibleTo() Then
                uscDateTo.Prp_VisibleWeek() = prm_value
            End If
            _Prp_VisibleWeek = prm_value
            Me.Invalidate()
        End Set
    End Property

    '-----------------------------------------------------
    '　コントロールプロパティ　[一覧ボタン表示／非表示]
    '-----------------------------------------------------
    <System.ComponentModel.Description("一覧ボタン表示／非表示を取得・設定します。")>
        <System.ComponentModel.DefaultValue(pri_conVisibleListBtn)>
    Public Property Prp_VisibleListBtn() As Boolean
        Get
            Return _Prp_VisibleListBtn
        End Get
        Set(ByVal prm_value As Boolean)
            uscDateFrom.Prp_VisibleListBtn() = prm_value
            If Me.Prp_VisibleTo() Then
                uscDateTo.Prp_VisibleListBtn() = prm_value
            End If
            _Prp_VisibleListBtn = prm_value
            Me.Invalidate()
        End Set
    End Property

    '-----------------------------------------------------
    '　コントロールプロパティ　[日付フォーマット]
    '-----------------------------------------------------
    <System.ComponentModel.Description("日付フォーマットを取得・設定します。")>
        <System.ComponentModel.DefaultValue(1)>
    Public Property Prp_FmtYmd() As e_ymd_kind
        Get
            Return _Prp_FmtYmd
        End Get
        Set(ByVal prm_value As e_ymd_kind)
            uscDateFrom.Prp_FmtYmd() = prm_value
            If Me.Prp_VisibleTo() Then
                uscDateTo.Prp_FmtYmd() = prm_value
            End If
            _Prp_FmtYmd = prm_value
            Me.Invalidate()
        End Set
    End Property

    '-----------------------------------------------------
    '　コントロールプロパティ　[和暦表示／非表示]
    '-----------------------------------------------------
    <System.ComponentModel.Description("和暦表示／非表示を取得・設定します。")>
        <System.ComponentModel.DefaultValue(1)>
    Public Property Prp_VisibleWareki() As e_visible_pos
        Get
            Return _Prp_VisibleWareki
        End Get
        Set(ByVal prm_value As e_visible_pos)
            uscDateFrom.Prp_VisibleWareki() = prm_value
            If Me.Prp_VisibleTo() Then
                uscDateTo.Prp_VisibleWareki() = prm_value
            End If
            _Prp_VisibleWareki = prm_value
            Me.Invalidate()
        End Set
    End Property

    '-----------------------------------------------------
    '　コントロールプロパティ　[原案モード]
    '-----------------------------------------------------
    <System.ComponentModel.Description("原案モードを取得・設定します。")>
        <System.ComponentModel.DefaultValue(pri_conGenan)>
    Public Property Prp_Genan() As Boolean
        Get
            Return _Prp_Genan
        End Get
        Set(ByVal prm_value As Boolean)
            uscDateFrom.Prp_Genan() = prm_value
            If Me.Prp_VisibleTo() Then
                uscDateTo.Prp_Genan() = prm_value
            End If
            _Prp_Genan = prm_value
            Me.Invalidate()
        End Set
    End Property
    '-----------------------------------------------------
    '　コントロールプロパティ　[フォントサイズ]
    '-----------------------------------------------------
    <System.ComponentModel.Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。")>
        <System.ComponentModel.DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")>
    Public Overloads Property Prp_FontSize() As clsEnum.e_font_size
        Get
            Return _Prp_FontSize
        End Get
        Set(ByVal value As clsEnum.e_font_size)
            ' Applies the size to this control, both children and the base class property, which
            ' this one hides through Overloads.
            subSetFontSize(value)
            uscDateFrom.Prp_FontSize = value
            uscDateTo.Prp_FontSize = value
            MyBase.Prp_FontSize = value
            _Prp_FontSize = value
            Me.Invalidate()
        End Set
    End Property

    '-----------------------------------------------------
    '　コントロールプロパティ　[終了日]
    '-----------------------------------------------------
    <System.ComponentModel.Description("終了日を取得・設定します。（初期値・規定値なし）")>
    Public Property Prp_ToDate() As Date
        Get
            Return _Prp_ToDate
        End Get
        Set(ByVal prm_value As Date)
            ' The end child is written and read back in the same way as the start date, so
            ' pri_beforeSelectedDateTo matches what the child holds.
            uscDateTo.Prp_Date = prm_value
            pri_beforeSelectedDateTo = uscDateTo.Prp_Date.ToString("yyyy/MM/dd")
            _Prp_ToDate = uscDateTo.Prp_Date

            Me.Invalidate()
        End Set
    End Property

    '-----------------------------------------------------
    '　コントロールプロパティ　[終了日表示／非表示]
    '-----------------------------------------------------
    <System.ComponentModel.Description("終了日表示／非表示を取得・設定します。")>
        <System.ComponentModel.DefaultValue(pri_conVisibleTo)>
    Public Property Prp_VisibleTo() As Boolean
        Get
            Return _Prp_VisibleTo
        End Get
        Set(ByVal prm_value As Boolean)
            ' Only shows or hides the end part; the other setters test this flag, and
            ' subChangeToValue and subCheckToValue exit at once when it is False.
            Me.slcSplitTo.Visible = prm_value
            _Prp_VisibleTo = prm_value

            Me.Invalidate()
        End Set
    End Property

    '-----------------------------------------------------
    '　コントロールプロパティ　[日付範囲]
    '-----------------------------------------------------
    <System.ComponentModel.Description("日付範囲を取得・設定します。")>
        <System.ComponentModel.DefaultValue(0)>
    Public Property Prp_DateRange() As e_date_range

    '-----------------------------------------------------
    '　コントロールプロパティ　[初期日付]
    '-----------------------------------------------------
    <System.ComponentModel.Description("初期日付を取得・設定します。")>
        <System.ComponentModel.DefaultValue(0)>
    Public Property Prp_InitDate() As e_init_date

    '-----------------------------------------------------
    '　コントロールプロパティ　[表示する一覧]
    '-----------------------------------------------------
    <System.ComponentModel.Description("表示する一覧を取得・設定します。")>
        <System.ComponentModel.DefaultValue(0)>
    Public Property Prp_ListMode() As e_list_mode

    '-----------------------------------------------------
    '　コントロールプロパティ　[日数]
    '-----------------------------------------------------
    <System.ComponentModel.Description("日付範囲が日数(days)の時の日数を取得・設定します。")>
        <System.ComponentModel.DefaultValue(pri_conRangeDays)>
    Public Property Prp_RangeDays() As Integer

    '-----------------------------------------------------
    '　コントロールプロパティ　[範囲を超えない開始日の変更時、終了日の変更有無]
    '-----------------------------------------------------
    <System.ComponentModel.Description("範囲を超えない開始日の変更時、終了日の変更有無を取得・設定します。")>
        <System.ComponentModel.DefaultValue(pri_conChangeToByFrom)>
    Public Property Prp_ChangeToByFrom() As Boolean

#End Region

#End Region

#Region "初期処理"
    '-----------------------------------------------------
    '　コントロール作成　[コンストラクタ]
    '-----------------------------------------------------
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Call InitializeComponent()

        '初期設定値（Designer上の設定／実行時の設定はここに書く）
        Prp_VisibleTo = pri_conVisibleTo
        ' Prp_VisibleTo is set before these because each setter forwards to uscDateTo only when it
        ' is True.
        Prp_VisibleWeek = pri_conVisibleWeek
        Prp_VisibleListBtn = pri_conVisibleListBtn
        Prp_FmtYmd = pri_conFmtYmd
        Prp_VisibleWareki = pri_conVisibleWareki
        Prp_Genan = pri_conGenan

        ' Start and end are set while pri_blnLoadFlg is still True, so the change handlers ignore
        ' these writes.
        Prp_FromDate = CDate(pri_conDate)
        Prp_DateRange = pri_conDateRange
        Prp_InitDate = pri_conInitDate
        Prp_ListMode = pri_conListMode
        Prp_RangeDays = pri_conRangeDays
        Prp_ChangeToByFrom = pri_conChangeToByFrom

        Prp_ToDate = CDate(pri_conDate)

        ' The font size goes through the full setter so both children and the base receive it; the
        ' row heights for the two sizes are then put in the base fields.
        Prp_FontSize = clsEnum.e_font_size.fontsize_12
        Me.pro_intRowHeight12 = 60
        Me.pro_intRowHeight14 = 65

        ' Turns on the end-date clipping at the two call sites that test this flag.
        pri_blnToCheck = True
    End Sub

#End Region

#Region "自身のイベント"
    '---------------------------------------------------------------------------
    '   機能：一覧ボタンクリック
    '   引数：なし
    ' 戻り値：なし
    '---------------------------------------------------------------------------
    Private Sub btnKonItiran_Click(ByVal sender As Object) Handles uscDateTo.evtBtnClick, uscDateFrom.evtBtnClick
        ' The sender is compared with uscDateFrom.btnList to tell which child's button was
        ' pressed; any other sender counts as the end date.
        Dim tmpClsCom As clsCommon
        Dim tmpStrListName As String
        Dim blnIsForm As Boolean
        'プログラム処理開始
        'イベント発生
        RaiseEvent evtBtnClick(If(sender.Equals(uscDateFrom.btnList), clsEnum.e_from_to.date_from, clsEnum.e_from_to.date_to), pri_srtPrmkey)

        ' The key's selected mode follows its first array element: False when that element is
        ' False or the array is Nothing, otherwise True.
        tmpClsCom = New clsCommon
        '選択済みモードを設定
        If Not pri_srtPrmkey.prm_ary_key Is Nothing Then
            If pri_srtPrmkey.prm_ary_key(0) = False Then
                pri_srtPrmkey.subSetPrmKey(False)
            Else
                pri_srtPrmkey.subSetPrmKey(True)
            End If
        Else
            pri_srtPrmkey.subSetPrmKey(False)
        End If

        '表示する一覧によって、一覧検索
        tmpStrListName = Me.fncGetListName()

        'ベースフォーム使用判定
        blnIsForm = Not tmpStrListName.StartsWith("frmBase")

        ' blnIsForm is False only for frmBaseListSelKon, the one name from fncGetListName that
        ' starts with frmBase (base list mode outside Genan); the key's selected flag is read
        ' after this call returns.
        Call tmpClsCom.subShowNextForm(Me.ParentForm, Me.fncGetListName(), pri_srtPrmkey, True, True, True, blnIsForm)

        ' After a pick, a start-side selection moves the end date through subChangeToValue, and an
        ' end-side selection clips it through subCheckToValue unless that check is already
        ' running; the start label is refreshed in both cases.
        If pri_srtPrmkey.selected Then
            RaiseEvent evtSelected(If(sender.Equals(uscDateFrom.btnList), clsEnum.e_from_to.date_from, clsEnum.e_from_to.date_to), pri_srtPrmkey)
            If sender.Equals(uscDateFrom.btnList) Then
                Call Me.subChangeToValue()
            Else
                If pri_blnToCheck Then
                    Call Me.subCheckToValue()
                End If
            End If
            uscDateFrom.subLableUpd()
        End If

    End Sub

    '-----------------------------------------------------
    '　コントロールイベント『ValueChanged』（開始日）
    '-----------------------------------------------------
    Private Sub dtpDate_ValueChanged() Handles uscDateFrom.evtYmdChanged

        ' Runs for each evtYmdChanged from the start child.
        Dim strSel As String
        Dim dtm As Date
        Dim blnCancel As Boolean

        If Not pri_blnLoadFlg Then
            dtm = uscDateFrom.Prp_Date
            strSel = dtm.ToString("yyyy/MM/dd")

            ' Comparing yyyy/MM/dd text ignores the time of day; a repeat of the stored date,
            ' including one raised by putting the old date back below, ends here with no effect.
            If pri_beforeSelectedDate <> strSel Then

                'キャンセルフラグの初期化
                blnCancel = False

                '日付を強制的に戻す
                uscDateFrom.Prp_Date = CDate(pri_beforeSelectedDate)

                '事前イベント発火
                RaiseEvent evtBeforeYmdChanged(blnCancel)

                'キャンセルフラグを見て処理をするかを変える
                If Not blnCancel Then
                    '日付セット
                    uscDateFrom.Prp_Date = CDate(strSel)

                    'ラベルを即更新する
                    uscDateFrom.subLableUpd()
                    'プロパティ代入
                    Prp_FromDate = uscDateFrom.Prp_Date()
                    ' Prp_FromDate has already updated the stored start, so the end is adjusted
                    ' against the new value; for example, with a month range and
                    ' Prp_ChangeToByFrom True, a start moved to 2024/05/10 gives an end of
                    ' 2024/06/09.
                    Call subChangeToValue()

                    'イベント発火
                    RaiseEvent evtYmdChanged(clsEnum.e_from_to.date_from)
                End If

            End If

        End If

    End Sub

    '-----------------------------------------------------
    '　コントロールイベント『ValueChanged』（終了日）
    '-----------------------------------------------------
    Private Sub dtpDateTo_ValueChanged() Handles uscDateTo.evtYmdChanged

        ' Runs the same revert, ask, reapply sequence as the start handler, for the end child.
        Dim strSel As String
        Dim dtm As Date
        Dim blnCancel As Boolean

        If Not pri_blnLoadFlg Then
            dtm = uscDateTo.Prp_Date
            strSel = dtm.ToString("yyyy/MM/dd")

            If pri_beforeSelectedDateTo <> strSel Then

                'キャンセルフラグの初期化
                blnCancel = False

                '日付を強制的に戻す
                uscDateTo.Prp_Date = CDate(pri_beforeSelectedDateTo)

                '事前イベント発火
                RaiseEvent evtBeforeYmdChanged(blnCancel)

                'キャンセルフラグを見て処理をするかを変える
                If Not blnCancel Then
                    '日付セット
                    uscDateTo.Prp_Date = CDate(strSel)

                    'ラベルを即更新する
                    uscDateTo.subLableUpd()
                    'プロパティ代入
                    Prp_ToDate = uscDateTo.Prp_Date()
                    ' The new end is clipped by subCheckToValue: an end earlier than the start
                    ' becomes the start, and with a range, an end past the range end is pulled
                    ' back to it; the flag test skips this while subCheckToValue is already
                    ' running.
                    If pri_blnToCheck Then
                        Call subCheckToValue()
                    End If

                    'イベント発火
                    RaiseEvent evtYmdChanged(clsEnum.e_from_to.date_to)
                End If

            End If

        End If

    End Sub
#End Region


#Region "自身の関数"
    '特に無し
#End Region

#Region "公開関数"

#Region "初期化"
    '---------------------------------------------------------------------------
    '   機能：初期化処理（初期表示 Or 初期モード）
    '   引数：srtPrmKey           : 引数パラメータ
    '       ：strInitDate         : 初期表示日付
    ' 戻り値：なし
    '---------------------------------------------------------------------------
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey, Optional ByVal strInitDate As String = "")
        ' Builds the start date from today, Prp_InitDate and Prp_DateRange unless strInitDate is
        ' given, then clears the load flag and sets the start and, if shown, the end.
        Dim dtmInitDate As Date

        'プロパティを元に初期レコードの表示
        '---------------------------------------------
        dtmInitDate = System.DateTime.Today

        ' Values other than these three keep today.
        Select Case Prp_InitDate
            Case e_init_date.last_m
                dtmInitDate = dtmInitDate.AddMonths(-1)
            Case e_init_date.last_year
                dtmInitDate = dtmInitDate.AddYears(-1)
            Case e_init_date.next_m
                dtmInitDate = dtmInitDate.AddMonths(1)
        End Select

        '日付範囲 が年度の場合
        If Prp_DateRange = e_date_range.year Then
            ' For the year range, January to March belong to the April-based year before, so the
            ' year is taken back one: 2024/02/15 becomes 2023/02/15.
            Select Case dtmInitDate.ToString("MM")
                Case "01", "02", "03"
                    dtmInitDate = dtmInitDate.AddYears(-1)
            End Select
        End If

        Dim dtmFromDate As Date
        ' The culture's short date text holds no time of day, so CDate reads it back in any
        ' culture.
        dtmFromDate = CDate(If(strInitDate = "", dtmInitDate.ToShortDateString, pro_clsDate.fncSetYmdSlash(strInitDate, True)))

        '2013.1.11 原本修正）日付設定
        If Prp_VisibleTo And strInitDate = "" And Not Prp_InitDate = e_init_date.today Then
            ' Snaps to the first day of the period: with the year range 2023/02/15 becomes
            ' 2023/04/01, otherwise it becomes 2023/02/01; a given strInitDate or the today
            ' setting keeps the exact day.
            Dim strFromYmd As String
            strFromYmd = ""
            If Prp_DateRange = e_date_range.year Then
                strFromYmd = dtmFromDate.ToString("yyyy") & "0401"
            Else
                strFromYmd = dtmFromDate.ToString("yyyyMM") & "01"
            End If
            dtmFromDate = System.DateTime.ParseExact(strFromYmd, "yyyyMMdd", Nothing)
        End If

        pri_srtPrmkey = prmKey
        ' The type is looked up from the key and the current list form name, so Prp_Genan and
        ' Prp_ListMode should be set before this call.
        pri_type = pri_clsCom.fncGetType(prmKey, Me.fncGetListName())

        'カレンダーのロードフラグを倒してから、初期日付を設定

        pri_blnLoadFlg = False

        '開始日単体の設定
        Prp_FromDate = dtmFromDate
        uscDateFrom.subSetInit()

        '終了日がある場合
        If Prp_VisibleTo Then
            Dim tmpFrom As Date
            Dim tmpDate As Date
            Dim tmpTo As Date

            tmpFrom = dtmFromDate
            ' With no range the end defaults to the last day of the start month, for example start
            ' 2024/02/01 gives 2024/02/29; with a range, fncGetToDate replaces it, for example the
            ' year range from 2023/04/01 gives 2024/03/31.
            tmpDate = New Date(tmpFrom.Year, tmpFrom.Month, DateTime.DaysInMonth(tmpFrom.Year, tmpFrom.Month))

            If Prp_VisibleTo And Prp_DateRange <> e_date_range.none Then
                tmpDate = fncGetToDate()
            End If

            tmpTo = tmpDate.ToString("yyyy/MM/dd")

            Prp_ToDate = tmpTo

            uscDateTo.subSetInit()
        End If

    End Sub

    'キーセット関数
    Public Sub subSetPrmKey(ByVal prmKey As clsShard.srtPrmKey)
        ' Replaces the key only; the dates and pri_type stay as they are.
        pri_srtPrmkey = prmKey
    End Sub

#End Region

#Region "リサイズ"
    '-----------------------------------------------------
    '　幅サイズ取得処理
    '-----------------------------------------------------
    Private Sub subGetReSize()
        '最小サイズ取得処理
        If Me.Prp_FontSize() = clsEnum.e_font_size.fontsize_12 Then
            ' Minimum and default widths are picked for the 12 point size or for any other size.
            pri_intPanel1MinWidth = 220.0

        Else
            pri_intPanel1MinWidth = 250.0

        End If

        If Me.Prp_FontSize() = clsEnum.e_font_size.fontsize_12 Then

            pri_intPanelDefWidth = 476

        Else

            pri_intPanelDefWidth = 500

        End If

    End Sub

#End Region

    'フォントサイズセット処理
    Protected Overrides Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        'フォント設定
        subSetFontSizeEx(prm_value)

    End Sub

    '開始日を動かしたときに終了日を動かす
    Private Sub subChangeToValue()
        ' Moves the end date after the start changed. With no range the end moves only when it is
        ' earlier than the start, and then it equals the start. With a range and
        ' Prp_ChangeToByFrom True the end always becomes fncGetToDate. With Prp_ChangeToByFrom
        ' False the end becomes the start if it is earlier, stays if it lies before the range end,
        ' and is pulled back to the range end otherwise.
        Dim ckTo As Boolean
        Dim convDate As Date

        'ckTo変数は後々使いまわすので初期値もどす
        ckTo = True

        If Not Me.Prp_VisibleTo Then
            Exit Sub
        End If

        If Prp_DateRange = e_date_range.none Then
            ' yyyyMMdd text sorts like the date itself, so this string comparison compares
            ' calendar days and ignores the time of day.
            If Prp_FromDate.ToString("yyyyMMdd") > Prp_ToDate.ToString("yyyyMMdd") Then
                convDate = Prp_FromDate
                ckTo = False
            End If
        Else
            convDate = fncGetToDate()
            ckTo = False

            If Not Prp_ChangeToByFrom Then
                If Prp_FromDate.ToString("yyyyMMdd") > Prp_ToDate.ToString("yyyyMMdd") Then
                    convDate = Prp_FromDate
                ElseIf convDate.ToString("yyyyMMdd") > Prp_ToDate.ToString("yyyyMMdd") Then
                    ' Example with a month range: start 2024/04/10 gives a range end of
                    ' 2024/05/09; an end of 2024/04/20 stays, and an end of 2024/06/30 becomes
                    ' 2024/05/09.
                    ckTo = True
                End If
            End If
        End If

        If Not ckTo Then
            ' The new end is written with the child's load flag set and then cleared, the same
            ' wrapping subCheckToValue uses.
            uscDateTo.subSetLoadFlg(True)
            Prp_ToDate = convDate
            uscDateTo.subSetLoadFlg(False)
        End If

    End Sub

    '決定ボタンを起動時に補正する処理
    Private Sub subCheckToValue()
        ' Clips the end date to the start and to the range: an end earlier than the start becomes
        ' the start; otherwise, when a range is set, an end after fncGetToDate becomes that range
        ' end, for example a week range from 2024/04/01 turns an end of 2024/04/10 into
        ' 2024/04/07.
        Dim ckTo As Boolean
        Dim convDate As Date
        Dim convDateTo As Date

        'ckTo変数は後々使いまわすので初期値もどす
        ckTo = True

        If Not Me.Prp_VisibleTo Then
            Exit Sub
        End If
        ' Cleared before the end date is written and set back at the very end, so the end handler
        ' does not start this check again while it is moving the end.
        pri_blnToCheck = False

        If Prp_FromDate.ToString("yyyyMMdd") > Prp_ToDate.ToString("yyyyMMdd") Then
            convDate = Prp_FromDate
            ckTo = False
        Else
            convDateTo = fncGetToDate()
            If Not Prp_DateRange = e_date_range.none Then
                If Prp_ToDate.ToString("yyyyMMdd") > convDateTo.ToString("yyyyMMdd") Then
                    convDate = convDateTo
                    ckTo = False
                End If
            End If
        End If

        If Not ckTo Then
            uscDateTo.subSetLoadFlg(True)
            Prp_ToDate = convDate
            ' After the write the whole end child is selected, then its load flag is cleared.
            uscDateTo.subSelectAll()
            uscDateTo.subSetLoadFlg(False)

        End If
        pri_blnToCheck = True
    End Sub

    Private Function fncGetToDate() As Date
        Dim returnDate As Date
        ' The none range, and any value not listed below, returns the start date unchanged.
        returnDate = Prp_FromDate

        ' Year gives the start plus one year minus one day: 2024/04/01 gives 2025/03/31. Month
        ' gives the start plus one month minus one day: 2024/04/01 gives 2024/04/30, and
        ' 2024/01/31 gives 2024/02/28. Week adds 6 days, so 7 days are counted including the
        ' start.
        Select Case Prp_DateRange
            Case e_date_range.year
                returnDate = Prp_FromDate.AddYears(1)
                returnDate = returnDate.AddDays(-1)
            Case e_date_range.month
                returnDate = Prp_FromDate.AddMonths(1)
                returnDate = returnDate.AddDays(-1)
            Case e_date_range.week
                returnDate = returnDate.AddDays(6)
            Case e_date_range.days
                ' A day count of zero or below leaves the end equal to the start; a count of 10
                ' gives the start plus 9 days.
                If Prp_RangeDays > 0 Then
                    returnDate = returnDate.AddDays(Prp_RangeDays - 1)
                End If
        End Select

        Return returnDate
    End Function

    ''' <summary>
    ''' Genan mode picks frmListSelGenDate for gen_date and frmListSelGen otherwise; outside Genan,
    ''' base gives frmBaseListSelKon and every other mode gives frmListSelKon. The list button and
    ''' the type lookup in subSetInit both use this name.
    ''' </summary>
    Private Function fncGetListName() As String
        Dim returnStr As String
        returnStr = ""
        If Prp_Genan Then
            Select Case Prp_ListMode
                Case e_list_mode.gen_date
                    returnStr = "frmListSelGenDate"
                Case Else
                    returnStr = "frmListSelGen"
            End Select
        Else
            Select Case Prp_ListMode
                Case e_list_mode.base
                    returnStr = "frmBaseListSelKon"
                Case Else
                    returnStr = "frmListSelKon"
            End Select
        End If

        Return returnStr

    End Function

#End Region

#Region "配置場所"

#End Region

#Region "処理"


#End Region


#Region " ポップアップ処理 "

#End Region

End Class
