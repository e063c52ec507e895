' Provides the print form for the food list, built on frmBasePrintOrg. The constructor sets the
' screen title, and the subOvrInitBefore override prepares the nutrient selector and the food-code
' range control. A radio group then picks one of six layouts and writes the matching report number
' into pro_srtPrmkey.gmn_prt_no, the key shared with the base form. The protected getters read the
' current range bounds straight from uscShnCode when called. Event handlers show their own errors,
' while the init override adds its route and rethrows to its caller.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Reflection.MethodInfo
Imports System.Reflection.MethodBase

Public Class frmBasePrintMasShnList
    Inherits frmBasePrintOrg

#Region "定数"
    ''' <summary>
    ''' Copied into pro_strGmnNm by the constructor, which is how the base form receives this
    ''' screen's title.
    ''' </summary>
    Private Const pri_conGmnNm As String = "食品一覧"                                 'タイトル

#End Region

    '様式１～様式６用の定数
    Private Const pri_conGmnPrtNo_1 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList1
    ''' <summary>
    ''' The six constants match e_gmn_prt_no members 1 to 6, in the same order as radio indexes 0 to
    ''' 5 in the selection handler.
    ''' </summary>
    Private Const pri_conGmnPrtNo_2 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList2
    Private Const pri_conGmnPrtNo_3 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList3
    Private Const pri_conGmnPrtNo_4 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList4
    Private Const pri_conGmnPrtNo_5 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList5
    Private Const pri_conGmnPrtNo_6 As clsEnum.e_gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList6


#Region "New"
    '----------------------------------------------------------------------
    '　機能：immediate(FormNoShow)　事前にインスタンスを作っておくこと
    '　引数：なし
    '　戻値：なし
    '----------------------------------------------------------------------
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_conGmnNm

    End Sub

#End Region

#Region "UscRadioGrpEx_evtCheckedChanged"
    '----------------------------------------------------------------------
    '　機能：帳票タイトル選択イベント
    '　引数：int    prm_Index
    '　戻値：なし
    '　備考：
    '----------------------------------------------------------------------
    Private Sub UscRadioGrpEx_evtCheckedChanged(ByVal prm_Index As Integer) Handles UscRadioGrpEx.evtCheckedChanged

        ' Redraw is suppressed before the enable state and report number change. The Finally block
        ' turns it back on even when an exception occurs.
        Try
            '再描画の抑止
            pro_clsCom.subRedraw(Me, True)

            ' The selector is disabled first and re-enabled only for index 4. This means every
            ' other layout leaves it disabled. Index 4 maps to p_ShnList5, the same number the
            ' selector is initialised with.
            uscEiyoSelList.Enabled = False
            If prm_Index = 4 Then
                uscEiyoSelList.Enabled = True
            End If

            ' Index n selects p_ShnList(n+1), so index 2 gives p_ShnList3. An index outside 0 to
            ' 5, such as -1, matches no Case and leaves gmn_prt_no at its previous value.
            Select Case prm_Index
                Case 0
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList1
                Case 1
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList2
                Case 2
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList3
                Case 3
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList4
                Case 4
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList5
                Case 5
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_ShnList6
            End Select

        Catch ex As clsShard.ThrowException
            ' A ThrowException already carries the class and method where it was raised, so those
            ' are shown instead of this handler's.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception

            ' Any other exception is wrapped with this method's type and name, so the message has
            ' the same form as the ThrowException case.
            Dim cls As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            cls.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
            '^^^^^^^^^^^^^^^^^^^^^^^
            '共通化例外処理 end
            '^^^^^^^^^^^^^^^^^^^^^^^
        Finally
            '再描画の開始
            pro_clsCom.subRedraw(Me, False)
            ' The cursor is reset on every exit path, successful or not.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "食品コード"
    '----------------------------------------------------------------------
    '　機能：食品コード選択
    '　引数：srtPrmKey    prmkey
    '　戻値：なし
    '　備考：
    '----------------------------------------------------------------------
    Private Sub uscShnCode_evtSelected(ByRef prmkey As clsShard.srtPrmKey) Handles uscShnCode.evtSelected

        Try

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception

            Dim cls As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            cls.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
            '^^^^^^^^^^^^^^^^^^^^^^^
            '共通化例外処理 end
            '^^^^^^^^^^^^^^^^^^^^^^^
        Finally
            ' Each selection event ends here, returning the cursor to the default.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '----------------------------------------------------------------------
    '　機能：食品コード選択
    '　引数：e_from_to    fromTo
    '　　　　srtPrmKey    prmkey
    '　戻値：なし
    '　備考：
    '----------------------------------------------------------------------
    Private Sub uscShnCode_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscShnCode.evtBtnClick

        ' prmkey is ByRef, so values set here reach the caller that raised the button event.
        ' fromTo chooses whether the From or To side of uscShnCode supplies them.
        Try
            '選択中の食品群・コードを設定する
            If fromTo = clsEnum.e_from_to.date_from Then
                ' The group is copied only when it is positive, and the code only when both the
                ' group and the code are positive. For example, From group 3 with code 0 sets
                ' shnGun to 3 and leaves shnCode as it came in. A group of 0 leaves both fields
                ' untouched.
                If uscShnCode.Prp_FromGunValue > 0 Then
                    prmkey.shnGun = uscShnCode.Prp_FromGunValue
                    If uscShnCode.Prp_FromCodeValue > 0 Then
                        prmkey.shnCode = uscShnCode.Prp_FromCodeValue
                    End If
                End If
            Else
                ' Every non-From value of fromTo takes this branch, which applies the same
                ' positive checks to the To side.
                If uscShnCode.Prp_ToGunValue > 0 Then
                    prmkey.shnGun = uscShnCode.Prp_ToGunValue
                    If uscShnCode.Prp_ToCodeValue > 0 Then
                        prmkey.shnCode = uscShnCode.Prp_ToCodeValue
                    End If
                End If
            End If

        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
        Catch ex As Exception

            Dim cls As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            cls.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Text, ex.Message, MessageBoxIcon.Error, "なし")
            '^^^^^^^^^^^^^^^^^^^^^^^
            '共通化例外処理 end
            '^^^^^^^^^^^^^^^^^^^^^^^
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "初期化処理（スプレッド設定以外）"
    '----------------------------------------------------------------------
    '　機能：コントロール更新(初期化処理（スプレッド設定以外）)
    '　引数：なし
    '　戻値：なし
    '----------------------------------------------------------------------
    Protected Overrides Sub subOvrInitBefore()

        Try

            ' The base initialisation runs before this form's controls are set up.
            MyBase.subOvrInitBefore()

            ' The selector is set up for layout p_ShnList5 and left disabled. The radio handler
            ' enables it only when index 4 is chosen.
            uscEiyoSelList.subSetInit(pro_srtPrmkey, clsEnum.e_gmn_prt_no.p_ShnList5)
            uscEiyoSelList.Enabled = False

            uscShnCode.Enabled = True
            ' The food-code control gets the same shared pro_srtPrmkey that the radio handler
            ' later updates.
            uscShnCode.subSetInit(pro_srtPrmkey)

        Catch ex As clsShard.ThrowException
            ' This method is added to the exception's route, and the plain Throw rethrows it with
            ' its stack intact. The caller is responsible for displaying it.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            ' Unexpected exceptions are wrapped in a ThrowException named for this method, so
            ' callers always receive that type.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            '^^^^^^^^^^^^^^^^^^^^^^^
            '共通化例外処理 end
            '^^^^^^^^^^^^^^^^^^^^^^^
        End Try
    End Sub

