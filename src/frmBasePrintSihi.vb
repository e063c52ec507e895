''' <summary>
''' A print-condition form that gathers a school, a date or date range, checked branch numbers, a
''' kind radio button (yotei or jisseki) and a from–to item combo, and gives derived print forms
''' getters for each value. When the date control's button is clicked, a search key is built from
''' the school, a normalised date string, the first branch kind and pri_intKonKind; when a result is
''' selected, the school, branch and date come back from that key's select_inf. subOvrInitBefore
''' fills every control from pro_srtPrmkey after the base setup. The visibility properties re-run
''' subCtrlDisp, which moves the combo and resizes the panel. Input checking runs the base check
''' first, then the combo checks.
''' </summary>
Public Class frmBasePrintSihi
    Inherits ComCalLib.frmBasePrintItem


#Region "変数定義エリア"

    ''' <summary>
    ''' Values match uscRdoShurui's button index; both the radio event and fncGetShurui turn them
    ''' into clsEnum.e_kon_kind.
    ''' </summary>
    Protected Enum c_idx_shurui
        yti = 0     '予定献立を示すインデックス
        jsk = 1     '実績献立を示すインデックス
    End Enum

    Private Const pri_conPnlCtrlIntvl As Integer = 55

    '学校コンボ
    Private Const pri_cmbSchool_Y As Integer = 75

    'パネル１
    Private Const pri_pnlCtrl1_Y As Integer = 120
    Private Const pri_pnlCtrl1_H As Integer = 255

    '食品群コンボ
    Private Const pri_cmbFromTo_Y As Integer = 215

    ''' <summary>
    ''' Kind passed as the last key field when the date button is clicked; it is seeded from
    ''' pro_srtPrmkey at init and then follows the radio event.
    ''' </summary>
    Private pri_intKonKind As clsEnum.e_kon_kind

    ''' <summary>
    ''' Used by the DefaultValue attributes below; the constructor sets both properties to True to
    ''' match them.
    ''' </summary>
    Private Const pri_conVisibleHchGrp As Boolean = True
    Private Const pri_conVisibleKonKind As Boolean = True
#End Region

#Region "プロパティ定義エリア"
    Private _Prp_VisibleHchGrp As Boolean
    <System.ComponentModel.Description("発注グループの表示状態を取得・設定します。"), _
    System.ComponentModel.DefaultValue(pri_conVisibleHchGrp)> _
    Public Property Prp_VisibleHchGrp() As Boolean
        Get
            Return _Prp_VisibleHchGrp
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleHchGrp = Value
            ' Every assignment re-runs the layout, even when the value does not change.
            subCtrlDisp()
        End Set
    End Property

    Private _Prp_VisibleKonKind As Boolean
    <System.ComponentModel.Description("種類の表示状態を取得・設定します。"), _
    System.ComponentModel.DefaultValue(pri_conVisibleKonKind)> _
    Public Property Prp_VisibleKonKind() As Boolean
        Get
            Return _Prp_VisibleKonKind
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleKonKind = Value
            ' subCtrlDisp reads this flag to decide whether the kind row takes space.
            subCtrlDisp()
        End Set
    End Property
#End Region

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' Set through the properties after InitializeComponent, so subCtrlDisp only runs once the
        ' controls it moves exist; before that call they are still Nothing.
        Prp_VisibleHchGrp = True
        Prp_VisibleKonKind = True
    End Sub

#Region "イベント処理エリア"

