' A shared print form for nutrition totals that adds menu-kind choices (planned, actual, draft by
' number, draft by reference date) to frmBasePrintKon, along with a leftover option, a
' food-composition range, a facility class and a conversion rate. The constructor applies three
' visibility properties, and subOvrInitBefore fills the facility combo and sets defaults. Both
' that method and every radio change go through subRdoShuruiSelect, which sets pro_intKonKind,
' switches uscDate into or out of draft mode, enables only the controls that kind uses and
' finishes with subSetKanzan. Derived forms read the choices back through the fncGet functions,
' several of which return -1 when their control is disabled.
Option Strict On

Option Explicit On
Imports System.Reflection

''' <summary>
''' 栄養計印刷の基本フォーム
''' </summary>
''' <remarks>栄養計印刷フォームの基本クラス</remarks>
Public Class frmBasePrintEiyoGen
    Inherits frmBasePrintKon
    '-------------------------------------------------------------------------------
    '   列挙定数
    '-------------------------------------------------------------------------------
    ''' <summary>
    ''' 種別ラジオボタンインデックス
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_idx_shurui As Integer
        ''' <summary>
        ''' Each value equals a button index of uscRdoShurui; subRdoShuruiSelect and fncGetShurui
        ''' compare the selected index against these values.
        ''' </summary>
        yti = 0 '予定献立
        jsk = 1 '実績献立
        gen_no = 2 '原案献立(No指定)
        gen_day = 3 '原案献立(基準日あり)
    End Enum

    ''' <summary>
    ''' 残食量インデックス
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_idx_zanshoku As Integer
        ''' <summary>
        ''' Button indexes of uscRdoZanshoku, which fncGetZanshoku maps to clsEnum.e_zanshoku
        ''' values.
        ''' </summary>
        yes = 0 '加味する
        no = 1  '加味しない
    End Enum
    '-------------------------------------------------------------------------------
    '   定数宣言
    '-------------------------------------------------------------------------------
    ''' <summary>
    ''' 残食量の初期値
    ''' </summary>
    ''' <remarks>デフォルトでは表示する</remarks>
    Private Const pri_conVisibleZanshoku As Boolean = True
    ''' <summary>
    ''' 食品構成の初期値
    ''' </summary>
    ''' <remarks>デフォルトでは表示する</remarks>
    Private Const pri_conVisibleKousei As Boolean = True
    ''' <summary>
    ''' 施設区分の初期値
    ''' </summary>
    ''' <remarks>デフォルトでは表示する</remarks>
    Private Const pri_conVisibleSisetuKbn As Boolean = True
    '-------------------------------------------------------------------------------
    '   内部変数宣言
    '-------------------------------------------------------------------------------
    ''' <summary>
    ''' 残食量の表示状態を取得・設定する
    ''' </summary>
    ''' <value>True:表示する/False:表示しない</value>
    ''' <returns>True:表示する/False:表示しない</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("残食量の表示状態を取得・設定します。"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleZanshoku() As Boolean
        Get
            Return _Prp_VisibleZanshoku
        End Get
        Set(ByVal value As Boolean)
            ' The flag is stored first and then copied to the radio control's Visible, so the
            ' getter and the control always agree after a set.
            _Prp_VisibleZanshoku = value
            If _Prp_VisibleZanshoku = True Then
                'True:表示する
                uscRdoZanshoku.Visible = True
            Else
                uscRdoZanshoku.Visible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field, False until the constructor assigns the True default through the property.
    ''' </summary>
    Private _Prp_VisibleZanshoku As Boolean

    ''' <summary>
    ''' 食品構成の表示状態を取得・設定する
    ''' </summary>
    ''' <value>True:表示する/False:表示しない</value>
    ''' <returns>True:表示する/False:表示しない</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("食品構成の表示状態を取得・設定します。"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleKousei() As Boolean
        Get
            Return _Prp_VisibleKousei
        End Get
        Set(ByVal value As Boolean)
            ' Hiding the combo also skips the food-composition required check in
            ' fncOvrChkInputData, which only runs while the combo is visible.
            _Prp_VisibleKousei = value
            If _Prp_VisibleKousei = True Then
                'True:表示する
                uscShnKsiCmb.Visible = True
            Else
                uscShnKsiCmb.Visible = False
            End If
        End Set
    End Property
    Private _Prp_VisibleKousei As Boolean
    ''' <summary>
    ''' 施設区分の表示状態を取得・設定する
    ''' </summary>
    ''' <value>True:表示する/False:表示しない</value>
    ''' <returns>True:表示する/False:表示しない</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("施設区分の表示状態を取得・設定します。"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleSisetuKbn() As Boolean
        Get
            Return _Prp_VisibleSisetuKbn
        End Get
        Set(ByVal value As Boolean)
            _Prp_VisibleSisetuKbn = value
            If _Prp_VisibleSisetuKbn = True Then
                'True:表示する
                uscSisetuKbn.Visible = True
            Else
                ' When hidden, uscKanzan is moved to x = 10 on the hidden combo's row to take its
                ' place; setting True again shows the combo but leaves uscKanzan where it was
                ' moved.
                uscSisetuKbn.Visible = False
                uscKanzan.Location = New Point(10, uscSisetuKbn.Location.Y)
            End If
        End Set
    End Property
    Private _Prp_VisibleSisetuKbn As Boolean
    '-------------------------------------------------------------------------------
    '   共通処理
    '-------------------------------------------------------------------------------
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        'プロパティ初期値
        Prp_VisibleZanshoku = pri_conVisibleZanshoku
        ' The setters touch controls, so they run only after InitializeComponent has created them.
        Prp_VisibleKousei = pri_conVisibleKousei
        Prp_VisibleSisetuKbn = pri_conVisibleSisetuKbn
    End Sub
    ''' <summary>
    ''' 日付選択処理
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub uscDate_evtSelected( _
                            ByVal fromTo As ComCalLib.clsEnum.e_from_to, _
                            ByVal prmkey As ComCalLib.clsShard.srtPrmKey) Handles uscDate.evtSelected
        ' The layout of prmkey.select_inf depends on the mode. For planned or actual menus, index
        ' 0 is the school, 3 the branch and 4 the date. For draft menus, index 4 is the branch and
        ' index 1 gets "01" appended, so the field is set to the first day of that year-month.
        Try
            Dim ymd As String
            '予定・実績献立
            If uscDate.Prp_Genan = False Then
                uscSchoolCmb.Prp_SelectedValue = CType(prmkey.select_inf(0), Integer)
                uscEdaCmb.Prp_SelectedValue = CType(prmkey.select_inf(3), Integer)
                ymd = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(4), True)
            Else
                '原案のYMD取得
                If uscDate.Prp_ListMode = clsEnum.e_list_mode.gen_date Then
                    ' Only the reference-date draft list carries a facility in prmkey.sisetu; the
                    ' numbered draft mode keeps the school combo disabled.
                    uscSchoolCmb.Prp_SelectedValue = CInt(prmkey.sisetu)
                End If
                uscEdaCmb.Prp_SelectedValue = CType(prmkey.select_inf(4), Integer)
                ymd = pro_clsDate.fncSetYmdSlash(prmkey.select_inf(1) & "01", True)
            End If
            ' The converted date goes to the from or to end, depending on which end the user was
            ' picking.
            If fromTo = clsEnum.e_from_to.date_from Then
                uscDate.Prp_FromDate = CDate(ymd)
            Else
                uscDate.Prp_ToDate = CDate(ymd)
            End If
        Catch ex As clsShard.ThrowException
            ' As an event handler this shows the error instead of rethrowing it, and Finally
            ' restores the default cursor whether or not it failed.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Text, ex.Message)
        Catch ex As Exception
            Dim clsExp As New clsShard.ThrowException(ex.Message, ex, _
                           MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                           MethodInfo.GetCurrentMethod().Name)
            '上位に投げない場合にはエラーメッセージを表示
            clsExp.subErrMsgDisp( _
                           MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                           MethodInfo.GetCurrentMethod().Name, Text, ex.Message)
        Finally
            Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' A new facility class changes the conversion rate, so it is recomputed; errors are wrapped
    ''' with the call path and rethrown.
    ''' </summary>
    Private Sub uscSisetuKbn_evtSelectedIndexChanged() Handles uscSisetuKbn.evtSelectedIndexChanged

        Try
            '換算率を設定
            subSetKanzan()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro( _
                            MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                            MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception

            Dim clsExp As New clsShard.ThrowException(ex.Message, ex, _
                           MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                           MethodInfo.GetCurrentMethod().Name)
            '上位に投げる
            Throw clsExp
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Radio changes reuse the same enabling logic that initialization applies for index 0.
    ''' </summary>
    Private Sub uscRdoShurui_CheckedChanged(ByVal prm_Index As Integer) Handles uscRdoShurui.evtCheckedChanged
        subRdoShuruiSelect(prm_Index)
    End Sub
    ''' <summary>
    ''' 初期設定処理前
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()

        Try
            'スーパークラスの処理を行う
            MyBase.subOvrInitBefore()

            ' The base initialization runs first; the composition combo is then set up from
            ' pro_srtPrmkey and the facility combo is bound with KEY1 as value and 施設区分名 as text.
            uscShnKsiCmb.subSetInit(pro_srtPrmkey)
            '施設種別コンボボックス
            uscSisetuKbn.subSetDataSource("KEY1", "施設区分名", pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_sisetukbn))
            ' Facility class 3 is the initial selection; fncGetSchoolKbn returns it until the user
            ' changes it.
            uscSisetuKbn.Prp_SelectedValue = 3
            '種別の設定
            uscRdoZanshoku.Prp_BtnSelectedIdx = 0
            ' Only the enabled states for the planned kind are applied here; uscRdoShurui's own
            ' selected index is not set in this method.
            subRdoShuruiSelect(0)


            uscShnKsiCmb.subSetBackColor(BackColor)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro( _
                            MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                            MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception

            Dim clsExp As New clsShard.ThrowException(ex.Message, ex, _
                           MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                           MethodInfo.GetCurrentMethod().Name)
            '上位に投げる
            Throw clsExp
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' 栄養価の種別の選択処理
    ''' </summary>
    ''' <param name="prm_Index"></param>
    ''' <remarks></remarks>
    Protected Sub subRdoShuruiSelect(ByVal prm_Index As Integer)
        ' Every dependent control is disabled and draft mode cleared first, so each case only
        ' enables what its kind needs. An index outside 0–3 leaves all of them disabled and
        ' pro_intKonKind unchanged.
        uscSchoolCmb.Enabled = False
        uscSisetuKbn.Enabled = False
        uscKanzan.Enabled = False
        uscRdoZanshoku.Enabled = False
        uscDate.Prp_Genan = False
        Select Case prm_Index
            Case c_idx_shurui.yti
                pro_intKonKind = clsEnum.e_kon_kind.yotei
                uscSchoolCmb.Enabled = True
            Case c_idx_shurui.jsk
                pro_intKonKind = clsEnum.e_kon_kind.jisseki
                uscSchoolCmb.Enabled = True
                uscRdoZanshoku.Enabled = True
            ' Numbered drafts choose by facility class rather than school, so uscSisetuKbn is
            ' enabled and uscSchoolCmb stays off; the reference-date draft does the opposite.
            Case c_idx_shurui.gen_no 'No指定
                pro_intKonKind = clsEnum.e_kon_kind.genan
                uscDate.Prp_Genan = True
                uscDate.Prp_ListMode = clsEnum.e_list_mode.none
                uscSisetuKbn.Enabled = True
                uscKanzan.Enabled = True
            Case c_idx_shurui.gen_day '基準日指定
                pro_intKonKind = clsEnum.e_kon_kind.genan
                uscDate.Prp_Genan = True
                uscDate.Prp_ListMode = clsEnum.e_list_mode.gen_date
                uscSchoolCmb.Enabled = True
                uscKanzan.Enabled = True
        End Select
        ' This runs last because subSetKanzan reads the pro_intKonKind value just assigned above.
        subSetKanzan()
    End Sub
    ''' <summary>
    ''' 入力チェック処理（オーバーライド用）
    ''' </summary>
    ''' <returns>True:ＯＫ／False:NG</returns>
    ''' <remarks>入力チェック処理（オーバーライド用）</remarks>
    Protected Overrides Function fncOvrChkInputData() As Boolean
        ' The result stays False unless every check passes, so each Exit Function returns False.
        Dim wrk_blnChk As Boolean = False

        Dim wrk_blnKonChk As Boolean = False
        '入力チェック
        wrk_blnKonChk = MyBase.fncOvrChkInputData()
        If wrk_blnKonChk = False Then
            Exit Function
        End If

        '食品構成必須チェック
        '条件指定されていた場合
        If uscShnKsiCmb.Visible = True Then
            ' Or evaluates both checks even when the first fails, so both routines run with the
            ' screen name pro_strGmnNm before focus moves to the combo.
            If (uscShnKsiCmb.fncChkItemCount(pro_strGmnNm) = False) Or _
               (uscShnKsiCmb.fncChkInputData(pro_strGmnNm) = False) Then '必須項目が入力されていない場合
                uscShnKsiCmb.Focus()
                Exit Function
            End If
        End If

        wrk_blnChk = True

        Return wrk_blnChk
    End Function
    '--------------------------------------------------------------------------------
    '
    '       処理説明：学校コンポボックス変更時のオーバーライド
    '       関 数 名：subOvrChangedSchoolCmb
    '       機能説明：なし
    '       制約　　：なし
    '       備　考　：なし
    '       管理番号：L0K00000BF07
    '
    '--------------------------------------------------------------------------------
    Protected Overrides Sub subOvrChangedSchoolCmb()
        ' A school change can alter the conversion rate, so it is refreshed the same way as a
        ' facility-class change.
        subSetKanzan()
    End Sub
    ''' <summary>
    ''' 換算率を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetKanzan()
        ' Only draft menus show a computed rate; for planned or actual kinds the text keeps
        ' whatever it last held.
        If pro_intKonKind = clsEnum.e_kon_kind.genan Then
            uscKanzan.Prp_Text = CStr(fncOvrGetKanzan)
        End If
    End Sub
    ''' <summary>
    ''' 換算値をしゅとくする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrGetKanzan() As Double
        ' The base rate is 1, so a draft shows "1" unless a derived form overrides this.
        fncOvrGetKanzan = 1
    End Function

    ''' <summary>
    ''' 種別フィールドを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShuruiNm() As String
        ' Returns the caption of the selected kind button rather than its index.
        fncGetShuruiNm = uscRdoShurui.fncGetBtnSelectedTitle
    End Function
    ''' <summary>
    ''' 種別フィールドを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShurui() As clsEnum.e_kon_kind
        fncGetShurui = CType(-1, clsEnum.e_kon_kind)
        ' Indexes 0 and 1 map to planned and actual; any other index, including both draft
        ' buttons, yields genan, so the -1 start value is replaced on every path.
        Select Case uscRdoShurui.Prp_BtnSelectedIdx
            Case c_idx_shurui.yti
                fncGetShurui = clsEnum.e_kon_kind.yotei
            Case c_idx_shurui.jsk
                fncGetShurui = clsEnum.e_kon_kind.jisseki
            Case Else '原案
                fncGetShurui = clsEnum.e_kon_kind.genan
        End Select
    End Function

    ''' <summary>
    ''' 残食を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetZanshoku() As clsEnum.e_zanshoku
        ' The -1 start value remains when the leftover radio is disabled, which happens for every
        ' kind except actual, or when its index is neither 0 nor 1.
        fncGetZanshoku = CType(-1, clsEnum.e_zanshoku)
        If uscRdoZanshoku.Enabled Then
            Select Case uscRdoZanshoku.Prp_BtnSelectedIdx
                Case c_idx_zanshoku.yes
                    fncGetZanshoku = clsEnum.e_zanshoku.yes
                Case c_idx_zanshoku.no
                    fncGetZanshoku = clsEnum.e_zanshoku.no
            End Select
        End If
    End Function
    ''' <summary>
    ''' 食品構成Ｆを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShnKsiCdS() As Integer
        ' The F and T values give the two ends of the food-composition range; each is -1 while the
        ' combo is disabled.
        fncGetShnKsiCdS = -1
        If uscShnKsiCmb.Enabled Then
            fncGetShnKsiCdS = uscShnKsiCmb.Prp_SelectedValueF
        End If
    End Function
    ''' <summary>
    ''' 食品構成Ｔを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShnKsiCdE() As Integer
        fncGetShnKsiCdE = -1
        If uscShnKsiCmb.Enabled Then
            fncGetShnKsiCdE = uscShnKsiCmb.Prp_SelectedValueT
        End If
    End Function
    ''' <summary>
    ''' 学校区分値を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetSchoolKbn() As Integer
        ' Returns the facility-class combo's value, such as the 3 set during initialization,
        ' whether or not the combo is enabled.
        fncGetSchoolKbn = uscSisetuKbn.Prp_SelectedValue
    End Function

    ''' <summary>
    ''' 学校区分を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetSchoolKbnNm() As String
        ' Returns the displayed facility-class text with surrounding spaces trimmed.
        fncGetSchoolKbnNm = uscSisetuKbn.fncGetSelectedText.Trim
    End Function

End Class
