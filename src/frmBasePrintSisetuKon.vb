' Builds a base print form that lays out, inside the panel pnlCtrl1, a facility picker (a single
' combo or a from-to combo), a branch-number combo and a date control, and hands their values to
' derived forms. The constructor runs subCtrlDisp after InitializeComponent, and the
' branch-visibility and interval property setters run it again, so the panel layout always follows
' those two values. subOvrInitBefore initialises each control from pro_srtPrmkey and copies its
' kon_kind into pro_intKonKind. Changing the facility writes the number back to
' pro_srtPrmkey.sisetu and then calls the overridable hook subOvrChangedSchoolCmb. The date
' control's events either fill a key from the current selections or restore the selections from a
' key.
Imports System.ComponentModel
Imports FarPoint.Win


Public Class frmBasePrintSisetuKon

    'プロパティ規定値
    Private Const pri_conMargin_T As Integer = 10                              'パネルＴＯＰ・マージン
    Private Const pri_conPnlCtrl_W As Integer = 720                            'コントロールパネル幅
    ''' <summary>
    ''' Set in subOvrInitBefore from pro_srtPrmkey.kon_kind and passed to subSetKey in
    ''' uscDate_evtBtnClick; it keeps its default value until initialisation has run.
    ''' </summary>
    Protected pro_intKonKind As clsEnum.e_kon_kind

    ''' <summary>
    ''' Assigning this default to the backing field does not change which facility combo is visible;
    ''' only the Prp_SchoolType setter switches visibility.
    ''' </summary>
    Private Const pri_conSchoolType As Boolean = True                          '施設単一 false 複数
    Private Const pri_conVisibleEda As Boolean = True                          '枝番コンボの表示状態
    Private Const pri_conPnlLocation_Y As Integer = 10                         'パネルtop位置
    Private Const pri_conPnlTabIndex As Integer = 1                            'パネルTabindex
    ''' <summary>
    ''' With the top margin of 10, the default of 55 puts the branch combo at 65 and the date
    ''' control at 120.
    ''' </summary>
    Private Const pri_conPnlCtrlIntvl As Integer = 55                          'パネル内のコントロール間隔

    'プロパティ変数
    Private _Prp_SchoolType As Boolean = pri_conSchoolType
    ''' <summary>
    ''' subCtrlDisp reads these fields from the constructor, which works because VB runs field
    ''' initialisers before the constructor body.
    ''' </summary>
    Private _Prp_VisibleEda As Boolean = pri_conVisibleEda
    Private _Prp_PnlLocation_Y As Integer = pri_conPnlLocation_Y
    Private _Prp_PnlTabIndex As Integer = pri_conPnlTabIndex
    Private _Prp_PnlCtrlIntvl As Integer = pri_conPnlCtrlIntvl
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。

        subCtrlDisp()                                 '機能によってコントロール位置調整

    End Sub

    Private Sub uscSchoolCmb_evtSelectedIndexChanged() Handles uscSisetuCmb.evtSelectedIndexChanged

        Try
            ' The shared key is updated before the hook runs, so overrides of
            ' subOvrChangedSchoolCmb already see the new facility number.
            pro_srtPrmkey.sisetu = fncGetSchoolNo()

            subOvrChangedSchoolCmb()
        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this class and method added to its route and is rethrown; any
            ' other exception is wrapped in a new ThrowException, so callers only ever receive
            ' that type.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try


    End Sub

    ''' <summary>
    '''    目次クリック
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Private Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.evtBtnClick

        Try
            Dim dte_get_date As String = ""          '抽出年月日

            ' In year-month format the day is always forced to "01", so a from-date in the middle
            ' of a month becomes its year and month followed by 01.
            If fromTo = clsEnum.e_from_to.date_from Then
                '開始日付
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    dte_get_date = uscDate.Prp_FromDate.ToString("yyyyMMdd")
                Else
                    dte_get_date = uscDate.Prp_FromDate.ToString("yyyyMM") + "01"
                End If
            Else
                '終了日付
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    dte_get_date = uscDate.Prp_ToDate.ToString("yyyyMMdd")
                Else
                    dte_get_date = uscDate.Prp_ToDate.ToString("yyyyMM") + "01"
                End If
            End If

            ' prmkey is passed ByRef, so the key filled here returns to the date control that
            ' raised the event. The facility goes in the second argument, the date in the third,
            ' the branch in the sixth and pro_intKonKind in the eighth.
            prmkey.subSetKey( _
                   Nothing, _
                   uscSisetuCmb.Prp_SelectedValue, _
                   dte_get_date, _
                   Nothing, _
                   Nothing, _
                   uscSelectCmb.Prp_SelectedValue, _
                   Nothing, _
                   pro_intKonKind, _
                   Nothing, _
                   Nothing, _
                   Nothing, _
                   False, _
                   Nothing, _
                   Nothing _
                   )


        Catch ex As clsShard.ThrowException
            ' This is an event handler, so errors are shown in a message box here instead of being
            ' rethrown to the user control.
            ex.subErrMsgDisp(ex.strClassName, _
                             ex.strMethodName, _
                             Me.Text, _
                             ex.Message, _
                             MessageBoxIcon.Error, _
                             "なし")
        Catch ex As Exception
            Dim et As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            et.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod.Name, _
                             Me.Text, _
                             ex.Message, _
                             MessageBoxIcon.Error, _
                             "なし")
        Finally
            ' Runs whether or not an error occurred, so the cursor never stays in a busy state.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    '''    処理
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Private Sub uscDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey) Handles uscDate.evtSelected

        ' Reads select_inf index 0 as the facility, 3 as the branch and 4 as the date. If a value
        ' is not numeric, or the date string does not parse, CInt or CDate throws, and the generic
        ' handler below shows the error.
        Try
            '施設
            uscSisetuCmb.Prp_SelectedValue = CInt(prmkey.select_inf(0))
            '枝番
            uscSelectCmb.Prp_SelectedValue = CInt(prmkey.select_inf(3))
            ''年月日
            Dim dte_sel_date As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)

            '開始・終了日付
            If fromTo = clsEnum.e_from_to.date_from Then
                '開始日付
                uscDate.Prp_FromDate = CDate(dte_sel_date)
            Else
                '終了日付
                uscDate.Prp_ToDate = CDate(dte_sel_date)
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, _
                             ex.strMethodName, _
                             Me.Text, _
                             ex.Message, _
                             MessageBoxIcon.Error, _
                             "なし")
        Catch ex As Exception
            Dim et As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            et.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                             System.Reflection.MethodBase.GetCurrentMethod.Name, _
                             Me.Text, _
                             ex.Message, _
                             MessageBoxIcon.Error, _
                             "なし")
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' 最初の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()

        Try

            ' The base class initialises first; the controls below are then initialised from
            ' pro_srtPrmkey.
            MyBase.subOvrInitBefore()

            '施設コンボ(選択)
            uscSisetuCmb.subSetInit(pro_srtPrmkey, "", "", "", "")

            '施設コンボ(FromTo)
            uscSchoolCmbFromTo.subSetInit(pro_srtPrmkey, "", "")
            ''選択コンボ
            uscSelectCmb.subSetInit(pro_srtPrmkey, "", "", "", "")
            'フォーマット日付)
            uscDate.subSetInit(pro_srtPrmkey, "")

            ' Copied only after every control has been initialised, so a failure above leaves
            ' pro_intKonKind unchanged.
            pro_intKonKind = pro_srtPrmkey.kon_kind

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' コントロールの表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subCtrlDisp()
        Try
            Dim intLocaEda As Integer     'コントロールtop位置(選択メニュー)
            Dim intLocaDte As Integer     'コントロールtop位置(日付)

            ' Rows are stacked one interval apart below the margin: the branch row is at 10 +
            ' interval.
            intLocaEda = pri_conMargin_T + Prp_PnlCtrlIntvl

            ' The date row is two intervals down; with 55 that is 10 + 110 = 120.
            intLocaDte = pri_conMargin_T + Prp_PnlCtrlIntvl * 2
            
            ' When the branch combo is hidden, the date control moves up into the branch row's
            ' position (65 by default), so no empty row is left. In both branches the panel height
            ' is the date top plus uscDate.Height plus 4.
            If Prp_VisibleEda Then
                '枝番　表示
                uscSelectCmb.Visible = True
                '選択メニュー位置変更
                uscSelectCmb.subMoveCtlVcl(intLocaEda)
                '期間コントロール位置変更
                pnlCtrl1.Size = New Size(pnlCtrl1.Width, intLocaDte + uscDate.Height + 4)
                uscDate.subMoveCtlVcl(intLocaDte)
            Else
                uscSelectCmb.Visible = False
                '期間コントロール位置変更
                intLocaDte = pri_conMargin_T + Prp_PnlCtrlIntvl
                uscDate.subMoveCtlVcl(intLocaDte)
                pnlCtrl1.Size = New Size(pnlCtrl1.Width, intLocaDte + uscDate.Height + 4)
            End If
            
            ' Requests a repaint so the moved controls and resized panel are redrawn.
            Me.Invalidate()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 施設コンボボックスの値を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Protected Function fncGetSchoolNo() As Integer

        fncGetSchoolNo = uscSisetuCmb.Prp_SelectedValue

    End Function

    ''' <summary>
    '''  施設コンボボックスの施設名を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetSchoolNm() As String
        ' The selected text is passed through fncGetCutNo and then trimmed, giving the facility
        ' name rather than the raw combo text.
        fncGetSchoolNm = fncGetCutNo(uscSisetuCmb.fncGetSelectedText()).Trim
    End Function

    ''' <summary>
    ''' 枝番コンボボックスの番号を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetEdaNo() As Integer

        fncGetEdaNo = uscSelectCmb.Prp_SelectedValue

    End Function

    ''' <summary>
    ''' 枝番コンボボックスの値を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetEdaNm() As String

        ' Unlike fncGetSchoolNm, the selected text is only trimmed and is not passed through
        ' fncGetCutNo.
        fncGetEdaNm = uscSelectCmb.fncGetSelectedText.Trim

    End Function

    ''' <summary>
    ''' 開始日付を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetDateS() As String
        ' Formatted with fncGetDateString according to the date control's current format kind.
        fncGetDateS = fncGetDateString(uscDate.Prp_FromDate, uscDate.Prp_FmtYmd)
    End Function

    ''' <summary>
    ''' 終了日付を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetDateE() As String
        ' When the to-date is hidden, an empty string is returned, so callers can tell a single
        ' date from a range.
        If uscDate.Prp_VisibleTo Then
            fncGetDateE = fncGetDateString(uscDate.Prp_ToDate, uscDate.Prp_FmtYmd)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' An empty hook for derived forms to override. It runs after pro_srtPrmkey.sisetu has been
    ''' updated, and any exception it throws passes up through the combo's event handler.
    ''' </summary>
    Protected Overridable Sub subOvrChangedSchoolCmb()

    End Sub

