' A base form for order print screens that collects the print conditions: checked facilities and
' branch numbers, a from/to date, a from/to vendor range and an aggregate checkbox.
' subOvrInitBefore sets up the facility, date, vendor and branch controls from pro_srtPrmkey, and
' fncOvrChkInputData adds vendor range checks after the base validation. The date control's button
' event builds a search key from the first checked facility and branch, the current date and
' pro_intKonKind. Its selection event writes a chosen key back into the checklists and the date.
' Derived forms read the conditions through the protected fncGet functions, which throw a
' UserException when no facility or branch is checked, and return -1 or an empty string when the
' vendor combo is disabled or the To date is hidden.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.ComponentModel
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard

Public Class frmBasePrintHacchu
#Region "定数エリア"
    '表示するコントロールのY座標
    '下に表示ののに比べ開始Y座標が大きくなるので定数をセットしている
    Private Const pri_conPnlCtrlIntvl As Integer = 55

    Private Const pri_cmbSchool_Y As Integer = 75
    Private Const pri_pnlCtrl1_Y As Integer = 125
    Private Const pri_pnlCtrl1_H As Integer = 149
    ''' <summary>
    ''' Evaluates to 343, an offset of 128 added to a base Y of 215.
    ''' </summary>
    Private Const pri_cmbGyousya_Y As Integer = 215 + 128
#End Region '************************************************************************

#Region "変数エリア"
    '予定の場合pro_intKonKind=1　実績（履歴なし）の場合pro_intKonkind=4　実績（履歴あり）の場合pro_intKonKind=5
    Protected pro_intKonKind As e_kon_kind = e_kon_kind.yotei
#End Region '************************************************************************


#Region "初期化・終了処理"
    '********************************************************************************
    '機能      :初期表示用のイベント
    '
    '返り値    :なし
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' The property setter also calls subCtrlDisp, so this runs only after InitializeComponent
        ' has created the controls.
        Prp_VisibleHchGrp = False

    End Sub

    '********************************************************************************
    '機能      :ボタンコントロールクリック後イベント
    'ins(2007/10/28)
    '返り値    :なし
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Overridable Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.evtBtnClick
        ' Picks the From or To date according to which side raised the event, then loads that date
        ' into the caller's key, so the From and To buttons each key on their own date.
        Try
            Dim strDate As String = ""
            If fromTo = e_from_to.date_from Then
                If uscDate.Prp_FmtYmd = e_ymd_kind.yyyymmdd Then
                    strDate = uscDate.Prp_FromDate.ToString("yyyyMMdd")
                Else
                    ' In month format the six-digit year-month text gets "01" appended, so the key
                    ' always holds eight digits and points at the first day of that month.
                    strDate = uscDate.Prp_FromDate.ToString("yyyyMM") + "01"
                End If
            Else
                If uscDate.Prp_FmtYmd = e_ymd_kind.yyyymmdd Then
                    strDate = uscDate.Prp_ToDate.ToString("yyyyMMdd")
                Else
                    strDate = uscDate.Prp_ToDate.ToString("yyyyMM") + "01"
                End If
            End If
            ' Only the first checked facility and the first checked branch go into the key,
            ' together with the form's pro_intKonKind. Because prmkey is ByRef, the raising
            ' control sees this key after the handler returns.
            prmkey.subSetKey(Nothing, UscSisetuChk.fncGetFisrtSisetuNo(), strDate, Nothing, Nothing, uscEdaChk.fncGetFisrtEdaKbn(), Nothing, pro_intKonKind, Nothing, Nothing, Nothing, False, Nothing, Nothing)
        Catch exp As ThrowException
            ' An error already wrapped keeps the class and method where it was raised. It is shown
            ' here rather than rethrown, so a failing lookup never escapes the control's event.
            exp.subErrMsgDisp(exp.strClassName, exp.strMethodName, Me.Text, exp.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            ' Any other exception is wrapped with this method's name before it is shown, so the
            ' message always names a location.
            Dim exp As New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
            exp.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Runs on success and failure alike, so the cursor is never left in a busy state by
            ' this handler.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '********************************************************************************
    '機能      :履歴確認選択後イベント
    'ins(2007/10/28)
    '返り値    :なし
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Overridable Sub uscDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.evtSelected
        ' Applies a chosen key back to the screen in a fixed order: first the facility, using
        ' select_inf(0) reduced by one, then the branch from select_inf(3) as is, then the date.
        ' Only the side named by fromTo is changed, and the other date keeps its value.
        Try
            '検索キーにlistindexを設定していたのを元に戻した。
            UscSisetuChk.subCheckedSisetuNo(CInt(prmkey.select_inf(0) - 1))

            uscEdaChk.subCheckedEdaKbn(CInt(prmkey.select_inf(3)))

            ' select_inf(4) is turned into slash-separated text first, because CDate needs a
            ' parseable date string rather than the packed digits.
            Dim chsDate As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)
            If fromTo = e_from_to.date_from Then
                uscDate.Prp_FromDate = CDate(chsDate)
            Else
                uscDate.Prp_ToDate = CDate(chsDate)
            End If
        Catch exp As ThrowException
            exp.subErrMsgDisp(exp.strClassName, exp.strMethodName, Me.Text, exp.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim exp As New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
            exp.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '********************************************************************************
    '機能      :検索条件変更後の処理
    '
    '返り値    :なし
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Overridable Sub uscSerch_Changed() Handles UscSisetuChk.evtCheckedChanged, uscEdaChk.evtCheckedChanged
        ' Keeps the aggregate checkbox in step with the checklists each time either one changes.
        Try
            Dim intEdaNo() As Integer
            Dim intSsNo() As Integer
            ' For every screen except p_Hacchuu2, the box is free only while the selection is
            ' narrow.
            If e_gmn_prt_no.p_Hacchuu2 <> Me.pro_srtPrmkey.gmn_prt_no Then
                intEdaNo = uscEdaChk.fncGetCheckedEdaKbn(False, "")
                intSsNo = UscSisetuChk.fncGetCheckedSisetuNo(False, "")
                ' Both counts must be at most one. A count of zero also passes, so with nothing
                ' checked the box is enabled. If two facilities and one branch are checked, 2 <= 1
                ' fails, and the box is disabled and forced on.
                If intEdaNo.Length <= 1 And intSsNo.Length <= 1 Then
                    UscChkShukei.Enabled = True
                    UscChkShukei.Prp_Checked = False
                Else
                    UscChkShukei.Enabled = False
                    UscChkShukei.Prp_Checked = True
                End If
            Else
                '発注集計（枝番号別）した場合は必ず集計するにチェック
                UscChkShukei.Enabled = False
                ' On p_Hacchuu2 the box is always disabled and checked, whatever the selection.
                UscChkShukei.Prp_Checked = True

            End If
        Catch ex As ThrowException
            ' Adds this method to the recorded call path and rethrows, so the display is left to
            ' the caller.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '********************************************************************************
    '機能:共通処理　初期処理
    '
    '戻り値:なし
    '
    '機能説明:初期処理
    '
    '備考:
    '********************************************************************************
    Protected Overrides Sub subOvrInitBefore()
        ' Runs the base step before the condition controls are set up from pro_srtPrmkey.
        Try
            'アイテムの描画はしない
            MyBase.subOvrInitBefore()
            'コントロールの初期設定（再設定）
            UscSisetuChk.subSetInit(pro_srtPrmkey)
            uscDate.subSetInit(pro_srtPrmkey, "")
            uscGyoshaCmbFromTo.subSetInit(pro_srtPrmkey, "", "")
            ' Matches the vendor combo's background to this form's BackColor.
            uscGyoshaCmbFromTo.subSetBackColor(Me.BackColor)
            uscEdaChk.subSetInit(pro_srtPrmkey)
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region '************************************************************************

#Region "メソッドエリア"
    '********************************************************************************
    '機能:コントロール表示を制限する
    '
    '返り値:なし
    '機能説明:
    '********************************************************************************
    Private Sub subCtrlDisp()
        If Prp_VisibleHchGrp = False Then
        End If
    End Sub

    '********************************************************************************
    '機能:入力チェック　共通　　共通の入力チェックを行う
    '
    '返り値:True=異常なし　False=異常あり
    '
    '備考:
    '********************************************************************************
    Protected Overrides Function fncOvrChkInputData() As Boolean
        ' Stays False unless every check passes, so an early failure needs no explicit assignment.
        Dim puErF As Boolean = False
        Dim siErF As Boolean

        '検索サロゲート入力項目チェック
        siErF = MyBase.fncOvrChkInputData()
        ' When the base validation fails, the vendor checks are skipped and the result stays
        ' False.
        If siErF = False Then

        Else
            ' Or does not short-circuit, so both vendor checks run even when the item count check
            ' already fails. Focus moves to the combo whenever either check fails.
            If uscGyoshaCmbFromTo.fncChkItemCount(pro_strGmnNm) = False Or _
                          uscGyoshaCmbFromTo.fncChkInputData(pro_strGmnNm) = False Then
                uscGyoshaCmbFromTo.Focus()
            Else
                puErF = True
            End If

        End If

        '戻り値
        fncOvrChkInputData = puErF

    End Function

    '********************************************************************************
    '機能      :選択されている学校コードを取得する
    '
    '返り値    :学校コード配列
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Function fncGetSchoolNo() As Integer()
        ' Callers get either a non-empty array or a UserException, with focus moved to the
        ' facility list first. An empty result never reaches the caller.
        fncGetSchoolNo = UscSisetuChk.fncGetCheckedSisetuNo(True, pro_strGmnNm)
        If fncGetSchoolNo.Length = 0 Then
            UscSisetuChk.Focus()
            Throw New UserException("", MessageBoxIcon.Exclamation, -1)
        End If
    End Function
    '********************************************************************************
    '機能      :選択されている学校名称を取得する
    '
    '返り値    :学校名称配列
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Function fncGetSchoolNm() As String()
        ' Passes Me.Text rather than pro_strGmnNm and makes no empty check, so an empty array can
        ' be returned.
        fncGetSchoolNm = UscSisetuChk.fncGetCheckedSisetuNm(True, Me.Text)
    End Function

    '********************************************************************************
    '機能      :選択されている枝番号を取得する
    '
    '返り値    :枝番号配列
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Function fncGetEdaNo() As Integer()
        ' Same rule as fncGetSchoolNo: with no branch checked, focus goes to the branch list and a
        ' UserException with an empty message and code -1 is thrown.
        fncGetEdaNo = uscEdaChk.fncGetCheckedEdaKbn(True, pro_strGmnNm)
        If fncGetEdaNo.Length = 0 Then
            uscEdaChk.Focus()
            Throw New UserException("", MessageBoxIcon.Exclamation, -1)
        End If
    End Function

    '********************************************************************************
    '機能      :選択されている枝番号名称を取得する
    '
    '返り値    :枝番号名称配列
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Function fncGetEdaNm() As String()
        ' Like fncGetSchoolNm, this uses Me.Text and can return an empty array.
        fncGetEdaNm = uscEdaChk.fncGetCheckedEdaNm(True, Me.Text)
    End Function

    '処理月変更（納品、売上）に伴い年月日区分の変更に対応するため修正
    Protected Function fncGetDateS() As String
        ' Formats by the control's current year-month-day kind, so the string follows whichever
        ' format the date control shows.
        Return fncGetDateString(uscDate.Prp_FromDate, uscDate.Prp_FmtYmd)
    End Function

    Protected Function fncGetDateE() As String
        ' When the To date is hidden the result is an empty string, so single-date screens get ""
        ' for the end date.
        If uscDate.Prp_VisibleTo Then
            Return fncGetDateString(uscDate.Prp_ToDate, uscDate.Prp_FmtYmd)
        End If
        Return ""
    End Function


    '********************************************************************************
    '機能      :業者開始コードを取得する
    '
    '返り値    :業者開始コード
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Function fncGetGyoCdS() As Integer
        ' -1 marks "no vendor bound" whenever the combo is disabled. The same pattern, with "" for
        ' names, is used by the three functions below.
        fncGetGyoCdS = -1
        If (uscGyoshaCmbFromTo.Enabled = True) Then
            fncGetGyoCdS = uscGyoshaCmbFromTo.Prp_SelectedValueF
        End If
    End Function

    '********************************************************************************
    '機能      :業者開始名称を取得する
    '
    '返り値    :業者開始名称
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Function fncGetGyoNmS() As String
        fncGetGyoNmS = ""
        If (uscGyoshaCmbFromTo.Enabled = True) Then
            fncGetGyoNmS = uscGyoshaCmbFromTo.fncGetSelectedTextF
        End If

    End Function

    '********************************************************************************
    '機能      :業者終了コードを取得する
    '
    '返り値    :業者終了コード
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Function fncGetGyoCdE() As Integer
        fncGetGyoCdE = -1
        If (uscGyoshaCmbFromTo.Enabled = True) Then
            fncGetGyoCdE = uscGyoshaCmbFromTo.Prp_SelectedValueT
        End If

    End Function

    '********************************************************************************
    '機能      :業者終了名称を取得する
    '
    '返り値    :業者終了名称
    '機能説明  :
    '
    '備考      :
    '********************************************************************************
    Protected Function fncGetGyoNmE() As String
        fncGetGyoNmE = ""
        If (uscGyoshaCmbFromTo.Enabled = True) Then
            fncGetGyoNmE = uscGyoshaCmbFromTo.fncGetSelectedTextT
        End If

    End Function
#End Region '************************************************************************

#Region "プロパティエリア"
    ''' <summary>
    ''' 発注グループ　表示状態を取得・設定する
    ''' </summary>
    ''' <value>True：表示　False：非表示</value>
    ''' <returns>True：表示　False：非表示</returns>
    ''' <remarks>
    ''' </remarks>
    <DescriptionAttribute("発注グループの表示状態を取得・設定します。"), _
     DefaultValueAttribute(False)> _
    Public Property Prp_VisibleHchGrp() As Boolean
        Get
            Return _Prp_VisibleHchGrp
        End Get
        Set(ByVal Value As Boolean)
            ' The value is stored before subCtrlDisp runs, so that method reads the new value.
            _Prp_VisibleHchGrp = Value
            subCtrlDisp()
        End Set
    End Property
    Private Const pri_conVisibleHchGrp As Boolean = False
    Private _Prp_VisibleHchGrp As Boolean
#End Region '************************************************************************

End Class
