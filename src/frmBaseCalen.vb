' A calendar picker form built on frmBaseOrg that shows one month and reports the chosen day to
' its caller through a delegate. The constructor stores the starting month (yyyyMM), the callback
' and a flag for the date panel, and subOvrInitBefore reads all three to set up the calendar and
' the date control. When the date panel is hidden, subOvrInitBefore also moves the calendar up and
' shrinks the form. Changing the date control moves the calendar to that month. A day click sends
' sel with the day as yyyyMMdd, and closing the form sends close with an empty string.
Imports System.Reflection
Imports ComCalLib.clsEnum

Public Class frmBaseCalen

    Inherits ComCalLib.frmBaseOrg

    ''' <summary>
    ''' The first argument tells the caller which event happened (sel on a day click, close on form
    ''' closing), and the second carries the yyyyMMdd day, or "" on close.
    ''' </summary>
    Public Delegate Sub dgtCalen(ByVal prmCallBack As e_callback, ByVal strSelectedDate As String)

    ''' <summary>今日の年月（yyyyMM)</summary>
    Private pri_strKondateYm As String = ""
    'リンクボタン表示フラグ（表示する場合true)
    Private Const pri_DispDate As Boolean = False '(日付と月次の遷移リンクを表示するとtrue) add 2012/08/27
    ''' <summary>ツールバー 画面タイトル表示用</summary>
    Private pri_strGmnNm As String = "カレンダー"

    ''' <summary>
    ''' This may be Nothing, and both invoke sites check for that, so the form also works with no
    ''' caller listening.
    ''' </summary>
    Private CallBack As dgtCalen

    ''' <summary>
    ''' This decides both whether pnlDate is shown and whether subOvrInitBefore compacts the layout.
    ''' </summary>
    Private pri_date_visible As Boolean

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="Value">今日の年月</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Value As String, ByVal CallBack As dgtCalen, ByVal prm_date_visible As Boolean)
        '初期化
        Call InitializeComponent()
        ' The value is expected as six characters yyyyMM, because subOvrInitBefore appends "01" to
        ' make an eight-character yyyyMMdd for the first day of that month.
        pri_strKondateYm = Value
        Me.CallBack = CallBack
        pri_date_visible = prm_date_visible

        ' The title is stored in pro_strGmnNm before subGmnNmSet uses it, and the same title later
        ' captions the error dialogs in uscSerch_Changed.
        pro_strGmnNm = pri_strGmnNm
        subGmnNmSet(pro_strGmnNm, False)
    End Sub

    ''' <summary>
    ''' 検索条件の日付にフォーカスが来たら検索実行
    ''' </summary>
    ''' <remarks> Enter、GotFocusイベントは無効、LostFocus時だけカレンダーが動作する為にコントロールを変更 </remarks>
    Private Sub uscSerch_Changed() Handles uscDate.evtYmdChanged
        ' Prp_FromDate is formatted as yyyyMM, and the calendar is moved to that month. Errors are
        ' shown to the user here and not rethrown, so a bad date never escapes the event handler.
        Try
            'PENT-2678/会社マスタ　カレンダー取得処理修正
            Me.uscCalender.subYmChanged(uscDate.Prp_FromDate.ToString("yyyyMM"))

        Catch tExcept As clsShard.ThrowException
            '標準エラー出力前処理
            tExcept.subErrMsgDisp(tExcept.strClassName, _
                                    tExcept.strMethodName, _
                                    Me.pro_strGmnNm, _
                                    tExcept.Message, _
                                    MessageBoxIcon.Error, _
                                    tExcept.strBiko)
        Catch ex As Exception
            'パススルー
            Dim tExcept As New clsShard.ThrowException(ex.Message, _
                                                        ex, _
                                                        MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                        MethodBase.GetCurrentMethod.Name, _
                                                        "")
            '標準エラー出力前処理
            tExcept.subErrMsgDisp(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                    MethodBase.GetCurrentMethod.Name, _
                                    Me.pro_strGmnNm, _
                                    ex.Message, _
                                    MessageBoxIcon.Error, _
                                    "なし")

        Finally
            'wait カーソル表示
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' 画面値、フォームの初期化処理  :初期コントロール値セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try

            ' The calendar control is initialised before its month is set.
            Me.uscCalender.subSetInit()

            ' The first month shown is the one passed to the constructor.
            Me.uscCalender.subYmChanged(pri_strKondateYm)

            '検索条件の日付（自月の1日をセット）
            Call uscDate.subSetInit(Me.pro_srtPrmkey, pri_strKondateYm & "01")

            ' The panel follows the constructor flag. The date control above is filled either way,
            ' so uscSerch_Changed still has a from-date to read.
            Me.pnlDate.Visible = pri_date_visible

            '検索条件の日付にフォーカスが来たら検索実行
            Call uscSerch_Changed()

            ' With the panel hidden, the calendar moves up 25 px into the freed space, btnEnd sits
            ' 10 px below the calendar's bottom, and the form becomes the calendar height plus 60.
            ' For example, a calendar at Y=60 that is 200 high moves to Y=35, the button goes to
            ' Y=245, and the form height becomes 260.
            If pri_date_visible = False Then
                Me.uscCalender.Location = New System.Drawing.Point(Me.uscCalender.Location.X, Me.uscCalender.Location.Y - 25)
                Me.btnEnd.Location = New System.Drawing.Point(Me.btnEnd.Location.X, Me.uscCalender.Location.Y + Me.uscCalender.Height + 10)
                Me.Height = Me.uscCalender.Height + 60
            End If

            Me.BackColor = System.Drawing.Color.White


        Catch tExcept As clsShard.ThrowException
            ' The method name is added to the exception's route and the exception is rethrown. Any
            ' other exception is wrapped in ThrowException, so the caller always receives one
            ' exception type.
            tExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            'パススルー
            Throw New clsShard.ThrowException(ex.Message, _
                                                    ex, _
                                                    MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                                    MethodBase.GetCurrentMethod.Name, _
                                                    "")
        End Try
    End Sub


    ''' <summary>
    ''' カレンダーコントロールのボタンをクリックしたとき
    ''' </summary>
    ''' <param name="prm_ymd">押された日(yyyyMMdd)</param>
    ''' <param name="prm_kondate_umu">システム日付と一致する場合はTrue</param>
    ''' <param name="prm_line_color_change">行の背景色を決定するのに使う。(true:行全体の背景色を変更する)</param>
    ''' <remarks></remarks>
    Private Sub uscCalender_evtButtonClicked(ByVal prm_ymd As String, _
                                             ByVal prm_kondate_umu As Boolean, _
                                             ByRef prm_line_color_change As Boolean) _
                                            Handles uscCalender.evtButtonClicked
        ' Only prm_ymd is forwarded to the caller. prm_kondate_umu is ignored, and the ByRef
        ' prm_line_color_change keeps whatever value the calendar control passed in.
        Try
            Dim sHoriday As String = "" ' 祝日対応 add 2012/08/27
            Dim dt As String = ""
            Dim iCnt As Integer = 0
            Dim sDispWeek As String = ""
            If Not CallBack Is Nothing Then
                CallBack.Invoke(e_callback.sel, prm_ymd)
            End If


        Catch tExcept As clsShard.ThrowException
            '標準エラー出力前処理
            tExcept.subErrMsgDisp(tExcept.strClassName, _
                                    tExcept.strMethodName, _
                                    Me.Text(), _
                                    tExcept.Message, _
                                    MessageBoxIcon.Error, _
                                    "なし")
        Catch ex As Exception
            'パススルー
            Dim etpInfo As MethodBase = MethodBase.GetCurrentMethod()
            Dim tExcept As New clsShard.ThrowException(ex.Message, _
                                                        ex, _
                                                        etpInfo.DeclaringType.ToString, _
                                                        etpInfo.Name, _
                                                        "")
            '標準エラー出力前処理
            tExcept.subErrMsgDisp(etpInfo.DeclaringType.ToString, _
                                    etpInfo.Name, _
                                    Me.Text(), _
                                    ex.Message, _
                                    MessageBoxIcon.Error, _
                                    "なし")
            etpInfo = Nothing
        Finally
            'wait カーソル表示
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' This overrides the base focus-line hook with no action, because this form has no focus line
    ''' to show.
    ''' </summary>
    Protected Overrides Sub subOvrDispFocusLine()
        'Do Nothing
    End Sub

    ''' <summary>
    ''' The caller is told on every close, whatever the reason, including after a day has already
    ''' been sent with sel.
    ''' </summary>
    Private Sub frmBaseEditOrg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not CallBack Is Nothing Then
            CallBack.Invoke(e_callback.close, "")
        End If
    End Sub
End Class