#End Region

#Region "帳票選択処理"
    '----------------------------------------------------------------------
    '　機能：帳票選択処理
    '　引数：なし
    '　戻値：選択中の様式のインデックス
    '----------------------------------------------------------------------
    Protected Function fncGetYousiki() As Integer

        ' Returns the selected radio index as the control reports it.
        Return UscRadioGrpEx.Prp_BtnSelectedIdx()

    End Function
#End Region

#Region "食品群Sel"
    '----------------------------------------------------------------------
    '　機能：食品群Sel
    '　引数：なし
    '　戻値：開始食品群
    '----------------------------------------------------------------------
    Protected Function fncGetGunS() As Integer
        ' Reads the control's live value at call time with no caching, so a later change in
        ' uscShnCode shows up on the next call.
        Return uscShnCode.Prp_FromGunValue

    End Function
#End Region

#Region "食品群Eel"
    '----------------------------------------------------------------------
    '　機能：食品群Eel
    '　引数：なし
    '　戻値：終了食品群
    '----------------------------------------------------------------------
    Protected Function fncGetGunE() As Integer
        ' The end group comes from the To side, pairing with fncGetGunS to give the group range.
        Return uscShnCode.Prp_ToGunValue

    End Function
#End Region

#Region "食品コードS"
    '----------------------------------------------------------------------
    '　機能：食品コードS
    '　引数：なし
    '　戻値：開始食品コード
    '----------------------------------------------------------------------
    Protected Function fncGetCodeS() As Integer

        ' The start code is returned even when it is 0. Unlike the button handler, these getters
        ' apply no positive check.
        Return uscShnCode.Prp_FromCodeValue

    End Function
#End Region

#Region "食品コードE"
    '----------------------------------------------------------------------
    '　機能：食品コードE
    '　引数：なし
    '　戻値：終了食品コード
    '----------------------------------------------------------------------
    Protected Function fncGetCodeE() As Integer
        ' Together with fncGetCodeS, this gives the code range as read from uscShnCode.
        Return uscShnCode.Prp_ToCodeValue

    End Function
#End Region

#Region "食品枝S"
    '----------------------------------------------------------------------
    '　機能：食品枝S
    '　引数：なし
    '　戻値：開始食品枝
    '----------------------------------------------------------------------
    Protected Function fncGetEdaS() As String
        ' The branch values are Strings, unlike the Integer group and code values, so callers
        ' compare them as text.
        Return uscShnCode.Prp_FromEdaValue

    End Function
#End Region

#Region "食品枝E"
    '----------------------------------------------------------------------
    '　機能：食品枝E
    '　引数：なし
    '　戻値：終了食品枝
    '----------------------------------------------------------------------
    Protected Function fncGetEdaE() As String
        ' The end branch comes from the To side, matching fncGetEdaS.
        Return uscShnCode.Prp_ToEdaValue

    End Function
#End Region

End Class
