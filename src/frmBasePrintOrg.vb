' Provides a base print form: a derived form supplies input checks and print data, and this class
' drives preview, print, Excel or CSV output on a BackgroundWorker with a progress panel and an
' abort button. A click passes through fncOvrChkInputData and, for file output, a save dialog,
' then reaches subOvrMakePrintData via subPrintMain. The print object must be registered with
' subSetClsPrint before subPrintThreadStart, because DoWork calls its subPrintThread on the worker
' thread and RunWorkerCompleted calls its subOutput on the UI thread. pri_blnAbort is shared by
' the abort button, both error handlers and fncCheckAbort, and decides whether output is produced.
Imports System.ComponentModel

Public Class frmBasePrintOrg

#Region "定数、変数"

#Region "定数宣言"

    ''' <summary>
    ''' Initial visibility for the four optional areas; the constructor applies them and the
    ''' DefaultValue attributes reuse them.
    ''' </summary>
    Private Const pri_conVisiblePrgrsBar As Boolean = False
    Private Const pri_conVisibleBtnExcel As Boolean = True
    Private Const pri_conVisibleBtnCsv As Boolean = False
    Private Const pri_conVisibleChkDatePrint As Boolean = False

#End Region

#Region "変数宣言"
    Protected pro_clsDb As New clsDbMain
    Protected pro_clsCom As New clsCommon
    Protected pro_clsDate As New clsDate

    ''' <summary>初期Y座標を設定します。</summary>
    Protected pro_intInitY As Integer = 30
    ''' <summary>コントロール間隔左を設定します。</summary>
    Protected pro_intMargin As Integer = 20
    ''' <summary>コントロール間隔Y座標を設定します。</summary>
    Protected pro_intCtrlInterval As Integer = 55

    ''' <summary>出力ファイルを設定します。</summary>
    Public pub_strOutputFile As String

    ''' <summary>初期Excelファイル名を設定します。</summary>
    Public pub_strInitExcelNm As String

    ''' <summary>
    ''' Print object shared by DoWork and RunWorkerCompleted; it must be set before the worker
    ''' starts.
    ''' </summary>
    Private pri_clsPrint As clsBasePrint
    ''' <summary>
    ''' Raised by the abort button and by either subErrorProc overload; cleared at the start of each
    ''' DoWork run.
    ''' </summary>
    Private pri_blnAbort As Boolean
    ''' <summary>
    ''' Maps each top-level control to its Enabled value before subCtrlAllDisabled, so
    ''' subCtrlAllEnabled can restore it.
    ''' </summary>
    Private pri_CtrlStatusList As New Hashtable

    Private _Prp_VisiblePrgrsBar As Boolean
    Private _Prp_VisibleBtnExcel As Boolean
    Private _Prp_VisibleBtnCsv As Boolean
    Private _Prp_VisibleChkDatePrint As Boolean

#End Region

#End Region

#Region "プロパティ設定"

    <DefaultValue(pri_conVisiblePrgrsBar)> _
    <Description("プログレスバー領域の表示状態を取得・設定します。")> _
    Private Property Prp_VisiblePrgrsBar() As Boolean
        Get
            Return _Prp_VisiblePrgrsBar
        End Get
        Set(ByVal value As Boolean)
            ' Refresh as well as Invalidate so the progress area appears or disappears at once,
            ' even while the UI thread stays busy.
            uscPrintProgress.Visible = value
            _Prp_VisiblePrgrsBar = value
            Me.Invalidate()
            Me.Refresh()
        End Set
    End Property

    <DefaultValue(pri_conVisibleBtnExcel)> _
    <Description("Excel出力ボタン領域の表示状態を取得・設定します。")> _
    Public Property Prp_VisibleBtnExcel() As Boolean
        Get
            Return _Prp_VisibleBtnExcel
        End Get
        Set(ByVal value As Boolean)
            btnExcelOut.Visible = value
            _Prp_VisibleBtnExcel = value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(pri_conVisibleBtnCsv)> _
    <Description("CSV出力ボタン領域の表示状態を取得・設定します。")> _
    Public Property Prp_VisibleBtnCsv() As Boolean
        Get
            Return _Prp_VisibleBtnCsv
        End Get
        Set(ByVal value As Boolean)
            btnCsvOut.Visible = value
            _Prp_VisibleBtnCsv = value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(pri_conVisibleChkDatePrint)> _
    <Description("印刷日時印字の表示状態を取得・設定します。")> _
    Public Property Prp_VisibleChkDatePrint() As Boolean
        Get
            Return _Prp_VisibleChkDatePrint
        End Get
        Set(ByVal value As Boolean)
            chkPrintDate.Visible = value
            _Prp_VisibleChkDatePrint = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "イベントプロシージャ"

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Prp_VisiblePrgrsBar = pri_conVisiblePrgrsBar
        ' Applied after InitializeComponent so the buttons and check box these setters touch
        ' already exist.
        Me.Prp_VisibleBtnExcel = pri_conVisibleBtnExcel
        Me.Prp_VisibleBtnCsv = pri_conVisibleBtnCsv
        Me.Prp_VisibleChkDatePrint = pri_conVisibleChkDatePrint
    End Sub

    ''' <summary>
    ''' フォームクロースイベント処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub frmConvertSchool_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused for as long as btnEnd is disabled; subCtrlAllDisabled disables it
        ' when it sits directly in Me.Controls.
        If btnEnd.Enabled = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shared by all four action buttons; the sender name picks the print kind.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click, btnExcelOut.Click, btnCsvOut.Click, btnPreview.Click

        Try

            Dim clsCom As New clsCommon

            ' A derived form can stop the action here before any flag or cursor changes.
            If Me.fncOvrChkInputData() = False Then
                Exit Sub
            End If

            ' The flag and wait cursor are reset by RunWorkerCompleted or by the dialog-cancel
            ' branch below.
            pro_blnExecFlg = True
            Me.Cursor = Cursors.WaitCursor

            Select Case pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn)
                Case "btnPrint"    ''印刷ボタン押下時 
                    Call subPrintMain(clsEnum.e_print_kind.print)
                Case "btnPreview"    ''画面確認ボタン押下時 
                    Call subPrintMain(clsEnum.e_print_kind.preview)
                Case "btnExcelOut", "btnCsvOut"    ''出力ボタン押下時 

                    Dim e_print_kind As clsEnum.e_print_kind

                    If pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn) = "btnExcelOut" Then
                        e_print_kind = clsEnum.e_print_kind.excel_out
                    ElseIf pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn) = "btnCsvOut" Then
                        e_print_kind = clsEnum.e_print_kind.csv_out
                    End If

                    With saveFileDialog

                        .FileName = pub_strInitExcelNm
                        If e_print_kind = clsEnum.e_print_kind.excel_out Then
                            .Filter = "Excel ブック(*.xls)|*.xls"
                            .Title = "Excel ファイルの保存先を設定します。"
                        ElseIf e_print_kind = clsEnum.e_print_kind.csv_out Then
                            .Filter = "CSV(カンマ区切り)(*.csv)|*.csv"
                            .Title = "CSV ファイルの保存先を設定します。"
                        End If

                        Dim dgsResult As DialogResult

                        Try
                            ' Opens the dialog in the folder of the last output file; with no
                            ' earlier file the folder test fails and the default display path is
                            ' used.
                            If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(pub_strOutputFile)) Then
                                .InitialDirectory = System.IO.Path.GetDirectoryName(pub_strOutputFile)
                            Else
                                .InitialDirectory = clsCom.fncGetDefaltDispPath(clsEnum.e_defaltpath.dsp)
                            End If

                            dgsResult = .ShowDialog
                        Catch ex As Exception
                            ' If building the folder raised an exception, the dialog is shown
                            ' again with no initial folder.
                            .InitialDirectory = ""
                            dgsResult = .ShowDialog
                        End Try

                        If dgsResult = Windows.Forms.DialogResult.OK Then
                            ' Kept so the next save dialog starts in the same folder.
                            pub_strOutputFile = .FileName
                            Call subPrintMain(e_print_kind)
                        Else
                            Me.Cursor = Cursors.Default
                        End If
                    End With
            End Select

        Catch exTrn As clsShard.ThrowException
            ''例外処理の実行
            Call subErrorProc(exTrn)
        Catch ex As Exception
            ''例外処理の実行
            Call subErrorProc(ex)
        End Try

    End Sub

    ''' <summary>
    ''' 印字処理開始処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub bgwPrint_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwPrint.DoWork
        Try

            ' Any abort left over from an earlier run is discarded before work starts.
            pri_blnAbort = False
            pri_clsPrint.subPrintThread()

            ' Setting e.Cancel marks the run as cancelled; RunWorkerCompleted still tests
            ' fncCheckAbort itself.
            If fncCheckAbort() Then
                e.Cancel = True
            End If

        Catch exTrn As clsShard.ThrowException
            ''例外処理の実行
            Me.Invoke(New Action(Of clsShard.ThrowException)(AddressOf subErrorProc), exTrn)
        Catch ex As Exception
            ''例外処理の実行
            Me.Invoke(New Action(Of Exception)(AddressOf subErrorProc), ex)
        End Try

    End Sub

    Private Sub bgwPrint_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwPrint.RunWorkerCompleted
        Try
            ' Output runs only when neither the abort button nor an error set the abort state
            ' during the run.
            If fncCheckAbort() = False Then
                pri_clsPrint.subOutput()
            End If
        Catch exTrn As clsShard.ThrowException
            ''例外処理の実行
            Call subErrorProc(exTrn)
        Catch ex As Exception
            ''例外処理の実行
            Call subErrorProc(ex)
        Finally
            ' Runs on success, abort or error, returning the form to its idle state.
            subCtrlAllEnabled()
            subPrgrsBarEnd()
            Me.Cursor = Cursors.Default
            pro_blnExecFlg = False
        End Try
    End Sub

    Private Sub bgwPrint_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwPrint.ProgressChanged
        ' The percentage passed to ReportProgress is ignored; each report moves the bar by one
        ' step.
        uscPrintProgress.subCountUp()
    End Sub

    ''' <summary>
    ''' 中止ボタン押下処理
    ''' </summary>
    Private Sub subBtnAbort_Click() Handles uscPrintProgress.evtBtnAbort_Click
        ' The flag lets fncCheckAbort see the abort even where CancellationPending is not checked.
        pri_blnAbort = True
        bgwPrint.CancelAsync()
    End Sub