#Region "　プロパティ"

    <Description("学校の単一／FromTo指定を取得・設定します。"), DefaultValue(pri_conSchoolType)> _
    Public Property Prp_SchoolType() As Boolean
        Get
            Return _Prp_SchoolType
        End Get
        Set(ByVal value As Boolean)
            ' Exactly one of the two facility combos is visible: true shows the single combo,
            ' false shows the from-to combo.
            If value = True Then
                uscSisetuCmb.Visible = True
                uscSchoolCmbFromTo.Visible = False
            Else
                uscSisetuCmb.Visible = False
                uscSchoolCmbFromTo.Visible = True
            End If
            _Prp_SchoolType = value
        End Set
    End Property


    <Description("枝番の表示状態を取得・設定します。"), DefaultValue(pri_conVisibleEda)> _
    Public Property Prp_VisibleEda() As Boolean
        Get
            Return _Prp_VisibleEda
        End Get
        Set(ByVal value As Boolean)
            _Prp_VisibleEda = value
            ' Re-runs the layout so the date row and panel height follow the new visibility.
            subCtrlDisp()
        End Set
    End Property

    <Description("パネル(pnlCtrl1)の表示位置(Y)を取得・設定します。"), DefaultValue(pri_conPnlLocation_Y)> _
    Public Property Prp_PnlLocation_Y() As Integer
        Get
            Return _Prp_PnlLocation_Y
        End Get
        Set(ByVal value As Integer)
            _Prp_PnlLocation_Y = value
            ' Moves the whole panel vertically through subMoveCtlVcl; the controls inside keep
            ' their positions relative to the panel.
            Me.pnlCtrl1.subMoveCtlVcl(value)
        End Set
    End Property

    <Description("パネル(pnlCtrl1)のタブインデックスを取得・設定します。"), DefaultValue(pri_conPnlTabIndex)> _
    Public Property Prp_PnlTabIndex() As Integer
        Get
            Return _Prp_PnlTabIndex
        End Get
        Set(ByVal value As Integer)
            ' Sets the panel's tab order position among the form's controls.
            Me.pnlCtrl1.TabIndex = value
            _Prp_PnlTabIndex = value
        End Set
    End Property

    <Description("パネル(pnlCtrl1)内のコントロールの間隔を取得・設定します。"), DefaultValue(pri_conPnlCtrlIntvl)> _
    Public Property Prp_PnlCtrlIntvl() As Integer
        Get
            Return _Prp_PnlCtrlIntvl
        End Get
        Set(ByVal value As Integer)
            _Prp_PnlCtrlIntvl = value
            ' Re-runs the layout: every row position and the panel height are recomputed from the
            ' new interval.
            subCtrlDisp()
        End Set
    End Property
#End Region

End Class
