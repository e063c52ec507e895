''' <summary>
''' Wraps a single child date control, uscDateFrom, as a one-date picker: each display property is
''' written through to the child, mirrored in a backing field, and followed by an Invalidate. Date
''' changes from the child, or from setting Prp_FromDate, go through dtpDate_ValueChanged. That
''' handler puts the old date back, raises evtBeforeYmdChanged so a handler can cancel, and only
''' then reapplies the new date and raises evtYmdChanged. The child's list button opens a selection
''' form chosen by Prp_Genan and Prp_ListMode, and raises evtSelected when a choice is made. Change
''' handling stays off until subSetInit is called, so the constructor's defaults raise no events.
''' </summary>
Public Class uscComDate
    Inherits uscBaseOrg

#Region " 変数定義 "
    ''' <summary>
    ''' Set in subSetInit from the parameter key and the list form name current at that moment.
    ''' </summary>
    Private pri_type As Type
    ''' <summary>
    ''' 引き渡されたパラメータキー 
    ''' </summary>
    Private pri_srtPrmkey As clsShard.srtPrmKey
    Private pri_clsCom As New clsCommon
    Private pri_clsDate As New clsDate
    ''' <summary>
    ''' Filled by subGetReSize: 476 at font size 12, 500 at any other size.
    ''' </summary>
    Private pri_intPanelDefWidth As Integer     '考案モード固定サイズ
    ''' <summary>
    ''' Filled by subGetReSize: 220 at font size 12, 250 at any other size.
    ''' </summary>
    Private pri_intPanel1MinWidth As Integer    '考案モード固定サイズ
    ''' <summary>
    ''' Stays True through the constructor so dtpDate_ValueChanged ignores the default date;
    ''' subSetInit clears it.
    ''' </summary>
    Private pri_blnLoadFlg As Boolean = True    '画面loadされたかどうかのFLG
    'イベント用保管変数
    Private pri_beforeSelectedDate As String = ""
    Private pri_beforeSelectedDateTo As String = ""

#End Region

#Region " 定数定義 "
    ''' <summary>
    ''' Constants 23 to 29 are the defaults the constructor applies through the public properties.
    ''' </summary>
    Private Const pri_conListMode As clsEnum.e_list_mode = clsEnum.e_list_mode.none
    Private Const pri_conVisibleTo As Boolean = False
    Private Const pri_conVisibleWeek As Boolean = True
    Private Const pri_conVisibleListBtn As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_btm
    Private Const pri_conFmtYmd As clsEnum.e_ymd_kind = clsEnum.e_ymd_kind.yyyymmdd
    Private Const pri_conVisibleWareki As clsEnum.e_visible_pos = clsEnum.e_visible_pos.visible_btm
    Private Const pri_conGenan As Boolean = False
    ''' <summary>
    ''' Date初期値
    ''' </summary>
    Private Const pri_conDate As String = "2000/12/10"
    ''' <summary>
    ''' Date最大値
    ''' </summary>
    Private Const pri_conMaxDate As String = "2030/12/31"
    ''' <summary>
    ''' Date最小値
    ''' </summary>
    Private Const pri_conMinDate As String = "1995/1/1"

#End Region

#Region " イベント定義 "

    ''' <summary>
    ''' prmkey and prm_Cancel are ByRef, so a handler can swap the key used by the list form or stop
    ''' the form from opening.
    ''' </summary>
    Public Event evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey, ByRef prm_Cancel As Boolean)
    Public Event evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey)
    ''' <summary>
    ''' 値変更時後
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <remarks></remarks>
    Public Event evtYmdChanged(ByVal fromTo As clsEnum.e_from_to)
    ''' <summary>
    ''' Raised before a new date is accepted; setting prm_Cancel to True keeps the previous date.
    ''' </summary>
    Public Event evtBeforeYmdChanged(ByRef prm_Cancel As Boolean)
#End Region