#End Region

#Region "処理"

    ''' <summary>
    ''' オーバーライドして、各処理を実行する直前に行う初期処理を追加してください。
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Try
            MyBase.subOvrInitBefore()
            ' The form stays disabled during setup; the Finally block re-enables it even when
            ' setup fails.
            Me.Enabled = False
            pro_clsCom.subSetIconBtn(btnExcelOut, My.Resources.excel, 3)
            pro_clsCom.subSetIconBtn(btnPrint, My.Resources.print, 3)
            pro_clsCom.subSetIconBtn(btnPreview, My.Resources.pre, 3)
            Call Me.uscPrintSelect.subSetInit(pro_srtPrmkey)
            ' Needed before subPrgrsBarCountUp and the abort button can work; otherwise
            ' ReportProgress and CancelAsync throw InvalidOperationException.
            bgwPrint.WorkerReportsProgress = True
            bgwPrint.WorkerSupportsCancellation = True
        Catch exTrn As clsShard.ThrowException
            ' Adds this class and method to the exception's route and rethrows it; other
            ' exceptions are wrapped with the same details.
            exTrn.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' オーバーライドして、各処理を実行する直前に行う入力チェック処理を追加してください。
    ''' </summary>
    Protected Overridable Function fncOvrChkInputData() As Boolean
        ' The base form accepts any input; derived forms return False to block the action.
        Return True
    End Function

    ''' <summary>
    ''' オーバーライドして、印刷処理を実施するための前処理、印刷データを作成を追加してください。
    ''' </summary>
    ''' <param name="prm_printKind">プレビュー・印刷・EXCEL出力・CSV出力のうち、どの処理を行うのか</param>
    Protected Overridable Sub subOvrMakePrintData(ByVal prm_printKind As clsEnum.e_print_kind)

    End Sub

    ''' <summary>
    ''' 印刷ボタンクリック処理
    ''' </summary>
    ''' <param name="prm_printKind">印刷ボタンの種類</param>
    Private Sub subPrintMain(ByVal prm_printKind As clsEnum.e_print_kind)
        Try

            ' The derived form builds data here and, for threaded work, is expected to call
            ' subSetClsPrint and subPrintThreadStart.
            subOvrMakePrintData(prm_printKind)

        Catch exTrn As clsShard.ThrowException
            exTrn.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 渡されたコントロール群を、渡された順番に、渡されたマージンで整列します。
    ''' すべてのコントロールのTabIndexは、配列の番号順になります。
    ''' </summary>
    ''' <param name="prm_intMargin">マージン</param>
    ''' <param name="prm_ctlPrmCtl">整列するコントロール群</param>
    Protected Sub subSortCtl(ByVal prm_intMargin As Integer, ByVal ParamArray prm_ctlPrmCtl() As Windows.Forms.Control)
        ' Stacks the controls top to bottom while keeping each X. With pro_intInitY 30, margin 20
        ' and heights 25 and 40, they sit at Y 30 and 75, and a third at 135. An empty array
        ' changes nothing.
        Dim intY As Integer = pro_intInitY
        For i As Integer = 0 To 0 + prm_ctlPrmCtl.Length - 1
            prm_ctlPrmCtl(i).Location = New Point(prm_ctlPrmCtl(i).Location.X, intY)
            prm_ctlPrmCtl(i).Visible = True
            ' Tab order follows the array order, starting at 0.
            prm_ctlPrmCtl(i).TabIndex = i
            intY = intY + prm_ctlPrmCtl(i).Height + prm_intMargin
        Next
    End Sub

#Region "基底クラスからプロパティをもらう必要がある時に使用します(各印刷クラス作成時)"

    Public Function fncGetClsDb() As clsDbMain
        Return pro_clsDb
    End Function
    Public Function fncGetPrmkey() As clsShard.srtPrmKey
        Return pro_srtPrmkey
    End Function
    Public Function fncGetYoushi() As Drawing.Printing.PaperKind
        ' The selector's value is cast straight to a PaperKind.
        Return CType(Me.uscPrintSelect.fncGetYoushi(), Drawing.Printing.PaperKind)
    End Function
    Public Function fncGetScale() As Integer
        Return Me.uscPrintSelect.fncGetScale()
    End Function

    Public Function fncGetDatePrintChk() As Boolean
        Return chkPrintDate.Checked
    End Function
#End Region

#Region "画面項目からデータを取得します。"

    ''' <summary>
    ''' 日付の区分に応じた形に整形された年月日を取得します。
    ''' </summary>
    ''' <param name="prm_date">日付</param>
    ''' <param name="prm_ymd_kind">年月日の区分</param>
    ''' <returns>整形された年月日</returns>
    Protected Function fncGetDateString(ByVal prm_date As DateTime, ByVal prm_ymd_kind As clsEnum.e_ymd_kind) As String

        Dim strFarmat As String

        ' Any kind other than these three gives an empty string; each one formats the date's
        ' calendar year with no adjustment, as 8, 6 or 4 digits.
        Select Case prm_ymd_kind
            Case clsEnum.e_ymd_kind.nendo_gesshi_nichi
                strFarmat = "yyyyMMdd"
            Case clsEnum.e_ymd_kind.nendo_gesshi
                strFarmat = "yyyyMM"
            Case clsEnum.e_ymd_kind.nendo
                strFarmat = "yyyy"
            Case Else
                strFarmat = ""
        End Select

        Dim strReturn As String
        strReturn = ""

        If strFarmat <> "" Then
            strReturn = prm_date.ToString(strFarmat)
        End If

        Return strReturn

    End Function

#End Region

#Region "印刷処理を開始します。"

    ''' <summary>
    ''' 印刷処理を開始します。
    ''' </summary>
    Public Sub subPrintThreadStart()
        ' Throws if the worker is already running, so only one print runs at a time.
        bgwPrint.RunWorkerAsync()
    End Sub

