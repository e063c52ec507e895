' Base form for entering a dish name with a two-level cooking-style category. On initialisation it
' fills the controls from pro_srtPrmkey.ryori. Changing the major category rebuilds the minor
' list. On execute it validates the name, writes the inputs back into pro_srtPrmkey and closes the
' form.
Imports ComCalLib.clsShard
''' <summary>
''' 料理名設定用画面ベースフォームクラス
''' </summary>
''' <remarks></remarks>
Public Class frmBaseRyoNameSet
    Inherits frmBaseOrgSub
    ''' <summary>
    ''' Screen name, copied into pro_strGmnNm by the constructor.
    ''' </summary>
    Dim pri_strGmnNm As String = "料理名設定"

    Const pri_conMasterSave As Boolean = True
    ''' <summary>
    ''' Backing field for Prp_MasterSave; its setter also drives the checkbox visibility.
    ''' </summary>
    Private _Prp_MasterSave As Boolean

    ''' <summary>コンストラクタ</summary>
    ''' <remarks></remarks>
    Public Sub New()

        Call InitializeComponent()

        pro_strGmnNm = Me.pri_strGmnNm

        ' Assigned through the property, not the field, so that uscChouriDai's sibling checkbox
        ' visibility follows the value. This must come after InitializeComponent, which creates
        ' that checkbox.
        Prp_MasterSave = pri_conMasterSave

    End Sub

    ''' <summary>調理形態大分類変更イベントハンドラ</summary>
    ''' <remarks></remarks>
    Private Sub uscChouriDai_evtSelectedIndexChanged() Handles uscChouriDai.evtSelectedIndexChanged

        Try
            ' The key receives the new major value before uscChouriSho is reinitialised with an
            ' empty initial value, so the minor list restarts without carrying a selection over.
            pro_srtPrmkey.subSetPrmKey(uscChouriDai.Prp_SelectedValue)

            uscChouriSho.subSetInit(pro_srtPrmkey, "", "", "", "")

        Catch ex As ThrowException
            ' An event handler has no caller to rethrow to, so the error is displayed here and the
            ' handler ends.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")
        Catch ex As Exception
            ' Any other exception is wrapped, so it is shown through the same display routine.
            Dim udc_Error As ThrowException
            udc_Error = New ThrowException( _
                ex.Message _
            , ex _
            , System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
            , System.Reflection.MethodInfo.GetCurrentMethod.Name _
            , "")

            udc_Error.subErrMsgDisp(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
            , System.Reflection.MethodInfo.GetCurrentMethod.Name _
            , Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")
        End Try

    End Sub

    ''' <summary>初期化処理</summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try
            Dim cls_clsCommon As New clsCommon            '共通クラス

            ' Selection state is cleared before the combos are rebuilt from the key.
            pro_srtPrmkey.selected = False
            pro_srtPrmkey.prm_ary_key = Nothing

            cls_clsCommon.subSetIconBtn(btnExecute, My.Resources.set1, 3)

            '-----------------------------------------------------------
            ' コンボボックス設定
            '-----------------------------------------------------------
            Call uscChouriDai.subSetInit(pro_srtPrmkey, CStr(pro_srtPrmkey.ryori.t_dai), "", "", "")
            ' Same order as the change handler: initialise the major combo, store its value in the
            ' key, then initialise the minor combo.
            pro_srtPrmkey.subSetPrmKey(Me.uscChouriDai.Prp_SelectedValue)
            Call uscChouriSho.subSetInit(pro_srtPrmkey, CStr(pro_srtPrmkey.ryori.t_sho), "", "", "")

            '-----------------------------------------------------------
            ' 料理名カナ設定
            '-----------------------------------------------------------
            uscRyoName.Prp_Text = pro_srtPrmkey.ryori.name
            uscRyoKana.Prp_Text = pro_srtPrmkey.ryori.kana

        Catch udc_ThroughExe As ThrowException                 'Throwキャッチ時
            ' Appends this method to the exception's route, then rethrows the original unchanged.
            udc_ThroughExe.subAddKeiro( _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
            , System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception                           'その他キャッチ時

            Throw New ThrowException( _
                ex.Message _
                , ex _
                , System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                , System.Reflection.MethodInfo.GetCurrentMethod.Name _
                , "" _
                )
        End Try

    End Sub

    ''' <summary>実行処理</summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrExecute()

        ' A name of only spaces counts as empty. The warning is shown and focus moves to the
        ' field, and nothing is written to the key or closed.
        If Me.uscRyoName.Prp_Text.Trim.Length = 0 Then
            Call fncShowMessage(clsEnum.e_msg_no.w_no_set, Me.Text, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "料理名", False)
            Me.uscRyoName.Focus()
            Exit Sub
        End If

        '--------------------------------------------------------------------------------
        ' 実行
        '--------------------------------------------------------------------------------

        ' パラメータの設定
        Call pro_srtPrmkey.subSetKey()

        pro_srtPrmkey.ryori.name = Me.uscRyoName.Prp_Text
        pro_srtPrmkey.ryori.kana = Me.uscRyoKana.Prp_Text
        pro_srtPrmkey.ryori.t_dai = Me.uscChouriDai.Prp_SelectedValue
        pro_srtPrmkey.ryori.t_sho = Me.uscChouriSho.Prp_SelectedValue
        ' Number and both type codes are reset to 0 rather than kept from the key.
        pro_srtPrmkey.ryori.ryo_no = 0
        pro_srtPrmkey.ryori.zai_kbn = 0
        pro_srtPrmkey.ryori.ryo_kbn = 0
        ' The checkbox becomes "1" or "0" and is read even when the checkbox is hidden.
        pro_srtPrmkey.subSetPrmKey(If(Me.uscChkMstUpd.Prp_Checked, "1", "0"))

        '画面遷移
        Call subOvrFormClose()

    End Sub
    ''' <summary>
    ''' Default True matches pri_conMasterSave.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True) _
    , System.ComponentModel.Description("マスター登録遷移可否を取得、設定します。")> _
    Public Property Prp_MasterSave() As Boolean
        Get
            Return Me._Prp_MasterSave
        End Get
        Set(ByVal value As Boolean)
            Me._Prp_MasterSave = value
            Me.uscChkMstUpd.Visible = value
            ' Repaints so the show or hide takes effect at once.
            Me.Invalidate()
        End Set
    End Property
End Class