#Region " プロパティ定義 "

    ''' <summary>
    ''' 開始日が取得・設定します。（初期値・規定値なし）
    ''' </summary>
    <System.ComponentModel.Description("開始日を取得・設定します。（初期値・規定値なし）")> _
    Public Property Prp_FromDate() As Date
        Get
            Return _Prp_FromDate
        End Get
        Set(ByVal value As Date)
            Me.uscDateFrom.Prp_Date = value
            ' Reads the value back from the child rather than storing value, so the backing field
            ' matches what the child holds.
            _Prp_FromDate = Me.uscDateFrom.Prp_Date
            ' Called directly so that a date set in code passes through the same before/after
            ' change events as one picked by the user, once subSetInit has run.
            dtpDate_ValueChanged()
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_FromDate As Date
    '*****************************************
    '** プロパティ定義
    '*****************************************
    ''' <summary>
    ''' 曜日表示／非表示を取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("曜日表示／非表示を取得・設定します。"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleWeek() As Boolean
        Get
            Return _Prp_VisibleWeek
        End Get
        Set(ByVal value As Boolean)
            '画面
            Me.uscDateFrom.Prp_VisibleWeek = value
            _Prp_VisibleWeek = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_VisibleWeek As Boolean

    ''' <summary>
    ''' 一覧ボタン表示／非表示を取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("一覧ボタン表示／非表示を取得・設定します。"), _
    System.ComponentModel.DefaultValue(clsEnum.e_visible_pos.visible_btm)> _
    Public Property Prp_VisibleListBtn() As clsEnum.e_visible_pos
        Get
            Return _Prp_VisibleListBtn
        End Get
        Set(ByVal value As clsEnum.e_visible_pos)
            '一覧ボタン
            Me.uscDateFrom.Prp_VisibleListBtn = value
            _Prp_VisibleListBtn = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_VisibleListBtn As clsEnum.e_visible_pos

    ''' <summary>
    ''' 日付フォーマットを取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("日付フォーマットを取得・設定します。"), _
     System.ComponentModel.DefaultValue(clsEnum.e_ymd_kind.yyyymmdd)> _
    Public Property Prp_FmtYmd() As clsEnum.e_ymd_kind
        Get
            Return _Prp_FmtYmd
        End Get
        Set(ByVal value As clsEnum.e_ymd_kind)
            '日付
            Me.uscDateFrom.Prp_FmtYmd = value
            _Prp_FmtYmd = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_FmtYmd As clsEnum.e_ymd_kind

    ''' <summary>
    ''' 和暦表示／非表示を取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("和暦表示／非表示を取得・設定します。"), _
    System.ComponentModel.DefaultValue(clsEnum.e_visible_pos.visible_btm)> _
    Public Property Prp_VisibleWareki() As clsEnum.e_visible_pos
        Get
            Return _Prp_VisibleWareki
        End Get
        Set(ByVal value As clsEnum.e_visible_pos)
            '和暦
            Me.uscDateFrom.Prp_VisibleWareki = value
            _Prp_VisibleWareki = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_VisibleWareki As clsEnum.e_visible_pos

    ''' <summary>
    ''' 原案モードを取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("原案モードを取得・設定します。"), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property Prp_Genan() As Boolean
        Get
            Return _Prp_Genan
        End Get
        Set(ByVal value As Boolean)
            Me.uscDateFrom.Prp_Genan = value
            _Prp_Genan = value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_Genan As Boolean

    ''' <summary>
    ''' ユーザーコントロール全体の、フォントサイズを取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。") _
    , System.ComponentModel.DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")> _
    Public Shadows Property Prp_FontSize() As clsEnum.e_font_size

        Get
            Return Me._Prp_FontSize
        End Get
        Set(ByVal value As clsEnum.e_font_size)
            subSetFontSize(value)
            ''日付
            Me.uscDateFrom.Prp_FontSize = value

            ' The property is Shadows, so the base class value has to be set explicitly to keep
            ' both in step.
            MyBase.Prp_FontSize = value
            Me._Prp_FontSize = value
            ' 再表示
            Me.Invalidate()

        End Set
    End Property
    ''' <summary>
    ''' UserControl のFontSizeプロパティ領域
    ''' </summary>
    ''' <remarks></remarks>
    Private _Prp_FontSize As clsEnum.e_font_size

    ''' <summary>
    ''' 日付最大値を設定
    ''' </summary>
    <System.ComponentModel.Description("日付最大値を設定") _
    , System.ComponentModel.DefaultValue(GetType(Date), pri_conMaxDate)> _
    Public Property Prp_MaxDate() As Date
        Get
            Return _Prp_MaxDate
        End Get
        Set(ByVal value As Date)
            _Prp_MaxDate = value
            '日付
            Me.uscDateFrom.Prp_MaxDate = value

            ' 再表示
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_MaxDate As Date

    ''' <summary>
    ''' 日付最小値を設定
    ''' </summary>
    <System.ComponentModel.Description("日付最小値を設定") _
     , System.ComponentModel.DefaultValue(GetType(Date), pri_conMinDate)> _
    Public Property Prp_MinDate() As Date
        Get
            Return _Prp_MinDate
        End Get
        Set(ByVal value As Date)
            _Prp_MinDate = value

            '日付
            Me.uscDateFrom.Prp_MinDate = value

            ' 再表示
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_MinDate As Date

    ''' <summary>
    ''' 表示する一覧を取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("表示する一覧を取得・設定します。") _
    , System.ComponentModel.DefaultValue(clsEnum.e_list_mode.none)> _
    Public Property Prp_ListMode() As clsEnum.e_list_mode
        Get
            Return _Prp_ListMode
        End Get
        Set(ByVal value As clsEnum.e_list_mode)
            _Prp_ListMode = value
        End Set
    End Property
    Private _Prp_ListMode As clsEnum.e_list_mode
#End Region

    ''' <summary>
    ''' Properties are set through their setters, so each default also reaches uscDateFrom; the load
    ''' flag is still True here, so setting Prp_FromDate raises no events.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        Me.Prp_VisibleWeek = True
        Me.Prp_FmtYmd = pri_conFmtYmd
        Me.Prp_VisibleWareki = pri_conVisibleWareki
        Me.Prp_Genan = pri_conGenan

        ' The string constant is converted to Date implicitly before the setter runs.
        Me.Prp_FromDate = pri_conDate
        Me.Prp_FontSize = clsEnum.e_font_size.fontsize_12
        Me.Prp_VisibleListBtn = pri_conVisibleListBtn

        Me.Prp_MaxDate = pri_conMaxDate
        Me.Prp_MinDate = pri_conMinDate
        Me.Prp_ListMode = pri_conListMode
        '-------------------------------------------------
        ' フォントサイズ12時に各行の高さ定義
        ' 行の高さは下記、(自動改行ON)分とする
        '      　←pro_intRowMargin=4→ 
        '         +------------------+
        '      ↑ | 行                 |
        'pro_intRowHeight12=60 |範囲時は行間隔4を追加|
        '      ↓ |　　　　　　　　　　|
        '         +------------------+
        Me.pro_intRowHeight12 = 60
        '-------------------------------------------------

        '-------------------------------------------------
        ' フォントサイズ14時に各行の高さ定義
        '-------------------------------------------------
        Me.pro_intRowHeight14 = 65
        '-------------------------------------------------

    End Sub

    Private Sub btnKonItiran_Click(ByVal sender As System.Object) Handles uscDateFrom.evtBtnClick
        Dim blnCancel As Boolean = False
        ' If any handler sets blnCancel, no form is shown and evtSelected is not raised.
        RaiseEvent evtBtnClick(clsEnum.e_from_to.date_from, pri_srtPrmkey, blnCancel)
        If blnCancel = False Then
            Dim objCom As New clsCommon
            Dim strListName As String
            Dim blnIsParam As Boolean

            ' Runs before the list form is shown; the selected check afterwards decides whether
            ' evtSelected fires.
            Me.pri_srtPrmkey.subSetPrmKey(New Object() {False}) 'キャンセル場合
            strListName = fncGetListName()
            ' Form names starting with frmBase are opened with the parameter flag False. For
            ' example, Prp_ListMode = base without Genan gives frmBaseListSelKon, so the flag is
            ' False.
            blnIsParam = If(strListName.StartsWith("frmBase") = True, False, True)

            objCom.subShowNextForm(Me.ParentForm, fncGetListName, pri_srtPrmkey, True, True, True, blnIsParam)
            If pri_srtPrmkey.selected = True Then
                ' The sender is compared with the child's list button to report from or to; a
                ' click from that button reports date_from.
                RaiseEvent evtSelected(If(sender.Equals(uscDateFrom.btnList), clsEnum.e_from_to.date_from, clsEnum.e_from_to.date_to), pri_srtPrmkey)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also called from the Prp_FromDate setter. A nested call made while the child is reset sees a
    ''' date equal to pri_beforeSelectedDate and does nothing.
    ''' </summary>
    Private Sub dtpDate_ValueChanged() Handles uscDateFrom.evtYmdChanged
        If pri_blnLoadFlg = False Then
            ' The date is compared as a yyyy/MM/dd string, so a change in time of day alone raises
            ' no events.
            Dim selectedDate As String = Me.uscDateFrom.Prp_Date.ToString("yyyy/MM/dd")
            If pri_beforeSelectedDate <> selectedDate Then
                Dim blnCancelFlg As Boolean = False

                '変更前に戻す
                Me.uscDateFrom.Prp_Date = pri_beforeSelectedDate

                ' Handlers run while the child still shows the old date, so they can read the
                ' previous value before deciding to cancel.
                RaiseEvent evtBeforeYmdChanged(blnCancelFlg)
                If blnCancelFlg = False Then
                    ' Recorded before Prp_FromDate is set below, so its call back into this method
                    ' finds no change and does not raise the events twice.
                    pri_beforeSelectedDate = selectedDate
                    '変更後に再セット
                    Me.uscDateFrom.Prp_Date = selectedDate

                    Me.uscDateFrom.subLableUpd()

                    '設定

                    Me.Prp_FromDate = Me.uscDateFrom.Prp_Date
                    RaiseEvent evtYmdChanged(clsEnum.e_from_to.date_from)
                Else
                    ' The child was reset to the old date above, so this brings the backing field
                    ' back to that date without raising evtYmdChanged.
                    Me._Prp_FromDate = Me.uscDateFrom.Prp_Date
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Call after Prp_Genan and Prp_ListMode are set, because the list form name used for pri_type
    ''' is chosen from them here.
    ''' </summary>
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey, Optional ByVal strInitDate As String = "")

        ' An empty argument means today's date; any other string is passed through fncSetYmdSlash
        ' and converted to Date.
        Dim dateFrom As Date = If(strInitDate = "", System.DateTime.Today.ToShortDateString, Me.pri_clsDate.fncSetYmdSlash(strInitDate, True))

        Me.pri_srtPrmkey = prmKey

        Me.pri_type = pri_clsCom.fncGetType(prmKey, fncGetListName)
        ' Clearing the flag here turns on change handling for every later date change.
        pri_blnLoadFlg = False

        'From日付設定用
        pri_beforeSelectedDate = dateFrom.ToString("yyyy/MM/dd")

        '設定
        Me.Prp_FromDate = dateFrom
        Me.uscDateFrom.subSetInit()


    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     作成されたコントロールで、アスペクト、フォントスタイル、およびサイズに
    '''     合わせてサイズをリセットします。
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Private Sub subGetReSize()
        '画面サイズリセット
        Me.pri_intPanel1MinWidth = If(Prp_FontSize = clsEnum.e_font_size.fontsize_12, _
        220, 250)
        '考案モード固定サイズ
        Me.pri_intPanelDefWidth = If(Prp_FontSize = clsEnum.e_font_size.fontsize_12, _
        476, 500)

    End Sub

    ''' <summary>
    ''' ユーザコントロールの、フォントサイズを設定する
    ''' </summary>
    ''' <param name="prm_value"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        '-----------------------------------------------------------
        ' デフォルト処理呼出し
        '-----------------------------------------------------------
        subSetFontSizeEx(prm_value)
    End Sub

    Public Sub subSetDateEnable(ByVal prm_enable As Boolean, Optional ByVal blnClearDate As Boolean = False)
        ' Passes straight through to the child; blnClearDate defaults to False.
        Me.uscDateFrom.subSetDateEnable(prm_enable, blnClearDate)
    End Sub

    ''' <summary>
    ''' Genan mode wins over the list mode: Genan True gives frmListSelGen whatever Prp_ListMode is.
    ''' Otherwise base gives frmBaseListSelKon, and every other mode, none included, gives
    ''' frmListSelKon.
    ''' </summary>
    Private Function fncGetListName() As String
        Dim strListName As String = ""

        If Prp_Genan = True Then
            strListName = "frmListSelGen"
        Else
            Select Case Me.Prp_ListMode
                Case clsEnum.e_list_mode.base
                    strListName = "frmBaseListSelKon"

                Case Else
                    strListName = "frmListSelKon"

            End Select
        End If

        Return strListName
    End Function


End Class