#End Region

#Region "プログレスバーに関しての処理を行います。"

    ''' <summary>
    ''' プログレスバーの初期間設定を行います。
    ''' </summary>
    Public Sub subPrgrsBarStart(ByVal prm_strMsg As String, ByVal prm_intMax As Integer, Optional ByVal prm_intMin As Integer = 0)
        uscPrintProgress.subSetInit(prm_strMsg, prm_intMax, prm_intMin)
        ' The setter refreshes at once so the panel shows before the work starts.
        Prp_VisiblePrgrsBar = True
    End Sub

    ''' <summary>
    ''' プログレスバーの最大値を再設定します。
    ''' </summary>
    Public Sub subPrgrsBarSetMaxValue(ByVal prm_intMax As Integer)
        uscPrintProgress.subPrgrsBarSetMaxValue(prm_intMax)
    End Sub

    ''' <summary>
    ''' 現在のプログレスバーの値を更新します。
    ''' </summary>
    Public Sub subPrgrsBarCountUp()
        ' Safe to call from the worker thread; the change reaches ProgressChanged on the UI
        ' thread.
        bgwPrint.ReportProgress(10)
    End Sub

    ''' <summary>
    ''' 中止が押下されているかを返します。
    ''' </summary>
    Public Function fncCheckAbort() As Boolean
        Dim auto_abort_flg As Boolean = False
        ' True if either the worker was asked to cancel or the abort flag was raised.
        If bgwPrint.CancellationPending = True Or pri_blnAbort = True Then
            auto_abort_flg = True
        End If
        Return auto_abort_flg
    End Function

