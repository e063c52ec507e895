''' <summary>
''' A base print-condition form that adds a kind selector, a leftover-amount selector and a
''' food-composition range combo to the screen it inherits from. Choosing a kind in uscRdoShurui
''' sets the inherited pro_intKonKind and enables or disables uscRdoZanshoku. subOvrInitBefore sets
''' the defaults after the base initialisation. fncOvrChkInputData adds combo checks after the base
''' checks. The getter functions turn control state into enum values or codes for derived forms,
''' with -1 meaning "not set".
''' </summary>
Public Class frmBasePrintEiyo

#Region "フィールド"

    ''' <summary>
    '''食品構成選択コンボボックスの表示状態設定   
    ''' </summary>
    ''' <remarks></remarks>
    Const pri_conVisibleKousei As Boolean = True

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' The property is assigned only after InitializeComponent because its setter touches
    ''' uscShnKsiCmb, which is created there.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Prp_VisibleKousei = pri_conVisibleKousei

    End Sub

#End Region

#Region "列挙定数"

    ''' <summary>
    ''' 献立種別一覧
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_idx_shurui
        ''' <summary>
        ''' The implicit values yti = 0 and jsk = 1 are compared directly with the radio group's
        ''' selected index, so they must follow the button order.
        ''' </summary>
        yti
        jsk
    End Enum

    ''' <summary>
    ''' 残食量一覧
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_idx_zanshoku
        ''' <summary>
        ''' As with c_idx_shurui, yes = 0 and no = 1 must match the button order of uscRdoZanshoku.
        ''' </summary>
        yes
        no
    End Enum

#End Region

#Region "イベント"

    ''' <summary>
    ''' Index 0 (yti) means yotei and disables the leftover selector. Any other index means jisseki
    ''' and enables it.
    ''' </summary>
    Private Sub uscRdoShurui_CheckedChanged(ByVal prm_Index As Integer) Handles uscRdoShurui.evtCheckedChanged

        ' 実績・予定切替

        If prm_Index = c_idx_shurui.yti Then

            uscRdoZanshoku.Enabled = False
            pro_intKonKind = clsEnum.e_kon_kind.yotei

        Else

            uscRdoZanshoku.Enabled = True
            pro_intKonKind = clsEnum.e_kon_kind.jisseki

        End If

    End Sub

#End Region

#Region "オーバーライドメソッド"

    Protected Overrides Sub subOvrInitBefore()

        Try

            MyBase.subOvrInitBefore()

            uscShnKsiCmb.subSetInit(pro_srtPrmkey, "", "")

            ' 種別初期値設定
            uscRdoShurui.Prp_BtnSelectedIdx = c_idx_shurui.yti

            ' 残食量設定
            uscRdoZanshoku.Prp_BtnSelectedIdx = c_idx_zanshoku.yes
            ' Disabled to match the yti default, so fncGetZanshoku returns -1 until jsk is chosen.
            uscRdoZanshoku.Enabled = False

            ' 画面構成データセット
            pro_intKonKind = clsEnum.e_kon_kind.yotei

            ' コントロール色を画面背景色と合わせる
            uscShnKsiCmb.subSetBackColor(Me.BackColor)

        Catch ex As clsShard.ThrowException

            ' Appends this type and method to the exception's route, then rethrows the same
            ' exception.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            ' Any other exception is wrapped with its message and this method's location, so
            ' callers only see clsShard.ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' 印刷前入力チェック
    ''' </summary>
    ''' <returns>[True]:正常,[False]:異常</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrChkInputData() As Boolean

        Dim blnReturn As Boolean = False

        ' The base checks run first. On failure the function exits early and returns False.
        blnReturn = MyBase.fncOvrChkInputData()

        If blnReturn = False Then

            Exit Function

        End If

        ' 食品構成
        If uscShnKsiCmb.Visible = True Then

            ' Or, not OrElse, so both combo checks run even when the item count check has already
            ' failed. The combo is validated only while visible.
            If uscShnKsiCmb.fncChkItemCount(pro_strGmnNm) = False _
                Or uscShnKsiCmb.fncChkInputData(pro_strGmnNm) = False Then

                uscShnKsiCmb.Focus()

                Exit Function

            End If

        End If

        blnReturn = True

        Return blnReturn

    End Function

#End Region

#Region "ユーザーメソッド"

    ''' <summary>
    ''' 種別名の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShuruiNm() As String

        Return uscRdoShurui.fncGetBtnSelectedTitle

    End Function

    ''' <summary>
    ''' 種別の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShurui() As clsEnum.e_kon_kind
        ' Stays -1 if the selected index matches neither button.
        Dim enmReturn As clsEnum.e_kon_kind = -1

        Select Case uscRdoShurui.Prp_BtnSelectedIdx

            Case c_idx_shurui.yti
                enmReturn = clsEnum.e_kon_kind.yotei

            Case c_idx_shurui.jsk
                enmReturn = clsEnum.e_kon_kind.jisseki

        End Select

        Return enmReturn

    End Function

    ''' <summary>
    ''' 残食量の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetZanshoku() As clsEnum.e_zanshoku
        Dim enmReturn As clsEnum.e_zanshoku = -1

        ' A disabled selector (kind yti) yields -1 whatever button is selected.
        If uscRdoZanshoku.Enabled Then
            Select Case uscRdoZanshoku.Prp_BtnSelectedIdx

                Case c_idx_zanshoku.yes
                    enmReturn = clsEnum.e_zanshoku.yes

                Case c_idx_zanshoku.no
                    enmReturn = clsEnum.e_zanshoku.no

            End Select
        End If

        Return enmReturn

    End Function

    ''' <summary>
    ''' 食品構成開始の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShnKsiCdS() As Integer

        Dim intReturn As Integer = -1

        ' Prp_SelectedValueF is the range start. A disabled combo gives -1.
        If uscShnKsiCmb.Enabled Then
            intReturn = uscShnKsiCmb.Prp_SelectedValueF
        End If

        Return intReturn

    End Function

    ''' <summary>
    ''' 食品構成終了の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShnKsiCdE() As Integer

        Dim intReturn As Integer = -1

        If uscShnKsiCmb.Enabled Then
            ' Prp_SelectedValueT is the range end, read under the same Enabled rule as
            ' fncGetShnKsiCdS.
            intReturn = uscShnKsiCmb.Prp_SelectedValueT
        End If

        Return intReturn

    End Function

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' 食品構成の表示状態を取得・設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(pri_conVisibleKousei), System.ComponentModel.Description("食品構成の表示状態を取得・設定します。")> _
    Public Property Prp_VisibleKousei() As Boolean
        Get
            Return _Prp_VisibleKousei
        End Get
        Set(ByVal value As Boolean)
            _Prp_VisibleKousei = value
            ' The flag drives the combo's visibility. fncOvrChkInputData skips the combo checks
            ' while the combo is hidden.
            If _Prp_VisibleKousei = True Then
                Me.uscShnKsiCmb.Visible = True
            Else
                Me.uscShnKsiCmb.Visible = False
            End If
        End Set
    End Property
    Private _Prp_VisibleKousei As Boolean

#End Region

End Class
