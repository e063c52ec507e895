' Sets up the print options of the dish list screen: From/To ranges for the major cooking
' category, the minor cooking category and the dish name, plus a style choice and a nutrient list.
' The minor range is shown only while the major From and To match, and the dish range only while
' the minor From and To match. Each time a pair matches, subfncGetChouri looks up the category
' codes, stores them in pro_srtPrmkey, and the next pair of combos is then initialized from that
' key. The fncGet functions read the ranges back and return 0 for a level that does not apply, and
' fncYousiki turns the current gmn_prt_no into style number 1, 2 or 3.
Option Strict On
Option Explicit On

''' <summary>
''' Adds the category and dish range logic to the shared print form, with subOvrInitBefore building
''' the starting state of the controls.
''' </summary>
Public Class frmBasePrintMasRyo
    Inherits ComCalLib.frmBasePrintOrg

#Region " 定数 "

    '------------------------------------------------------------------
    ' Ver10.0.2対応 表示設定伴う修正 ZSI12709 Start
    Const pri_conVisibleYoushiki As Boolean = True
    ' Ver10.0.2対応 表示設定伴う修正 ZSI12709 End
    Const pri_conGmnNm As String = "料理一覧"
    Const pri_No As Integer = 0

    '様式（印刷画面NO指定）
    Const pri_conGmnPrtNo_1 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_RyoList
    Const pri_conGmnPrtNo_2 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_RyouriShousai
    Const pri_conGmnPrtNo_3 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_RyouriRecipe

    '様式（出力区分指定）
    Const pri_Yousiki1 As Integer = 1
    Const pri_Yousiki2 As Integer = 2
    Const pri_Yousiki3 As Integer = 3

#End Region

#Region " 変数 "

    ''' <summary>
    ''' Backing field for Prp_VisibleYoushiki; write it through the property so that the style radio
    ''' group is shown or hidden to match.
    ''' </summary>
    Private _Prp_VisibleYoushiki As Boolean

#End Region
    '******************************************************************************
    ' New()
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        '------------------------------------------------------------------
        ' Ver10.0.2対応 表示設定伴う修正 ZSI12709 Start
        Prp_VisibleYoushiki = pri_conVisibleYoushiki
        ' Ver10.0.2対応 表示設定伴う修正 ZSI12709 End
        '------------------------------------------------------------------

    End Sub
#Region " 隠蔽／上書き処理メソッド "

    '******************************************************************************
    ' subOvrInitBefore()
    ' 機能 : 初期前処理(引数指定なし)
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Protected Overrides Sub subOvrInitBefore()

        Try
            ' The base initialization runs first, so the combos below are initialized after it,
            ' using pro_srtPrmkey as it stands at that point.
            MyBase.subOvrInitBefore()

            '調理形態小分類・料理名を非表示
            subSetEnabledChoriSho(False)
            ' Both narrower levels start hidden and become visible only through the selection
            ' handlers below.
            subSetEnabledRyori(False)

            '調理形態大分類（開始）
            uscChoriDaiFrom.subSetInit(pro_srtPrmkey, "", "", "", "")

            '調理形態大分類（終了）
            uscChoriDaiTo.subSetInit(pro_srtPrmkey, "", "", "", "")
            ' Selecting the last item in To makes the default range run from the first to the last
            ' major category, so the minor and dish levels stay hidden unless the list has a
            ' single entry.
            uscChoriDaiTo.cmbCom.subSelectedLastItem()
            ' 大分類が1件のみの場合は選択変更イベントが起きないため、ここで小分類・料理名を表示
            If uscChoriDaiTo.cmbCom.Items.Count = 1 Then
                ' Called directly with From and To both on the single entry, so the handler takes
                ' its equal branch and loads the minor categories.
                uscChoriDai_evtSelectedIndexChanged()
            End If

            '栄養価一覧
            uscEiyoSelList.Visible = True
            ' The nutrient list is initialized for the list style, p_RyoList, whatever gmn_prt_no
            ' holds; uscRdoYoushiki_evtCheckedChanged reinitializes it when the style changes.
            uscEiyoSelList.subSetInit(pro_srtPrmkey, clsEnum.e_gmn_prt_no.p_RyoList)

        Catch exThr As clsShard.ThrowException
            ' A ThrowException from deeper code gets this class and method added to its route and
            ' is rethrown; any other exception is wrapped into a new ThrowException with the same
            ' details. The other helpers here follow the same pattern.
            exThr.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '******************************************************************************
    ' subOvrMakePrintData()
    ' 機能 : 印刷データ作成
    ' 引数 : (In)      printKind   帳票種類
    '******************************************************************************
    Protected Overrides Sub subOvrMakePrintData(ByVal printKind As clsEnum.e_print_kind)
    End Sub