#End Region

#Region "印刷クラスを設定します。"

    ''' <summary>
    ''' スレッドがDoWorkとRunWorkerCompletedのスレッドがズレる為、事前に設定を行います。
    ''' </summary>
    Public Sub subSetClsPrint(ByVal prm_clsPrint As clsBasePrint)
        ' Setting this on the UI thread before the worker starts lets DoWork and
        ' RunWorkerCompleted, which run on different threads, use the same object.
        pri_clsPrint = prm_clsPrint
    End Sub

#End Region

#Region "印刷終了時に行う処理 DoWorkCompleted："

    ''' <summary>
    ''' 印刷処理が完了した場合終了時の各状態に戻します。
    ''' </summary>
    Private Sub subPrgrsBarEnd()
        uscPrintProgress.subEnd()
        Prp_VisiblePrgrsBar = False
    End Sub

#End Region

#Region "コントロールのコントロール"

    ''' <summary>
    ''' プログレスバー以外のすべてのコントロールを非活性にします。
    ''' </summary>
    Public Sub subCtrlAllDisabled()
        ' Cleared first, so Hashtable.Add never meets a duplicate key. Only direct children of the
        ' form are recorded.
        pri_CtrlStatusList.Clear()
        For Each ctrl As Control In Me.Controls
            pri_CtrlStatusList.Add(ctrl, ctrl.Enabled)
            ctrl.Enabled = False
        Next
        ' The progress panel stays enabled so its abort button still works.
        uscPrintProgress.Enabled = True
    End Sub

    ''' <summary>
    ''' 非活性にしたコントロールの状態を元に戻します。
    ''' </summary>
    Private Sub subCtrlAllEnabled()
        For Each ctrl As Control In pri_CtrlStatusList.Keys
            ' The stored Boolean is turned into text and parsed back; controls never recorded stay
            ' as they are.
            ctrl.Enabled = Boolean.Parse(pri_CtrlStatusList.Item(ctrl))
        Next
        pri_CtrlStatusList.Clear()
        ' The progress panel is disabled even if subCtrlAllDisabled was never called.
        uscPrintProgress.Enabled = False
    End Sub