#Region "**********入力部品（日付）イベント処理**********"
    Private Sub uscDate_evtBtnClick( _
                  ByVal fromTo As clsEnum.e_from_to, _
                  ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.evtBtnClick

        ' prmkey is ByRef, so the key filled below goes back to uscDate for its search.
        Try
            Dim strDate As String = ""
            If fromTo = clsEnum.e_from_to.date_from Then
                ' In month mode only year and month count, so "01" is added to give a full
                ' yyyyMMdd string, for example yyyyMM01.
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    strDate = uscDate.Prp_FromDate.ToString("yyyyMMdd")
                Else
                    strDate = uscDate.Prp_FromDate.ToString("yyyyMM") & "01"
                End If
            Else
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    strDate = uscDate.Prp_ToDate.ToString("yyyyMMdd")
                Else
                    strDate = uscDate.Prp_ToDate.ToString("yyyyMM") & "01"
                End If
            End If

            '戻り値設定
            prmkey.subSetKey(Nothing, _
                             CStr(uscSchoolCmb.Prp_SelectedValue), _
                             strDate, _
                             Nothing, _
                             Nothing, _
                             uscEdaChk.fncGetFisrtEdaKbn(), _
                             Nothing, _
                             pri_intKonKind)

        Catch ex As clsShard.ThrowException
            ' A ThrowException already names the class and method where it was raised; it is shown
            ' here under the form's title.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, Windows.Forms.MessageBoxIcon.Error)
        Catch ex As Exception
            ' Any other exception is wrapped so that the message names this handler as its
            ' location.
            Dim ex2 As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            ex2.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error, so the cursor never stays in a busy state.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reads select_inf by position: 0 is the school, 3 the branch kind and 4 the date.
    ''' </summary>
    Private Sub uscDate_evtSelected( _
                    ByVal fromTo As clsEnum.e_from_to, _
                    ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.evtSelected
        Try
            '学校
            uscSchoolCmb.Prp_SelectedValue = prmkey.select_inf(0)

            uscEdaChk.subCheckedEdaKbn(prmkey.select_inf(3))

            '報告日
            Dim tmpDate As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)
            ' The date is reformatted with fncSetYmdSlash and then written only to the end (from
            ' or to) that raised the event.
            If fromTo = clsEnum.e_from_to.date_from Then
                uscDate.Prp_FromDate = tmpDate
            Else
                uscDate.Prp_ToDate = tmpDate
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, Windows.Forms.MessageBoxIcon.Error)
        Catch ex As Exception
            Dim ex2 As New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            ex2.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, Windows.Forms.MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

    '種類＜校正画面切替＞ラジオボタン　クリック処理
    Private Sub uscRdoShurui_CheckedChanged(ByVal prm_Index As Integer) Handles uscRdoShurui.evtCheckedChanged
        ' Index 0 means yotei; every other index, including an unexpected one, is treated as
        ' jisseki.
        If prm_Index = c_idx_shurui.yti Then
            pri_intKonKind = clsEnum.e_kon_kind.yotei
        Else
            pri_intKonKind = clsEnum.e_kon_kind.jisseki
        End If
    End Sub

    '問題13、元の入力条件を表示させるため、CmbFromToに背景色を上書き　2013/08/27
    Protected Overrides Sub subOvrInitBefore()

        Try
            ' The base setup runs first; then each control and the kind are restored from
            ' pro_srtPrmkey.
            MyBase.subOvrInitBefore()

            '検索処理実行時
            uscSchoolCmb.subSetInit(pro_srtPrmkey)
            uscDate.subSetInit(pro_srtPrmkey)
            uscFromToCmb.subSetInit(pro_srtPrmkey)
            uscEdaChk.subSetInit(pro_srtPrmkey)
            ' Taken from the key directly, so the kind is correct even if the radio event does not
            ' fire during init.
            pri_intKonKind = pro_srtPrmkey.kon_kind

            'ADD 2013/08/01 パラメータを表示するでBackColorの設定を追加
            uscFromToCmb.subSetBackColor(BackColor)

        Catch ex As clsShard.ThrowException
            ' Adds this method to the exception's route and rethrows it unchanged; Throw keeps the
            ' original stack.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Non-ThrowException errors are wrapped so callers handle a single exception type.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub


#End Region

#Region "メソッド定義エリア"

#End Region

#Region "関数定義エリア"
    ''' <summary>
    ''' コントロールの表示・非表示等を行う
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub subCtrlDisp()
        '種類
        If Prp_VisibleKonKind = True Then
            ' With the kind row shown, the combo sits at Y 215 and the panel is 255 high.
            uscRdoShurui.Visible = True
            uscFromToCmb.subMoveCtlVcl(pri_cmbFromTo_Y)
            pnlCtrl1.Size = New Drawing.Size(pnlCtrl1.Width, pri_pnlCtrl1_H)
        Else
            ' With the kind row hidden, the combo moves up by 55 to Y 160 and the panel shrinks to
            ' 200, closing the gap.
            uscRdoShurui.Visible = False
            uscFromToCmb.subMoveCtlVcl(pri_cmbFromTo_Y - 55)
            pnlCtrl1.Size = New Drawing.Size(pnlCtrl1.Width, pri_pnlCtrl1_H - 55)
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the base check and both combo checks pass.
    ''' </summary>
    Protected Overrides Function fncOvrChkInputData() As Boolean

        Dim boolOK As Boolean = False

        Dim boolRet As Boolean = MyBase.fncOvrChkInputData()
        If boolRet = False Then
            ' Exit Function returns the function's implicit value, which is False here.
            Exit Function
        End If

        '検索模様
        If uscFromToCmb.fncChkItemCount(pro_strGmnNm) = False Or _
                uscFromToCmb.fncChkInputData(pro_strGmnNm) = False Then
            uscFromToCmb.Focus()
            Exit Function
        End If

        boolOK = True
        Return boolOK

    End Function

    ''' <summary>
    ''' 校番を返却する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncGetSchoolNo() As Integer
        ' The selected value is converted implicitly to Integer.
        Return uscSchoolCmb.Prp_SelectedValue
    End Function

    ''' <summary>
    ''' 校名を返却する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncGetSchoolNm() As String
        Return fncGetCutNo(uscSchoolCmb.fncGetSelectedText).Trim
    End Function

    ''' <summary>
    ''' チェックされている枝番を取得します。
    ''' </summary>
    ''' <returns>チェックされている枝番の配列</returns>
    ''' <remarks></remarks>
    Protected Function fncGetEdaNo() As Integer()

        Dim intEdaNoArr() As Integer

        'チェックされている枝番を取得します。
        intEdaNoArr = uscEdaChk.fncGetCheckedEdaKbn(True, pro_strGmnNm)
        ' No branch checked: focus moves to the branch control and a UserException with an empty
        ' message and a warning icon is thrown, so callers must catch it.
        If intEdaNoArr.Length = 0 Then
            uscEdaChk.Focus()
            Throw New UserException("", MessageBoxIcon.Warning)
        End If
        Return intEdaNoArr

    End Function

    ''' <summary>
    ''' チェックされている枝番名を取得します。
    ''' </summary>
    ''' <returns>チェックされている枝番名の配列</returns>
    ''' <remarks></remarks>
    Protected Function fncGetEdaNm() As String()
        Return uscEdaChk.fncGetCheckedEdaNm(True, Me.Text)
    End Function

    Protected Function fncGetDateS() As String
        ' The date string uses the picker's current format, day or month.
        Return fncGetDateString(uscDate.Prp_FromDate, uscDate.Prp_FmtYmd)
    End Function

    Protected Function fncGetDateE() As String
        ' When the to-date is hidden, an empty string is returned, so callers treat the range as a
        ' single date.
        If uscDate.Prp_VisibleTo = True Then
            Return fncGetDateString(uscDate.Prp_ToDate, uscDate.Prp_FmtYmd)
        Else
            Return ""
        End If
    End Function

    Protected Function fncGetShuruiNm() As String
        Return uscRdoShurui.fncGetBtnSelectedTitle
    End Function


    Protected Function fncGetShurui() As clsEnum.e_kon_kind
        ' -1 is a sentinel for "no button selected", since neither Case then matches.
        Dim int_shurui As clsEnum.e_kon_kind = CType(-1, clsEnum.e_kon_kind)

        Select Case uscRdoShurui.Prp_BtnSelectedIdx
            Case c_idx_shurui.yti
                int_shurui = clsEnum.e_kon_kind.yotei
            Case c_idx_shurui.jsk
                int_shurui = clsEnum.e_kon_kind.jisseki
        End Select

        Return int_shurui
    End Function

    ''' <summary>
    ''' 献立作成項目コード ＦＲＯＭを取得する
    ''' </summary>
    Protected Function fncGetXXXCdS() As Integer
        ' -1 means the combo is disabled; callers get no code in that case.
        fncGetXXXCdS = -1
        If uscFromToCmb.Enabled = True Then fncGetXXXCdS = uscFromToCmb.Prp_SelectedValueF
    End Function
    ''' <summary>
    ''' 献立作成項目名 ＦＲＯＭを取得する
    ''' </summary>
    Protected Function fncGetXXXNmS() As String
        ' An empty name pairs with the -1 code when the combo is disabled.
        fncGetXXXNmS = ""
        If uscFromToCmb.Enabled = True Then fncGetXXXNmS = uscFromToCmb.fncGetSelectedTextF()
    End Function

    ''' <summary>
    ''' 献立作成項目コード ＴＯを取得する
    ''' </summary>
    Protected Function fncGetXXXCdE() As Integer
        ' Same rule as the FROM code: -1 when the combo is disabled.
        fncGetXXXCdE = -1
        If uscFromToCmb.Enabled = True Then fncGetXXXCdE = uscFromToCmb.Prp_SelectedValueT
    End Function
    ''' <summary>
    ''' 献立作成項目名 ＴＯを取得する
    ''' </summary>
    Protected Function fncGetXXXNmE() As String
        ' Empty when the combo is disabled, like the FROM name.
        fncGetXXXNmE = ""
        If uscFromToCmb.Enabled = True Then fncGetXXXNmE = uscFromToCmb.fncGetSelectedTextT()
    End Function

#End Region

End Class
