' Shows a progress message, a progress bar and an optional abort button, driven step by step by
' the caller. The caller first calls subSetInit to set the message and range, then advances with
' subCountUp or subCountValue, and fills the bar with subEnd. The upper bound is kept in
' pri_intMaxVal by subSetInit and subPrgrsBarSetMaxValue, and subEnd reads it back. Clicking the
' button only raises evtBtnAbort_Click, so stopping the work is up to the handler.
Imports System.ComponentModel

''' <summary>
''' 進捗状況ユーザーコントロール
''' </summary>
Public Class uscComProgress
    Inherits uscBaseOrg

#Region " MyClassFields "

    Private pri_strMsg As String        '進捗メッセージ格納用
    Private pri_intMinVal As Integer    '最小値格納用
    Private pri_intMaxVal As Integer    '最大値格納用

    '既定値
    Private Const pri_conBtnText As String = "中止"                     '中止ボタンテキスト
    ''' <summary>
    ''' These constants feed both the DefaultValue attributes and the constructor, so a new control
    ''' starts at the values the designer treats as defaults.
    ''' </summary>
    Private Const pri_conProgressText As String = "XXXXXXXX"            '進捗メッセージ
    Private Const pri_conVisibleBtn As Boolean = True                   '中止ボタンの可視性

    'プロパティ値
    Private _Prp_BtnText As String
    Private _Prp_ProgressText As String
    Private _Prp_VisibleBtn As Boolean

#End Region

#Region " MyEvents "

    ''' <summary>
    ''' Raised with no arguments on each abort button click; the control does not stop or reset the
    ''' bar itself.
    ''' </summary>
    Public Event evtBtnAbort_Click() 'イベント定義

#End Region

#Region " 初期処理 "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期値設定
        Prp_BtnText = pri_conBtnText                'ボタンテキストデフォルト設定
        Prp_ProgressText = pri_conProgressText      '進捗メッセージデフォルト例設定
        Prp_VisibleBtn = pri_conVisibleBtn          '中止ボタンの表示/非表示
    End Sub

#End Region

#Region " コントロールイベント "

    ''' <summary>
    ''' Setting the splitter to the full width moves it as far right as the panel minimum sizes
    ''' allow, so extra width goes to the bar side.
    ''' </summary>
    Private Sub uscComOrg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        '中止ボタン長さを合わせる
        slcProgress.SplitterDistance = slcProgress.Width

    End Sub
    ''' <summary>
    ''' 印刷中止ボタンクリックイベント
    ''' </summary>
    Private Sub subBtnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click

        '印刷中止イベント
        RaiseEvent evtBtnAbort_Click()

    End Sub

#End Region

#Region " 基本を上書き "

    Protected Overrides Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        '共通処理
        subSetFontSizeEx(prm_value)

    End Sub

#End Region

#Region " パブリック関数 "

    ''' <summary>
    ''' プログレスバー初期値を設定します。
    ''' </summary>
    ''' <param name="prm_strMsg">進捗メッセージ</param>
    ''' <param name="prm_intMax">最大値</param>
    ''' <param name="prm_intMin">最小値</param>
    Public Sub subSetInit(ByVal prm_strMsg As String, ByVal prm_intMax As Integer, Optional ByVal prm_intMin As Integer = 0)

        '控えておく
        pri_strMsg = prm_strMsg
        pri_intMaxVal = prm_intMax
        pri_intMinVal = prm_intMin

        '初期値設定
        Prp_ProgressText = pri_strMsg          '進捗メッセージ設定
        ' Minimum and Maximum are set before Value because ProgressBar rejects a Value outside its
        ' current range; a Step of 1 makes each subCountUp add one.
        With prgPrintStatus
            .Minimum = prm_intMin               '最小値
            subPrgrsBarSetMaxValue(prm_intMax)  '最大値
            .Value = prm_intMin                 '初期値設定 
            .Step = 1                           '増加分
        End With

    End Sub

    ''' <summary>
    ''' Can be called on its own to change the bound mid-run; it updates pri_intMaxVal too, so
    ''' subEnd fills to the new bound.
    ''' </summary>
    Public Sub subPrgrsBarSetMaxValue(ByVal prm_intMax As Integer)

        '最大値
        prgPrintStatus.Maximum = prm_intMax
        pri_intMaxVal = prm_intMax

    End Sub

    ''' <summary>
    ''' プログレスバーを１増やします。
    ''' </summary>
    Public Sub subCountUp()

        ' PerformStep stops at Maximum instead of throwing.
        prgPrintStatus.PerformStep()

    End Sub

    ''' <summary>
    ''' プログレスバーを最大値にします。
    ''' </summary>
    Public Sub subEnd()

        ' A bound of zero or less cannot show a full bar, so the bar is rescaled; for example,
        ' subSetInit(msg, 0) then subEnd gives Maximum 1 and Value 1.
        If pri_intMaxVal > 0 Then
            prgPrintStatus.Value = pri_intMaxVal
        Else
            prgPrintStatus.Maximum = 1
            prgPrintStatus.Value = 1
        End If

    End Sub

    ''' <summary>
    ''' プログレスバーの値を変更します。
    ''' </summary>
    Public Sub subCountValue(ByVal prm_value As Integer)

        ' No clamping is done here; a value outside Minimum..Maximum makes the ProgressBar throw.
        prgPrintStatus.Value = prm_value

    End Sub

#End Region

#Region " プロパティ設定 "

    <Description("中止ボタンテキストを取得・設定します。")> _
    <DefaultValue(pri_conBtnText)> _
    Public Property Prp_BtnText() As String
        Get
            Return _Prp_BtnText
        End Get
        Set(ByVal Value As String)

            '表示データ
            btnAbort.Text = Value
            _Prp_BtnText = Value
            Me.Invalidate()

        End Set
    End Property

    <Description("進捗メッセージを取得・設定します。")> _
    <DefaultValue(pri_conProgressText)> _
    Public Property Prp_ProgressText() As String
        Get
            Return _Prp_ProgressText
        End Get
        Set(ByVal Value As String)

            '表示データ
            lblProgress.Text = Value
            _Prp_ProgressText = Value
            Me.Invalidate()

        End Set
    End Property

    <Description("中止ボタンの表示／非表示を取得・設定します。")> _
    <DefaultValue(pri_conVisibleBtn)> _
    Public Property Prp_VisibleBtn() As Boolean
        Get
            Return _Prp_VisibleBtn
        End Get
        Set(ByVal Value As Boolean)

            '表示・非表示
            _Prp_VisibleBtn = Value
            btnAbort.Visible = Value

            '幅を設定
            slcProgress.Panel1MinSize = slcProgress.SplitterDistance
            ' Panel1MinSize has just been pinned to the splitter position, so changing
            ' Panel2MinSize cannot squeeze the bar panel; a hidden button leaves the right panel
            ' no minimum.
            slcProgress.Panel2MinSize = If(Not _Prp_VisibleBtn, 0, btnAbort.Width)
            ' The new width adds the left part of slcPanel, the bar panel and, only when the
            ' button shows, the button panel, plus 10.
            Me.Width = slcPanel.Panel1.Width + slcProgress.Panel1.Width + If(Not _Prp_VisibleBtn, 0, slcProgress.Panel2.Width) + 10
            ' Dropping the temporary minimum lets the bar panel shrink again on later resizes.
            slcProgress.Panel1MinSize = 0

            '表示データ
            Me.Invalidate()

        End Set
    End Property

#End Region


End Class