#End Region

#Region "EXCEL作成用文字列操作"

    ''' <summary>
    ''' Excelのシート名に使用できない先頭3文字を取り除いた文字列を返します。
    ''' </summary>
    ''' <param name="prm_Data">切断したい文字列</param>
    ''' <returns>切断後の文字列</returns>
    Protected Function fncGetCutNo(ByVal prm_Data As String) As String
        Const CUT_NO As Integer = 3
        ' Drops the first three characters: "ABCDEF" gives "DEF", a three-character string gives
        ' an empty one, and a shorter string throws ArgumentOutOfRangeException.
        Return prm_Data.Substring(CUT_NO, prm_Data.Length - CUT_NO)
    End Function

#End Region

#Region "プロセス到達時の例外処理"

    ''' <summary>
    ''' 例外が発生した時の処理を行います（ThrowException型）
    ''' </summary>
    ''' <param name="ex">例外クラス</param>
    Private Sub subErrorProc(ByVal ex As clsShard.ThrowException)

        ' Matching uses the full type name of the innermost exception, so the case label must
        ' include the namespace.
        Dim typeException As String = ex.GetBaseException.GetType.ToString

        Select Case typeException

            Case "ComCalLib.UserException"

                Dim exSub As UserException = CType(ex.GetBaseException, UserException)
                Dim errIcon As MessageBoxIcon = exSub.fncGetIcon()
                Dim errCode As Integer = exSub.fncGetCode()

            Case Else

                ''その他の例外が発生した場合
                ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")

        End Select
        Me.Cursor = Cursors.Default
        ' Marks the run as aborted so a running or finishing print skips subOutput.
        pri_blnAbort = True
    End Sub

    ''' <summary>
    ''' 例外が発生した時の処理を行います（Exception型）
    ''' </summary>
    ''' <param name="ex">例外クラス</param>
    Private Sub subErrorProc(ByVal ex As Exception)
        ' Wraps the plain exception with this method's class and name so it uses the same message
        ' display.
        Dim exTrn As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        ''その他の例外が発生した場合
        exTrn.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        pri_blnAbort = True
    End Sub

#End Region

    ''' <summary>
    ''' 印刷中フラグを取得します。
    ''' </summary>
    Protected Function fncBgwGetBusy() As Boolean
        ' IsBusy is already False by the time RunWorkerCompleted runs.
        Return bgwPrint.IsBusy
    End Function