#End Region

#Region " 静的取得メソッド "

    ''' <summary>
    ''' Maps the print number in pro_srtPrmkey to a style number: p_RyoList gives 1, p_RyouriShousai
    ''' gives 2 and p_RyouriRecipe gives 3. Any other value matches no case and returns 0, the
    ''' default of intReturn.
    ''' </summary>
    Protected Function fncYousiki() As Integer

        Dim intReturn As Integer 'return変数

        Select Case pro_srtPrmkey.gmn_prt_no
            Case pri_conGmnPrtNo_1
                intReturn = pri_Yousiki1
            Case pri_conGmnPrtNo_2
                intReturn = pri_Yousiki2
            Case pri_conGmnPrtNo_3
                intReturn = pri_Yousiki3
        End Select

        Return intReturn

    End Function

    '******************************************************************************
    ' fncGetDaiS()
    ' 機能 : コンボボックス１（大分類）の選択Valueを抽出
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Protected Function fncGetDaiS() As Integer
        ' Returns the From major value with no check against To; the event handlers raise To
        ' whenever From exceeds it.
        Return uscChoriDaiFrom.Prp_SelectedValue
    End Function

    '******************************************************************************
    ' fncGetDaiE()
    ' 機能 : コンボボックス２（大分類）の選択Valueを抽出
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Protected Function fncGetDaiE() As Integer
        Return uscChoriDaiTo.Prp_SelectedValue
    End Function

    '******************************************************************************
    ' fncGetShoS()
    ' 機能 : コンボボックス１（小分類）の選択Valueを抽出
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Protected Function fncGetShoS() As Integer
        ' The minor From value counts only when a single major category is chosen. For example,
        ' majors 2 to 5 give 0 even if the hidden minor combo still holds a value from an earlier
        ' selection.
        If uscChoriDaiFrom.Prp_SelectedValue <> uscChoriDaiTo.Prp_SelectedValue Then
            Return 0
        Else
            Return uscChoriShoFrom.Prp_SelectedValue
        End If
    End Function

    '******************************************************************************
    ' fncGetShoE()
    ' 機能 : コンボボックス２（小分類）の選択Valueを抽出
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Protected Function fncGetShoE() As Integer
        ' Same rule as fncGetShoS, applied to the minor To combo.
        If uscChoriDaiFrom.Prp_SelectedValue <> uscChoriDaiTo.Prp_SelectedValue Then
            Return 0
        Else
            Return uscChoriShoTo.Prp_SelectedValue
        End If
    End Function

    '******************************************************************************
    ' fncGetRyouriS()
    ' 機能 : コンボボックス１（料理名）の選択Valueを抽出
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Protected Function fncGetRyouriS() As Integer
        ' Returns 0 unless the major and the minor From and To each hold the same value. Dishes
        ' are only loaded for one minor category, so otherwise the dish combos do not limit the range.
        If uscChoriDaiFrom.Prp_SelectedValue <> uscChoriDaiTo.Prp_SelectedValue OrElse uscChoriShoFrom.Prp_SelectedValue <> uscChoriShoTo.Prp_SelectedValue Then
            Return 0
        Else
            Return uscRyoriFrom.Prp_SelectedValue
        End If
    End Function

    '******************************************************************************
    ' fncGetRyouriE()
    ' 機能 : コンボボックス２（料理名）の選択Valueを抽出
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Protected Function fncGetRyouriE() As Integer
        ' Same two-level check as fncGetRyouriS, applied to the dish To combo.
        If uscChoriDaiFrom.Prp_SelectedValue <> uscChoriDaiTo.Prp_SelectedValue OrElse uscChoriShoFrom.Prp_SelectedValue <> uscChoriShoTo.Prp_SelectedValue Then
            Return 0
        Else
            Return uscRyoriTo.Prp_SelectedValue
        End If
    End Function

#End Region

#Region " イベント処理メソッド "

    ''' <summary>
    ''' Shared by the major From and To combos, so it runs when either side changes and decides the
    ''' state of both lower levels.
    ''' </summary>
    Private Sub uscChoriDai_evtSelectedIndexChanged() Handles uscChoriDaiFrom.evtSelectedIndexChanged, uscChoriDaiTo.evtSelectedIndexChanged
        Try
            ' Equal major values mean a single category is chosen, so the minor range can be
            ' offered for it.
            If uscChoriDaiFrom.Prp_SelectedValue = uscChoriDaiTo.Prp_SelectedValue Then
                subSetEnabledChoriSho(True)
                Dim intDai As Integer = 0 'から
                Dim intSho As Integer = 0 'から
                ' The selected major value is looked up as a display order in the m_chouri table;
                ' only the major code it returns is used here.
                subfncGetChouri(uscChoriDaiFrom.Prp_SelectedValue, intDai, intSho)
                ' The key must hold the major code before the minor combos are initialized from
                ' it.
                pro_srtPrmkey.subSetPrmKey(intDai)
                uscChoriShoFrom.subSetInit(pro_srtPrmkey, "", "", "", "")
                uscChoriShoTo.subSetInit(pro_srtPrmkey, "", "", "", "")
                ' To defaults to the last minor category, so the range covers all of them.
                uscChoriShoTo.cmbCom.subSelectedLastItem()
                ' When From and To are already equal, the minor handler is run here directly, as
                ' in the single-entry case of subOvrInitBefore, so that the dishes get loaded.
                If uscChoriShoFrom.Prp_SelectedValue = uscChoriShoTo.Prp_SelectedValue Then
                    uscChoriSho_evtSelectedIndexChanged()
                End If
            Else
                ' A reversed range is corrected by raising To to From; for example, From 4 and To
                ' 2 sets To to 4. Visibility is not changed in this branch.
                If uscChoriDaiFrom.Prp_SelectedValue > uscChoriDaiTo.Prp_SelectedValue Then
                    uscChoriDaiTo.Prp_SelectedValue = uscChoriDaiFrom.Prp_SelectedValue
                Else
                    ' From below To spans several major categories, which the minor and dish
                    ' ranges cannot narrow, so both levels are hidden; fncGetShoS and the dish
                    ' getters return 0 in this state.
                    subSetEnabledChoriSho(False)
                    subSetEnabledRyori(False)
                End If
            End If
        Catch exThr As clsShard.ThrowException
            exThr.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the minor From and To combos; it governs only the dish level.
    ''' </summary>
    Private Sub uscChoriSho_evtSelectedIndexChanged() Handles uscChoriShoFrom.evtSelectedIndexChanged, uscChoriShoTo.evtSelectedIndexChanged
        Try
            If uscChoriShoFrom.Prp_SelectedValue = uscChoriShoTo.Prp_SelectedValue Then
                Dim intDai As Integer = 0 'から
                Dim intSho As Integer = 0 'から
                ' Unlike the major handler, both codes from the lookup are stored, so the dish
                ' combos are initialized for one major and minor pair.
                subfncGetChouri(uscChoriShoFrom.Prp_SelectedValue, intDai, intSho)
                pro_srtPrmkey.subSetPrmKey(intDai, intSho)
                uscRyoriFrom.subSetInit(pro_srtPrmkey, "", "", "", "")
                uscRyoriTo.subSetInit(pro_srtPrmkey, "", "", "", "")
                ' Dishes are counted on the From combo, which was initialized from the same key as
                ' To.
                If uscRyoriFrom.cmbCom.Items.Count > 0 Then
                    subSetEnabledRyori(True)
                    uscRyoriTo.cmbCom.subSelectedLastItem()
                Else
                    ' When the category has no dishes, a warning is shown and the handler returns,
                    ' leaving the visibility of the dish combos as it was.
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_ryori, pri_conGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)
                    Exit Sub
                End If
            Else
                ' Reversed minor range: To is raised to From, as in the major handler.
                If uscChoriShoFrom.Prp_SelectedValue > uscChoriShoTo.Prp_SelectedValue Then
                    uscChoriShoTo.Prp_SelectedValue = uscChoriShoFrom.Prp_SelectedValue
                Else
                    ' Several minor categories are selected, so only the dish level is hidden
                    ' while the minor combos stay visible.
                    subSetEnabledRyori(False)
                End If
            End If
        Catch exThr As clsShard.ThrowException
            exThr.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Private Sub uscRyori_evtSelectedIndexChanged() Handles uscRyoriFrom.evtSelectedIndexChanged, uscRyoriTo.evtSelectedIndexChanged
        Try
            ' The dish range only needs ordering: a To below From is set to From, so From 12 and
            ' To 7 becomes 12 to 12.
            If uscRyoriFrom.Prp_SelectedValue > uscRyoriTo.Prp_SelectedValue Then
                uscRyoriTo.Prp_SelectedValue = uscRyoriFrom.Prp_SelectedValue
            End If
        Catch exThr As clsShard.ThrowException
            exThr.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '******************************************************************************
    ' uscRdoYoushiki_evtCheckedChanged()
    ' 機能 : [様式変更処理]
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Private Sub uscRdoYoushiki_evtCheckedChanged(ByVal prm_Index As Integer) Handles uscRdoYoushiki.evtCheckedChanged
        ' The nutrient list is hidden while it is rebuilt for the new style and shown again at the
        ' end; if the rebuild throws, it stays hidden.
        Try
            '栄養価リスト非表示
            uscEiyoSelList.Visible = False

            ' Indexes 0, 1 and 2 set the style's print number; any other index leaves gmn_prt_no
            ' unchanged, and the nutrient list is still reinitialized for it.
            Select Case (prm_Index)
                Case 0   '1:料理一覧
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_RyoList
                Case 1   '2:料理詳細
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_RyouriShousai
                Case 2   '3:料理レシピ
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_RyouriRecipe
            End Select
            '栄養価リスト設定
            uscEiyoSelList.subSetInit(pro_srtPrmkey, pro_srtPrmkey.gmn_prt_no)

            '栄養価リスト設定済
            uscEiyoSelList.Visible = True
        Catch exthr As clsShard.ThrowException
            ' As the handler of a user action, this method shows errors in a message instead of
            ' rethrowing them.
            exthr.subErrMsgDisp(exthr.strClassName, exthr.strMethodName, Me.Text, exthr.Message, MessageBoxIcon.Hand, "なし")
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            exthr.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")
        Finally
            ' The cursor is reset whether or not the style change succeeded.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region " 非公開メソッド "

    '******************************************************************************
    ' subfncGetChouri()
    ' 機能 : 調理形態の大、小分類を取得
    '******************************************************************************
    Private Sub subfncGetChouri(ByVal prmHouji As Integer, ByRef prmChouriDai As Integer, ByRef prmChouriSho As Integer)
        Try
            ' Both outputs start at 0, so a display order with no matching row yields 0 and 0.
            prmChouriDai = 0
            prmChouriSho = 0
            '取得項目：調理形態大分類・小分類
            Dim strWhere As String = "表示順 =" & prmHouji
            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chouri, "", strWhere, "", "", "", Nothing)
                ' Only the first matching row is read.
                If dt.Rows.Count > 0 Then
                    ' CInt throws on a DBNull field, and the catch below wraps that exception.
                    prmChouriDai = CInt(dt.Rows(0)("調理形態大分類"))
                    prmChouriSho = CInt(dt.Rows(0)("調理形態小分類"))
                End If
            End Using
        Catch exThr As clsShard.ThrowException
            exThr.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

