' Builds a shared print-form base around one panel that holds a school selector (single or
' From/To), an optional branch combo and a date control, and reads their current values back for
' derived forms. The constructor writes the default settings straight into the backing fields,
' then calls subCtrlDisp once to place the branch and date rows. Later changes to Prp_VisibleEda
' or Prp_PnlCtrlIntvl re-run that layout. subOvrInitBefore must run before the event handlers are
' useful: it fills every selector from pro_srtPrmkey and stores kon_kind in pro_intKonKind. The
' calendar-button handler then packs school, date, branch and that kind into the key it hands
' back, and the selection handler unpacks select_inf into the same controls.
Imports ComCalLib.clsEnum

Public Class frmBasePrintKon

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     Constructor </summary>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Public Sub New()
        ' InitializeComponent has to come before any line below, because subCtrlDisp and the
        ' property setters touch pnlCtrl1, uscEdaCmb and uscDate, which only exist after it runs.
        MyBase.New()
        InitializeComponent()
        '初期化
        _Prp_SchoolType = pri_conSchoolType
        ' The defaults go into the backing fields directly, not through the properties, so the
        ' setter side effects do not run here: school combo visibility, the panel move and the
        ' panel tab index stay as InitializeComponent left them. Only the layout is applied, by
        ' the call below.
        _Prp_VisibleEda = pri_conVisibleEda
        _Prp_PnlLocation_Y = pri_conPnlLocation_Y
        _Prp_PnlTabIndex = pri_conPnlTabIndex
        _Prp_PnlCtrlIntvl = pri_conPnlCtrlIntvl
        ' This must follow the field assignments, because subCtrlDisp reads Prp_VisibleEda and
        ' Prp_PnlCtrlIntvl. With the defaults True and 55, the branch combo lands at Y = 10 + 55 =
        ' 65 and the date control at Y = 10 + 110 = 120.
        Call subCtrlDisp()
    End Sub

#Region "メンバー定数・変数"
    ''' <summary>
    ''' Top margin added to every row offset that subCtrlDisp computes inside the panel.
    ''' </summary>
    Private Const pri_conMargin_T As Integer = 10
    Private Const pri_conPnlCtrl_W As Integer = 720
    ''' <summary>
    ''' Report kind taken from pro_srtPrmkey.kon_kind in subOvrInitBefore and passed in the key
    ''' built by uscDate_evtBtnClick. Until initialisation runs it holds the type's default value.
    ''' </summary>
    Protected pro_intKonKind As e_kon_kind

    ''-------------------------------------------------------------------------
    ''' <member>
    ''' プロパティ初期値    4.2   学校の単一／FromTo指定の初期値</member>
    ''' <seealso cref="Prp_SchoolType">プロパティSchoolType</seealso>
    ''-------------------------------------------------------------------------
    Private Const pri_conSchoolType As Boolean = True
    ''-------------------------------------------------------------------------
    ''' <member>
    ''' プロパティ初期値    4.2   枝番表示状態の初期値</member>
    ''' <seealso cref="Prp_VisibleEda">プロパティVisibleEda</seealso>
    ''-------------------------------------------------------------------------
    Private Const pri_conVisibleEda As Boolean = True
    ''-------------------------------------------------------------------------
    ''' <member>
    ''' プロパティ初期値    4.2   パネルコントロールの表示位置(Y)の初期値</member>
    ''' <seealso cref="Prp_PnlLocation_Y">プロパティPnlLocation_Y</seealso>
    ''-------------------------------------------------------------------------
    Private Const pri_conPnlLocation_Y As Integer = 10
    ''-------------------------------------------------------------------------
    ''' <member>
    ''' プロパティ初期値    4.2   パネルコントロールのタブインデックスの初期値</member>
    ''' <seealso cref="Prp_PnlTabIndex">プロパティPnlTabIndex</seealso>
    ''-------------------------------------------------------------------------
    Private Const pri_conPnlTabIndex As Integer = 1
    ''-------------------------------------------------------------------------
    ''' <member>
    ''' プロパティ初期値    4.2   パネル内のコントロールの間隔の初期値</member>
    ''' <seealso cref="Prp_PnlCtrlIntvl">プロパティPnlCtrlIntvl</seealso>
    ''-------------------------------------------------------------------------
    Private Const pri_conPnlCtrlIntvl As Integer = 55