#Region "uscPrintSelect"

    ''' <summary>
    ''' 補正倍率を設定します。
    ''' </summary>
    ''' <param name="prm_intBairitsuA4">A4用紙倍率</param>
    ''' <param name="prm_intBairitsuA3">A3用紙倍率</param>
    ''' <param name="prm_intBairitsuB4">B4用紙倍率</param>
    Protected Sub subSetYoushiBairitsu(Optional ByVal prm_intBairitsuA4 As Integer = -1, Optional ByVal prm_intBairitsuA3 As Integer = -1, Optional ByVal prm_intBairitsuB4 As Integer = -1)
        ' Omitted sizes are passed on as -1; uscPrintSelect decides what that means.
        Me.uscPrintSelect.subSetYoushiBairitsu(prm_intBairitsuA4, prm_intBairitsuA3, prm_intBairitsuB4)
    End Sub

    ''' <summary>
    ''' 用紙を選択します。
    ''' </summary>
    ''' <param name="prm_intYoushi">選択する用紙</param>
    Protected Sub subSelectYoushi(ByVal prm_intYoushi As clsEnum.e_youshi)
        Me.uscPrintSelect.subSelectYoushi(prm_intYoushi)
    End Sub

    ''' <summary>
    ''' 用紙選択・倍率設定を初期化します。
    ''' </summary>
    Protected Sub subInitYoushi()
        ' Uses the same call as subOvrInitBefore, resetting the selection to its starting state.
        Me.uscPrintSelect.subSetInit(pro_srtPrmkey)
    End Sub

#End Region

#End Region

End Class