#Region " 公開プロパティ "

    '******************************************************************************
    ' Prp_VisibleYoushiki()
    ' 機能 : 様式の表示状態を設定する
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    <System.ComponentModel.DefaultValue(pri_conVisibleYoushiki)>
    <System.ComponentModel.Description("様式の表示状態を取得・設定します。")>
    Public Property Prp_VisibleYoushiki() As Boolean
        Get
            Return _Prp_VisibleYoushiki
        End Get
        Set(ByVal Value As Boolean)
            ' Setting the value also toggles uscRdoYoushiki, which keeps the stored flag and the
            ' radio group's visibility in step; the constructor relies on this to apply
            ' pri_conVisibleYoushiki.
            _Prp_VisibleYoushiki = Value

            If _Prp_VisibleYoushiki = True Then
                Me.uscRdoYoushiki.Visible = True
            Else
                Me.uscRdoYoushiki.Visible = False
            End If
        End Set
    End Property

#End Region

#Region " 非公開メソッド "

    '******************************************************************************
    ' subSetEnabledChoriSho()
    ' 機能 : 調理形態小分類の表示状態を設定する
    ' 履歴 : 2016.01.  新規作成
    '******************************************************************************
    Private Sub subSetEnabledChoriSho(ByVal blnVisible As Boolean)
        Try
            ' Only Visible changes and the combos keep their selected values, which is why the
            ' fncGet functions test the major and minor ranges rather than visibility.
            uscChoriShoFrom.Visible = blnVisible
            uscChoriShoTo.Visible = blnVisible
            lblChoriShoKara.Visible = blnVisible
        Catch exthr As clsShard.ThrowException
            exthr.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Shows or hides the dish From and To combos and the label between them as one group, in the
    ''' same way as subSetEnabledChoriSho.
    ''' </summary>
    Private Sub subSetEnabledRyori(ByVal blnVisible As Boolean)
        Try
            uscRyoriFrom.Visible = blnVisible
            uscRyoriTo.Visible = blnVisible
            lblRyoriKara.Visible = blnVisible
        Catch exthr As clsShard.ThrowException
            exthr.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region


End Class
