' Shows the dish selection list through the uscRyoriSel user control and returns the chosen dish
' either in the inherited parameter key or through the CallBack delegate. subOvrInitBefore reads
' the selection mode from the first element of pro_srtPrmkey.prm_ary_key, saves it, clears that
' array and initialises the control. subOvrAddHandler wires the continuous-selection checkbox. In
' continuous mode each dish selection is sent to the caller as a tab-joined string, and the form
' stays open while the checkbox is ticked; otherwise a selection closes the form. The event
' handlers show errors themselves and reset the cursor, while the overridden setup methods rethrow
' errors wrapped in clsShard.ThrowException.
Imports System.Windows.Forms

Public Class frmHListSelRyo
    Inherits frmBaseListSelOrg

    ''' <summary>
    ''' Screen name given to the base form by both constructors.
    ''' </summary>
    Private pri_strGmnNm As String = "料理選択一覧"        ' コメント表示用の変数
    ''' <summary>
    ''' Set only by the callback constructor. When it is Nothing, the FormClosing notification and
    ''' the selection message are skipped.
    ''' </summary>
    Public CallBack As dgtBack                ' デリゲートコールバック 
    ''' <summary>
    ''' The arguments are the kind of notification (sel or close), the payload string, an extra
    ''' string that this form always passes empty, and the sender's name.
    ''' </summary>
    Public Delegate Sub dgtBack(ByVal prmCallBack As clsEnum.e_callback, _
                                ByVal strCode As String, _
                                ByVal strEtc As String, _
                                ByVal prmCallFormNm As String)
    ''' <summary>
    ''' Fixed at construction. It decides whether selections are reported through CallBack and
    ''' whether the continue checkbox is shown.
    ''' </summary>
    Private pri_blnContinueMode As Boolean = False
    ''' <summary>
    ''' Mode read in subOvrInitBefore. It is restored when the continue checkbox is cleared, so the
    ''' control leaves sel_continue.
    ''' </summary>
    Private pri_ryo_sel_mode_sv As clsEnum.e_ryo_sel_mode

#Region " 'ｺﾝｽﾄﾗｸﾀ "

    ''' <summary>
    ''' 料理選択フォームのコンストラクタ。
    ''' </summary>
    ''' <param name="CallBack">呼び出し元フォームに制御を戻すコールバック。</param>
    Public Sub New(ByVal CallBack As dgtBack, Optional ByVal blnContinueMode As Boolean = False)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        Me.CallBack = CallBack
        pri_blnContinueMode = blnContinueMode
        Call subGmnNmSet(pri_strGmnNm, False)
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    '2022-09-01 二重起動させるとき
    Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Without a callback the form runs in normal mode: CallBack stays Nothing, so closing
        ' notifies nobody and a selection only closes the form.
        pro_strGmnNm = pri_strGmnNm
    End Sub
#End Region '--- End of New

#Region " 'イベント "

    Private Sub frmHListSelRyo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Reports the close with the class name, whereas selection messages use the form's Name
        ' property.
        If Not CallBack Is Nothing Then CallBack(clsEnum.e_callback.close, "", "", Me.GetType.Name)
    End Sub

    Private Sub uscRyoriSel_evtListSel(ByVal prm_list As Object, ByVal prm_eiyoka As Object) Handles uscRyoriSel.evtListSel
        '料理の中でリストを選択した場合
        Try
            ' A list pick stores the list and eiyoka objects in the parameter key and flags it as
            ' selected before closing, so the result travels in pro_srtPrmkey rather than through
            ' CallBack.
            pro_srtPrmkey.subSetPrmKey(prm_list, prm_eiyoka)        'パラメータキーセット
            pro_srtPrmkey.selected = True                          '選択された                  
            Call subOvrFormClose()

        Catch ctEx As clsShard.ThrowException
            ctEx.subErrMsgDisp(ctEx.strClassName, ctEx.strMethodName, Me.Text, _
                                    ctEx.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            ' Any other exception is wrapped with this class and method name, so the message box
            ' shows where it arose.
            Dim ctEx As clsShard.ThrowException
            ctEx = New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ctEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, _
                               ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default

        End Try


    End Sub

    Private Sub chkContinue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '連続指定チェックボックスを変更した場合
        Try
            ' Width is the full primary monitor, but height is the working area, so vertical
            ' placement ignores the taskbar.
            Dim Screen As New Size(SystemInformation.PrimaryMonitorSize.Width, _
                                   SystemInformation.WorkingArea.Height)    ' タスクバーを除く
            If chkContinue.Prp_Checked Then
                Me.Size = New Size(568, 734)
                uscRyoriSel.Prp_RyoriSelMode = clsEnum.e_ryo_sel_mode.sel_continue
                ' The / division yields a Double, which is rounded when stored in the Integer.
                Dim intLeft As Integer = (Screen.Width - pro_srtPrmkey.org_gmn_size.Width) /
                        2                         '位置を計算(上／下の求め方)
                Dim intTop As Integer = (Screen.Height - pro_srtPrmkey.org_gmn_size.Height) / 2
                ' Keeps the narrow form's bottom-right corner where a centred form of the original
                ' size would have it. For example, with a 1920x1040 screen and an original size of
                ' 1022x734: left=(1920-1022)/2=449, top=153, and the location is (449+454,
                ' 153+0)=(903,153), so the right edge is 1471, as for the wide form.
                Me.Location = New Point(intLeft + (pro_srtPrmkey.org_gmn_size.Width - Me.Width), _
                                        intTop + (pro_srtPrmkey.org_gmn_size.Height - Me.Height))       'フォームの位置を指定
            Else
                Me.Size = New Size(1022, 734)
                ' Returns to full width with the mode saved at initialisation, centred on the
                ' screen.
                uscRyoriSel.Prp_RyoriSelMode = pri_ryo_sel_mode_sv
                Me.Location = New Point((Screen.Width - Me.Width) / 2, _
                                        (Screen.Height - Me.Height) / 2)       '中央に
            End If
            ' The end button is hidden while continuous selection is ticked.
            btnEnd.Visible = Not chkContinue.Checked


        Catch ctEx As clsShard.ThrowException
            ctEx.subErrMsgDisp(ctEx.strClassName, ctEx.strMethodName, Me.Text, _
                                    ctEx.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim ctEx As clsShard.ThrowException
            ctEx = New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ctEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, _
                               ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Protected Overridable Sub uscRyoriSel_evtRyoriSelect(ByVal prm_Key As clsShard.srtPrmKey) Handles uscRyoriSel.evtRyoriSelect
        'パラメタキー作成、戻るながれへ
        'Proで操作できるように
        Try
            ' Stored first so that overriding classes and the closing path see the selected key.
            pro_srtPrmkey = prm_Key
            If pri_blnContinueMode Then
                If Not CallBack Is Nothing Then
                    Dim strMsg As String = ""
                    ' Joins select_inf with tabs; for example, A and B give A<tab>B. An empty
                    ' array gives an empty string, and a Nothing array makes UBound throw into the
                    ' handler below.
                    For intFor As Integer = 0 To UBound(prm_Key.select_inf)
                        If intFor > 0 Then strMsg += vbTab
                        strMsg += prm_Key.select_inf(intFor)
                    Next
                    CallBack(clsEnum.e_callback.sel, strMsg, "", Me.Name)
                End If
                ' While the box stays ticked the form remains open for the next dish. Once the box
                ' is cleared, the selection is followed by a close message and the form closes.
                If Not chkContinue.Checked Then
                    CallBack(clsEnum.e_callback.close, "", "", Me.Name)
                    Call subOvrFormClose()
                End If
            Else
                ' Outside continuous mode nothing is sent through CallBack, and the selection
                ' stays in pro_srtPrmkey.
                Call subOvrFormClose()

            End If


        Catch ctEx As clsShard.ThrowException
            ctEx.subErrMsgDisp(ctEx.strClassName, ctEx.strMethodName, Me.Text, _
                                    ctEx.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim ctEx As clsShard.ThrowException
            ctEx = New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ctEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, _
                               ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default

        End Try


    End Sub

#End Region '--- End of イベント

   
#Region " 'オーバーライドメソッド "

    Protected Overrides Sub subOvrAddHandler()
        'イベントハンドラを追加する

        Try
            ' Attached here rather than with Handles, so the checkbox reacts only after the base
            ' form calls this override.
            AddHandler chkContinue.CheckedChanged, AddressOf chkContinue_CheckedChanged
        Catch ctEx As clsShard.ThrowException
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub  'subOvrAddHandler()---------------------------

    Protected Overrides Sub subOvrInitBefore()
        '画面の表示スタイルで一番先に行われる処理
        'Prop で行う
        Try
            '画面表示リストは共通を使わない
            spdList.Visible = False

            ' With no key array the mode defaults to sel. Otherwise element 0 is taken as the
            ' mode, and an empty array raises an index error that is wrapped below.
            uscRyoriSel.Prp_RyoriSelMode = If(IsNothing(pro_srtPrmkey.prm_ary_key), clsEnum.e_ryo_sel_mode.sel, pro_srtPrmkey.prm_ary_key(0))
            pri_ryo_sel_mode_sv = uscRyoriSel.Prp_RyoriSelMode
            ' The checkbox appears only in continuous mode, so the resize logic cannot run
            ' otherwise.
            chkContinue.Visible = pri_blnContinueMode

            'バックキー用キー変数をクリア
            pro_srtPrmkey.prm_ary_key = Nothing

            ' The key reaches the control with prm_ary_key already cleared, so the mode value is
            ' not passed on.
            uscRyoriSel.subSetInit(pro_srtPrmkey, 0, 0, False)


        Catch ctEx As clsShard.ThrowException
            ' Adds this method to the exception's route and rethrows, leaving the display to the
            ' caller.
            ctEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try


    End Sub
#End Region '--- End of　オーバーライドメソッド

End Class