#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Backing fields set by the constructor without their setters. The getters therefore report,
    ''' for example, PnlLocation_Y = 10 and PnlTabIndex = 1 even though the constructor never moved
    ''' the panel or assigned its tab index.
    ''' </summary>
    Private _Prp_SchoolType As Boolean
    Private _Prp_VisibleEda As Boolean
    Private _Prp_PnlLocation_Y As Integer
    Private _Prp_PnlTabIndex As Integer
    Private _Prp_PnlCtrlIntvl As Integer

    ''-------------------------------------------------------------------------
    ''' <member>
    '''     学校の単一／FromTo指定を取得・設定する</member>
    ''' <value>
    '''     学校の単一／FromTo指定（　True　⇒　単一、　False　⇒　FromTo　）</value>
    ''' <default>
    '''     True（プロパティ初期値）</default>
    ''' <remarks>
    '''     コントロール (uscSchoolCmb) (uscSchoolCmbFromTo) の表示を操作する</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    <System.ComponentModel.Description("学校の単一／FromTo指定を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_SchoolType() As Boolean
        Get
            Return _Prp_SchoolType
        End Get
        Set(ByVal f_blnSchoolType As Boolean)
            ' Only one school selector is visible at a time. True shows the single combo and hides
            ' the From/To pair, and False does the reverse.
            If (f_blnSchoolType = True) Then
                uscSchoolCmb.Visible = True
                uscSchoolCmbFromTo.Visible = False
            Else
                uscSchoolCmb.Visible = False
                uscSchoolCmbFromTo.Visible = True
            End If
            ' The field is stored after the visibility switch, so the getter always matches the
            ' last value passed in, even at design time.
            _Prp_SchoolType = f_blnSchoolType
        End Set
    End Property

    ''-------------------------------------------------------------------------
    ''' <member>
    '''     枝番の表示状態を取得・設定する</member>
    ''' <value>
    ''' 枝番の表示状態指定（　True　⇒　表示する、　False　⇒　表示しない　）</value>
    ''' <default>
    '''     True（プロパティ初期値）</default>
    ''' <remarks>
    '''     枝番が表示されていない場合の処理を行う</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    <System.ComponentModel.Description("枝番の表示状態を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleEda() As Boolean
        Get
            Return _Prp_VisibleEda
        End Get
        Set(ByVal f_blnVisibleEda As Boolean)
            ' The field must be updated before subCtrlDisp, because the layout reads the property
            ' rather than the argument.
            _Prp_VisibleEda = f_blnVisibleEda
            Call subCtrlDisp()
        End Set
    End Property

    ''-------------------------------------------------------------------------
    ''' <member>
    '''     パネル(pnlCtrl1)の表示位置(Y)を取得・設定する</member>
    ''' <value>
    '''     パネルの表示位置(Y)</value>
    ''' <default>
    '''     10（プロパティ初期値）</default>
    ''' <remarks>
    '''     パネルの位置を移動する</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    <System.ComponentModel.Description("パネル(pnlCtrl1)の表示位置(Y)を取得・設定します。")> _
    <System.ComponentModel.DefaultValue(pri_conPnlLocation_Y)> _
    Public Property Prp_PnlLocation_Y() As Integer
        Get
            Return _Prp_PnlLocation_Y
        End Get
        Set(ByVal f_intPnlLocation_Y As Integer)
            _Prp_PnlLocation_Y = f_intPnlLocation_Y
            ' The new Y is handed to the panel's subMoveCtlVcl unchanged. No range check is made
            ' here, so a negative or oversized value goes straight through.
            Call pnlCtrl1.subMoveCtlVcl(f_intPnlLocation_Y)
        End Set
    End Property

    ''-------------------------------------------------------------------------
    ''' <member>
    '''     パネル(pnlCtrl1)のタブインデックスを取得・設定する</member>
    ''' <value>
    '''     パネルのタブインデックス(Integer値)</value>
    ''' <default>
    '''     1（プロパティ初期値）</default>
    ''' <remarks>
    '''     パネルのタブインデックスを取得・設定</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    <System.ComponentModel.Description("パネル(pnlCtrl1)のタブインデックスを取得・設定します。")> _
    <System.ComponentModel.DefaultValue(pri_conPnlTabIndex)> _
    Public Property Prp_PnlTabIndex() As Integer
        Get
            Return _Prp_PnlTabIndex
        End Get
        Set(ByVal f_intPnlTabIndex As Integer)
            ' The value is applied to the panel first, then cached for the getter.
            pnlCtrl1.TabIndex = f_intPnlTabIndex
            _Prp_PnlTabIndex = f_intPnlTabIndex
        End Set
    End Property

    ''-------------------------------------------------------------------------
    ''' <member>
    '''     パネル(pnlCtrl1)内のコントロールの間隔を取得・設定する</member>
    ''' <value>
    '''     パネル内のコントロールの間隔</value>
    ''' <default>
    '''     55（プロパティ初期値）</default>
    ''' <remarks>
    '''     パネル内のコントロールの間隔を変更し、各コントロールの位置を移動する</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    <System.ComponentModel.DefaultValue(pri_conPnlCtrlIntvl)> _
    <System.ComponentModel.Description("パネル(pnlCtrl1)内のコントロールの間隔を取得・設定します。")> _
   Public Property Prp_PnlCtrlIntvl() As Integer
        Get
            Return _Prp_PnlCtrlIntvl
        End Get
        Set(ByVal f_intPnlCtrlIntvl As Integer)
            ' Changing the interval moves both rows and resizes the panel. For example, 40 puts
            ' the branch combo at Y = 50 and the date at Y = 90, or the date at Y = 50 when the
            ' branch is hidden.
            _Prp_PnlCtrlIntvl = f_intPnlCtrlIntvl
            Call subCtrlDisp()
        End Set
    End Property

#End Region

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     各種コントロールイベント </summary>
    ''' <remarks>
    '''     コントロールの機能を実現する</remarks>
    ''' <date>
    '''    2012/07/19</date>
    ''-------------------------------------------------------------------------

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     学校名コントロールの選択が変わった時に発生するイベント </summary>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Private Sub uscSchoolCmb_evtSelectedIndexChanged() Handles uscSchoolCmb.evtSelectedIndexChanged
        ' Failures here are passed up, not shown, so the form-level handler that raised the event
        ' decides how to report them.
        Try
            ' sisetu is updated before the hook runs, so an override of subOvrChangedSchoolCmb
            ' already sees the newly selected school number in pro_srtPrmkey.
            pro_srtPrmkey.sisetu = fncGetSchoolNo()
            Call subOvrChangedSchoolCmb()
        Catch ex As clsShard.ThrowException
            ' An existing ThrowException gets this class and method appended to its route, then is
            ' rethrown with Throw so its original stack is kept.
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped into a ThrowException that carries the message, the
            ' inner exception and this location, so callers only handle one type.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     日付コントロールのカレンダーボタンが押下されたイベント </summary>
    ''' <remarks>
    '''     カレンダー画面から該当の「日付」及び「枝番」を受信した時、   <br/>
    '''     プロパティセット用の prmkey に格納して返す</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Private Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, _
                                    ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.evtBtnClick
        Try
            Dim returnDate As String = ""
            ' fromTo tells which button was pressed, so only the matching end of the range is sent
            ' to the calendar.
            If (fromTo = clsEnum.e_from_to.date_from) Then
                ' With day-level format the full yyyyMMdd is sent. In month-only format the day is
                ' replaced by 01, so any day in a month becomes the first of that month, giving
                ' the calendar a valid eight-digit date.
                If (Me.uscDate.Prp_FmtYmd = e_ymd_kind.yyyymmdd) Then
                    returnDate = uscDate.Prp_FromDate.ToString("yyyyMMdd")
                Else
                    returnDate = uscDate.Prp_FromDate.ToString("yyyyMM") & "01"
                End If
            Else
                If (Me.uscDate.Prp_FmtYmd = e_ymd_kind.yyyymmdd) Then
                    returnDate = uscDate.Prp_ToDate.ToString("yyyyMMdd")
                Else
                    returnDate = uscDate.Prp_ToDate.ToString("yyyyMM") & "01"
                End If
            End If
            ' prmkey is ByRef, so the filled key goes back to the date control that raised the
            ' event. Only the school (second argument), date (third), branch (sixth) and report
            ' kind (eighth) are set, and every other slot is passed as Nothing.
            prmkey.subSetKey(Nothing, uscSchoolCmb.Prp_SelectedValue, returnDate, _
                             Nothing, Nothing, uscEdaCmb.Prp_SelectedValue, _
                             Nothing, pro_intKonKind, Nothing, Nothing, _
                             Nothing, Nothing, Nothing, Nothing)
        Catch ex As clsShard.ThrowException
            ' This is the end of the event chain, so errors are shown in a message box titled with
            ' the form text instead of being rethrown. The class and method come from the
            ' exception, which points at where it started.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            ' A plain exception is wrapped first so that it can be shown through the same display
            ' routine, naming this handler as its location.
            Dim tc As New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Call tc.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                  System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, _
                                  MessageBoxIcon.Error, "なし")
        Finally
            ' The cursor is reset whether the key was built or an error was shown.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     日付コントロールで選択の結果があった時のイベント処理 </summary>
    ''' <param name="prmkey">
    '''     キー情報</param>
    ''' <remarks>
    '''     1.「日付」及び「枝番」を再表示する</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Overridable Sub uscDate_evtSelected(ByVal fromTo As clsEnum.e_from_to, _
                                                  ByVal prmkey As clsShard.srtPrmKey) _
                                                  Handles uscDate.evtSelected
        ' select_inf positions used here: 0 is the school, 3 the branch and 4 the date string. A
        ' non-numeric school or branch makes CInt throw, which ends in the error message box
        ' below, and the date is then left unchanged.
        Try
            '学校・枝取得・設定
            uscSchoolCmb.Prp_SelectedValue = CInt(prmkey.select_inf(0))
            uscEdaCmb.Prp_SelectedValue = CInt(prmkey.select_inf(3))

            '指定された（from or to）に日付をセットする
            Dim strDate As String = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)
            ' fncSetYmdSlash gives the date in slash form so that CDate can parse it. The result
            ' goes to the From or To side according to which button opened the calendar.
            If (fromTo = clsEnum.e_from_to.date_from) Then      'from
                uscDate.Prp_FromDate = CDate(strDate)
            Else                                                'to
                uscDate.Prp_ToDate = CDate(strDate)
            End If
        Catch ex As clsShard.ThrowException
            ' Errors are displayed, not rethrown, in the same way as the calendar-button handler.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception
            Dim tc As New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Call tc.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                  System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, _
                                  MessageBoxIcon.Error, "なし")
        Finally
            ' The cursor is restored after both success and failure.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     初期処理時に行う処理を記述する </summary>
    ''' <remarks>
    '''     コントロールの初期化を行う</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Overrides Sub subOvrInitBefore()
        Try
            ' The base initialisation runs first, since the selectors below are filled from
            ' pro_srtPrmkey.
            MyBase.subOvrInitBefore()

            '学校名、枝コンボボックス、ＦｒｏｍＴｏ日付の初期化
            '学校名コンボボックス
            uscSchoolCmb.subSetInit(pro_srtPrmkey, "", "", "", "")
            '学校名コンボボックス（ＦｒｏｍＴｏ用）
            uscSchoolCmbFromTo.subSetInit(pro_srtPrmkey, "", "")
            '枝コンボボックス
            uscEdaCmb.subSetInit(pro_srtPrmkey, "", "", "", "")
            '日付
            uscDate.subSetInit(pro_srtPrmkey, "")
            ' The kind is copied only after every selector has been initialised. An exception
            ' above skips this line and leaves pro_intKonKind unchanged.
            pro_intKonKind = pro_srtPrmkey.kon_kind
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     パネル内のコントロールの表示位置を調整します。 </summary>
    ''' <remarks>
    ''' 1.枝番を非表示にする設定の場合、枝番を非表示に、「日付」のコントロールの位置を上へ移動する。    <br/>
    ''' 2.「日付」コントロールに合わせて、パネルの大きさを自動的に調節する</remarks>
    ''' <date>
    ''' 2012/07/19</date>
    ''-------------------------------------------------------------------------
    Private Sub subCtrlDisp()
        Try
            ' Rows are spaced by the interval from the top margin: the branch combo is one
            ' interval down and the date control two.
            Dim intEdaY As Integer = pri_conMargin_T + Prp_PnlCtrlIntvl
            Dim intDateY As Integer = pri_conMargin_T + Prp_PnlCtrlIntvl * 2
            ' When the branch is shown, the date sits in the third row. When it is hidden, the
            ' date moves up into the branch row, so no empty gap is left.
            If (Prp_VisibleEda = True) Then
                uscEdaCmb.Visible = True
                uscEdaCmb.subMoveCtlVcl(intEdaY)
                ' The panel height is the date row's Y plus the date control's height plus 4, so
                ' the panel always just encloses the date control. With defaults that is 120 +
                ' height + 4.
                pnlCtrl1.Size = New Size(pnlCtrl1.Width, (intDateY + uscDate.Height + 4))
                uscDate.subMoveCtlVcl(intDateY)
            Else
                uscEdaCmb.Visible = False
                ' With the branch hidden the date uses the branch offset. With defaults that is
                ' 65, so the panel shrinks by one interval.
                intDateY = pri_conMargin_T + Prp_PnlCtrlIntvl
                uscDate.subMoveCtlVcl(intDateY)
                ' In this branch the move comes before the resize, but the height depends only on
                ' intDateY, so the result is the same as in the visible branch.
                pnlCtrl1.Size = New Size(pnlCtrl1.Width, (intDateY + uscDate.Height + 4))
            End If
            ' Invalidate asks for a repaint, so the moved controls and resized panel redraw at
            ' once.
            Me.Invalidate()
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     選択されている学校番号を返します。 </summary>
    ''' <returns>
    '''     選択されている学校番号(Integer値)</returns>
    ''' <remarks>
    '''     選択されている学校番号をuscSchoolCmbコントロールから取得</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Function fncGetSchoolNo() As Integer
        ' The school number comes straight from the single school combo, even when Prp_SchoolType
        ' is False and the From/To selector is the visible one.
        Return Me.uscSchoolCmb.Prp_SelectedValue()
    End Function

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     選択されている学校名称を返します。 </summary>
    ''' <returns>
    '''     選択されている学校名称</returns>
    ''' <remarks>
    '''     選択されている学校名称をuscSchoolCmbコントロールから取得</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Function fncGetSchoolNm() As String
        ' The combo's display text goes through fncGetCutNo and then has its surrounding spaces
        ' removed.
        Return Me.fncGetCutNo(Me.uscSchoolCmb.fncGetSelectedText()).Trim()
    End Function

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     選択されている枝番を返します。 </summary>
    ''' <returns>
    '''     選択されている枝番(Integer値)</returns>
    ''' <remarks>
    '''     選択されている枝番をuscEdaCmbコントロールから取得</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Function fncGetEdaNo() As Integer
        ' The branch number is read even when the branch combo is hidden by Prp_VisibleEda.
        Return Me.uscEdaCmb.Prp_SelectedValue()
    End Function

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     選択されている枝番名称を返します。 </summary>
    ''' <returns>
    '''     選択されている枝番名称</returns>
    ''' <remarks>
    '''     選択されている枝番名称をuscEdaCmbコントロールから取得</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Function fncGetEdaNm() As String
        ' The branch display text is returned with surrounding spaces trimmed.
        Return Me.uscEdaCmb.fncGetSelectedText().Trim()
    End Function

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     選択されている年月日S（独自フォーマット）を返します。 </summary>
    ''' <returns>
    '''     選択されている年月日S(String値)</returns>
    ''' <remarks>
    '''     選択されている年月日S(String値)をfncGetDateString関数	にて取得する</remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Function fncGetDateS() As String
        ' The From date is turned into a string by fncGetDateString using the control's current
        ' year/month or year/month/day format.
        Return fncGetDateString(Me.uscDate.Prp_FromDate(), Me.uscDate.Prp_FmtYmd())
    End Function

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     選択されている年月日E（独自フォーマット）を返します。 </summary>
    ''' <returns>
    '''     選択されている年月日E(String値)</returns>
    ''' <remarks>
    ''' 	1.日付チェックボックス選択時、選択されている年月日E(String値)をfncGetDateString関数にて取得する     <br/>
    ''' 	2.日付チェックボックス解除時、空文字を返す </remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Function fncGetDateE() As String
        ' When the To part of the date control is not visible the end date is "", so callers must
        ' treat an empty string as having no end date.
        If Me.uscDate.Prp_VisibleTo() = True Then
            Return fncGetDateString(Me.uscDate.Prp_ToDate(), Me.uscDate.Prp_FmtYmd())
        Else
            Return ""
        End If
    End Function

    ''-------------------------------------------------------------------------
    ''' <summary>
    '''     オーバーライド可能：学校名が選択された時の処理 </summary>
    ''' <remarks>
    '''     継承先で任意のコードを追加して下さい。 </remarks>
    ''' <date>
    '''     2012/07/19</date>
    ''-------------------------------------------------------------------------
    Protected Overridable Sub subOvrChangedSchoolCmb()
    End Sub
End Class
