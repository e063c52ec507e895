''' <summary>
''' Joins two child food-code pickers, uscFrom and uscTo, into one range input of group, code and
''' branch, and keeps the range from running backwards. When a value changes on either side,
''' subGunChanged, subCodeChanged and subEdaChanged run as a cascade. Each one compares one level,
''' raises the To side to the From side when From is ahead, and passes on to the next level only
''' when the higher levels are equal. Values picked in the food search screen arrive through a
''' child's evtSelected and go through the same cascade, with pri_blnLoadFlg holding it back while
''' the From side is being filled. Button clicks on either child are relayed to the main screen with
''' a side marker, and the public properties read and write the children's controls directly.
''' </summary>
Public Class uscShnCodeFromTo
    Inherits ComCalLib.uscBaseOrg
    '***********************************************************
    '   機能               : 食品コードFrom-To(2013年仕様用)処理を行うクラス
    '***********************************************************
    'コンストラクタ
    '**********************************************************
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The mode and the group maximum go straight into their backing fields, so the constructor
        ' does not push them to the children; only the Prp_VisibleEda and Prp_GunMaxValue setters
        ' do that.
        _Prp_VisibleMode = pri_conVisibleMode
        _Prp_GunMaxValue = pri_conShnGunMaxValue
        ' These six go through the property setters, which write into the child controls, so they
        ' must come after InitializeComponent; the range starts at group 1, code 1 and ends at
        ' group 99, code 999.
        Prp_FromGunValue = pri_FromShnGun
        Prp_FromCodeValue = pri_FromShnCode
        Prp_FromEdaValue = pri_FromShnEda
        Prp_ToGunValue = pri_ToShnGun
        Prp_ToCodeValue = pri_ToShnCode
        Prp_ToEdaValue = pri_ToShnEda
    End Sub

#Region " Method Set Users"
    '***********************************************************
    '   機能               : フォームロード時の初期処理（Mainで実行）
    '
    '   備考               : prmkey       ：メイン画面が保持している管理情報
    '***********************************************************
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey)

        ' Both children get the same management key before the key is kept here.
        uscFrom.subSetInit(prmKey)  '食品選択処理（FROM）
        uscTo.subSetInit(prmKey)    '食品選択処理（TO）

        pri_srtPrmkey = prmKey
    End Sub
#End Region

#Region "Method Private"
    '***********************************************************
    '   機能               : 選択ボタンイベント処理（開始側）（Mainで実行）
    '
    '   備考               : prmkey       ：メイン画面が保持している管理情報
    '***********************************************************
    Private Sub uscFrom_evtBtnClick(ByRef prmkey As clsShard.srtPrmKey) Handles uscFrom.evtBtnClick
        ' Relays a From-side click to the main screen; the key is passed ByRef, so changes the
        ' main screen's handler makes to it reach the child's variable.
        RaiseEvent evtBtnClick(clsEnum.e_from_to.date_from, prmkey)
    End Sub
    '***********************************************************
    '   機能               : 選択ボタンイベント処理（終了側）（Mainで実行）
    '
    '   備考               : prmkey       ：メイン画面が保持している管理情報
    '***********************************************************
    Private Sub uscTo_evtBtnClick(ByRef prmkey As clsShard.srtPrmKey) Handles uscTo.evtBtnClick
        ' Same relay for the To side, marked with date_to.
        RaiseEvent evtBtnClick(clsEnum.e_from_to.date_to, prmkey)
    End Sub
#End Region

#Region "Change Event"
    '***********************************************************
    '   機能               : 群の値が変更された時
    '***********************************************************
    Private Sub subGunChanged() Handles uscFrom.evnGunChanged, uscTo.evnGunChanged
        ' Skipped while uscFrom_evtSelected is filling the From side, so half-set values do not
        ' trigger corrections.
        If pri_blnLoadFlg = True Then Exit Sub
        ' Uses >= rather than > so that equal groups still go on to the code check. Example: From
        ' group 5 and To group 3 gives To group 5, then subCodeChanged compares the codes.
        If uscFrom.Prp_uscGunValue >= uscTo.Prp_uscGunValue Then
            uscTo.Prp_uscGunValue = uscFrom.Prp_uscGunValue
            subCodeChanged()
        End If
    End Sub
    '***********************************************************
    '   機能               : 食品コードの値が変更された時
    '***********************************************************
    Private Sub subCodeChanged() Handles uscFrom.evnCodeChanged, uscTo.evnCodeChanged
        If pri_blnLoadFlg = True Then Exit Sub
        ' Codes are compared only within the same group; with From group 4 and To group 6, From
        ' code 500 and To code 20 is already a valid range.
        If uscFrom.Prp_uscGunValue = uscTo.Prp_uscGunValue Then
            ' Example: both in group 5, From code 120 and To code 80 sets To code to 120, then the
            ' branches are compared; equal codes also go on to that check.
            If uscFrom.Prp_uscCodeValue >= uscTo.Prp_uscCodeValue Then
                uscTo.Prp_uscCodeValue = uscFrom.Prp_uscCodeValue
                subEdaChanged()
            End If
        End If
    End Sub
    '***********************************************************
    '   機能               : 枝番の値が変更された時
    '***********************************************************
    Private Sub subEdaChanged() Handles uscFrom.evnEdaChanged, uscTo.evnEdaChanged
        If pri_blnLoadFlg = True Then Exit Sub
        ' The branch matters only when group and code match on both sides.
        If uscFrom.Prp_uscGunValue = uscTo.Prp_uscGunValue AndAlso _
           uscFrom.Prp_uscCodeValue = uscTo.Prp_uscCodeValue Then
            ' Strict >, since equal branches already form a one-item range and need no change.
            If uscFrom.Prp_uscEdaValue > uscTo.Prp_uscEdaValue Then
                uscTo.Prp_uscEdaValue = uscFrom.Prp_uscEdaValue
            End If
        End If
    End Sub
#End Region

#Region "Event Users"
    '***********************************************************
    '   機能               : SELECTイベント（食品検索画面からのフィードバック開始側）（Mainで実行)
    '
    '   備考               : prmkey       ：メイン画面が保持している管理情報
    '***********************************************************
    Private Sub uscFrom_evtSelected(ByVal prmkey As ComCalLib.clsShard.srtPrmKey) Handles uscFrom.evtSelected
        Try

            ' Set before the three assignments so that change events raised while the From side is
            ' filled exit at once, instead of correcting against a partly updated From value.
            pri_blnLoadFlg = True
            ' select_inf holds group, code and branch in slots 0, 1 and 2; a value CInt cannot
            ' convert throws and ends in the general Catch, leaving the From side partly updated.
            uscFrom.Prp_uscGunValue = CInt(prmkey.select_inf(0).ToString)   '食品群選択
            uscFrom.Prp_uscCodeValue = CInt(prmkey.select_inf(1).ToString)  '食品コード選択
            ' Whether the branch is taken depends on the To child's visibility, which the
            ' Prp_VisibleEda setter sets to the same value as the From child's.
            If uscTo.Prp_VisibleEda Then
                uscFrom.Prp_uscEdaValue = prmkey.select_inf(2).ToString     '枝番選択
            End If
            ' Cleared before the checks below, which would otherwise exit on the flag; they then
            ' run once over the full new From value, in group, code, branch order.
            pri_blnLoadFlg = False
            subGunChanged()
            subCodeChanged()
            If uscTo.Prp_VisibleEda Then
                subEdaChanged()
            End If

        Catch thx As ComCalLib.clsShard.ThrowException
            ' Errors already wrapped as ThrowException keep the class and method names they carry.
            thx.subErrMsgDisp(thx.strClassName, _
                              thx.strMethodName, _
                              Me.Text, _
                              thx.Message, _
                              MessageBoxIcon.Error, _
                              "なし")
        Catch ex As Exception
            ' Any other exception is wrapped with this class and method name before it is shown.
            Dim thx As New clsShard.ThrowException(ex.Message, _
                                                   ex, _
                                                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                   System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                                   "")
            thx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                              Me.Text, _
                              ex.Message, _
                              MessageBoxIcon.Error, _
                              "なし")
        Finally
            ' The flag is cleared and the cursor goes back to the default whether or not the
            ' selection failed.
            pri_blnLoadFlg = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    '***********************************************************
    '   機能               : SELECTイベント（食品検索画面からのフィードバック終了側）（Mainで実行)
    '
    '   備考               : prmkey       ：メイン画面が保持している管理情報
    '***********************************************************
    Private Sub uscTo_evtSelected(ByVal prmkey As ComCalLib.clsShard.srtPrmKey) Handles uscTo.evtSelected
        ' Unlike the From handler, this one sets no load flag, so any change handler that runs
        ' while these values are written is not held back.
        Try
            uscTo.Prp_uscGunValue = CInt(prmkey.select_inf(0).ToString)   '食品群選択
            uscTo.Prp_uscCodeValue = CInt(prmkey.select_inf(1).ToString)  '食品コード選択
            If uscTo.Prp_VisibleEda Then
                uscTo.Prp_uscEdaValue = prmkey.select_inf(2).ToString     '枝番選択
            End If
            ' The cascade only ever raises the To side, so a picked To value below the From value
            ' is pushed back up. Example: From at group 5, code 120 and a pick of group 3, code 50
            ' ends with To at group 5, code 120.
            subGunChanged()
            subCodeChanged()
            If uscTo.Prp_VisibleEda Then
                subEdaChanged()
            End If
        Catch thx As ComCalLib.clsShard.ThrowException
            thx.subErrMsgDisp(thx.strClassName, _
                              thx.strMethodName, _
                              Me.Text, _
                              thx.Message, _
                              MessageBoxIcon.Error, _
                              "なし")
        Catch ex As Exception
            Dim thx As New clsShard.ThrowException(ex.Message, _
                                                   ex, _
                                                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                   System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                                   "")
            thx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                              System.Reflection.MethodBase.GetCurrentMethod().Name, _
                              Me.Text, _
                              ex.Message, _
                              MessageBoxIcon.Error, _
                              "なし")
        Finally
            ' Only the cursor is reset here, since this handler never sets pri_blnLoadFlg.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "override Set Users"
    '***********************************************************
    '   機能               : フォントサイズ設定処理（Mainで実行する）
    '
    '   備考               : prm_value       ：サイズ
    '***********************************************************
    Protected Overrides Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)

        ' Hands the font change to subSetFontSizeEx of the base class.
        subSetFontSizeEx(prm_value)

    End Sub

#End Region

#Region "Property"
    ''' <summary>
    ''' Start value of the branch display mode, copied into _Prp_VisibleMode by the constructor.
    ''' </summary>
    Private Const pri_conVisibleMode As Boolean = True                   '表示モード
    ''' <summary>
    ''' Start value of the group maximum; both constants also serve as DefaultValue for their
    ''' properties.
    ''' </summary>
    Private Const pri_conShnGunMaxValue As Integer = 99                  '食品群の最大値
    Private pri_srtPrmkey As clsShard.srtPrmKey                         '管理情報
    ''' <summary>
    ''' True only inside uscFrom_evtSelected while it fills the From side; all three change handlers
    ''' return at once while it is set.
    ''' </summary>
    Private pri_blnLoadFlg As Boolean = False

    '食品From初期値
    Private Const pri_FromShnGun As Integer = 1          '食品群
    ''' <summary>
    ''' The From and To start values are used by the constructor and as DefaultValue attributes, so
    ''' the designer does not serialize a property that still equals them.
    ''' </summary>
    Private Const pri_FromShnCode As Integer = 1         '食品コード
    Private Const pri_FromShnEda As String = "_"         '食品枝番


    '食品TO初期値
    Private Const pri_ToShnGun As Integer = 99          '食品群
    Private Const pri_ToShnCode As Integer = 999        '食品コード
    Private Const pri_ToShnEda As String = "z"          '食品枝番

    ''' <summary>
    ''' Only _Prp_VisibleMode and _Prp_GunMaxValue are read back by getters; the other value getters
    ''' read the child controls instead.
    ''' </summary>
    Private _Prp_VisibleMode As Boolean
    Private _Prp_FromGunValue As Integer                 '食品群From初期値設定プロパティ
    Private _Prp_FromCodeValue As Integer                '食品コードFrom初期値設定プロパティ
    Private _Prp_FromEdaValue As String                 '食品枝番From初期値設定プロパティ
    Private _Prp_ToGunValue As Integer                   '食品群To初期値設定プロパティ
    Private _Prp_ToCodeValue As Integer                  '食品コードTo初期値設定プロパティ
    Private _Prp_ToEdaValue As String                   '食品枝番To初期値設定プロパティ
    Private _Prp_GunMaxValue As Integer                 '食品群の最大値設定値設定プロパティ

    <System.ComponentModel.Description("食品成分表(false),食品マスタ(true)を設定します。"), _
        System.ComponentModel.DefaultValue(True)> _
    Public Property Prp_VisibleEda() As Boolean
        Get
            ' This reads the stored mode, not the children. The mode shows or hides the branch on
            ' both sides.
            Return _Prp_VisibleMode
        End Get
        Set(ByVal value As Boolean)
            ' The stored mode is set first, then the same value goes to both children, so both
            ' sides show or hide the branch together.
            _Prp_VisibleMode = value
            If value = False Then
                uscFrom.Prp_VisibleEda = False
                uscTo.Prp_VisibleEda = False
            Else
                uscFrom.Prp_VisibleEda = True
                uscTo.Prp_VisibleEda = True
            End If
        End Set
    End Property

    ''' <summary>食品群From初期値設定プロパティ</summary>
    ''' <value>Integer型の値をセットする</value>
    ''' <returns>食品群の値が返ります</returns>
    <System.ComponentModel.DefaultValue(pri_FromShnGun)> _
   <System.ComponentModel.Description("食品群の値を設定・参照")> _
    Public Property Prp_FromGunValue() As Integer

        Get
            ' Reads the child's value, held as Decimal, and converts it with CInt, so the result
            ' follows the control rather than _Prp_FromGunValue.
            Return CInt(uscFrom.uscGun.Prp_Value)
        End Get
        Set(ByVal value As Integer)
            _Prp_FromGunValue = value
            ' Converted to Decimal for the child's value; Invalidate then asks for a repaint.
            uscFrom.uscGun.Prp_Value = CType(value, Decimal)
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>食品コードFrom初期値設定プロパティ</summary>
    ''' <value>Integer型の値をセットする</value>
    ''' <returns>食品コードの値が返ります</returns>
    <System.ComponentModel.DefaultValue(pri_FromShnCode)> _
    <System.ComponentModel.Description("食品コードの値を設定・参照")> _
    Public Property Prp_FromCodeValue() As Integer
        Get
            Return CInt(uscFrom.uscCode.Prp_Value)
        End Get
        Set(ByVal value As Integer)
            _Prp_FromCodeValue = value
            uscFrom.uscCode.Prp_Value = CType(value, Decimal)
            Me.Invalidate()
        End Set
    End Property


    ''' <summary>食品枝番From初期値設定プロパティ</summary>
    ''' <value>String型の値をセットする</value>
    ''' <returns>食品枝番の名称が返ります</returns>
    <System.ComponentModel.DefaultValue(pri_FromShnEda)> _
    <System.ComponentModel.Description("枝番の値を設定・参照")> _
    Public Property Prp_FromEdaValue() As String
        Get
            ' Reading has a side effect: a blank branch box is filled with "_" before its text is
            ' returned, so this getter never returns blank.
            If uscFrom.txtEda.Text.Trim = "" Then
                uscFrom.txtEda.Text = pri_FromShnEda
            End If
            Return uscFrom.txtEda.Text
        End Get
        Set(ByVal value As String)
            ' The text goes in as given, blank included; only the getter replaces blank.
            _Prp_FromEdaValue = value
            uscFrom.txtEda.Text = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>食品群To初期値設定プロパティ</summary>
    ''' <value>Integer型の値をセットする</value>
    ''' <returns>食品群の値が返ります</returns>
    <System.ComponentModel.Description("食品群の値を設定・参照"), _
    System.ComponentModel.DefaultValue(pri_ToShnGun)> _
    Public Property Prp_ToGunValue() As Integer
        Get
            ' Like the From getter, this reads the To child's control, not _Prp_ToGunValue.
            Return CInt(uscTo.uscGun.Prp_Value)
        End Get
        Set(ByVal value As Integer)
            _Prp_ToGunValue = value
            uscTo.uscGun.Prp_Value = CType(value, Decimal)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>食品コードTo初期値設定プロパティ</summary>
    ''' <value>Integer型の値をセットする</value>
    ''' <returns>食品コードの値が返ります</returns>
    <System.ComponentModel.DefaultValue(pri_ToShnCode)> _
    <System.ComponentModel.Description("食品コードの値を設定・参照")> _
    Public Property Prp_ToCodeValue() As Integer
        Get
            Return CInt(uscTo.uscCode.Prp_Value)
        End Get
        Set(ByVal value As Integer)
            _Prp_ToCodeValue = value
            uscTo.uscCode.Prp_Value = CType(value, Decimal)
            Me.Invalidate()
        End Set
    End Property


    ''' <summary>食品枝番To初期値設定プロパティ</summary>
    ''' <value>String型の値をセットする</value>
    ''' <returns>食品枝番の名称が返ります</returns>
    <System.ComponentModel.Description("枝番の値を設定・参照"), _
    System.ComponentModel.DefaultValue(pri_ToShnEda)> _
    Public Property Prp_ToEdaValue() As String
        Get
            ' Reading this property fills an empty or blank branch box with "z", the To side's
            ' highest branch, so that the To food's every branch stays in the range.
            If uscTo.txtEda.Text.Trim = "" Then
                uscTo.txtEda.Text = pri_ToShnEda
            End If
            Return uscTo.txtEda.Text
        End Get
        Set(ByVal value As String)
            ' As on the From side, blank text is stored as is and only replaced by "z" on the next
            ' read.
            _Prp_ToEdaValue = value
            uscTo.txtEda.Text = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>食品群の最大値設定プロパティ</summary>
    ''' <value>Integer型の値をセットする</value>
    ''' <returns>食品群の最大が返ります</returns>
    <System.ComponentModel.Description("食品群の最大値を設定・参照"), _
    System.ComponentModel.DefaultValue(pri_conShnGunMaxValue)> _
    Public Property Prp_GunMaxValue() As Integer
        Get
            ' Returns the stored value; the constructor sets it without passing it on to the
            ' children.
            Return _Prp_GunMaxValue
        End Get
        Set(ByVal value As Integer)
            _Prp_GunMaxValue = value
            ' Both group inputs get the same maximum, so both sides share one limit.
            uscFrom.uscGun.Prp_MaxValue = CType(value, Decimal)
            uscTo.uscGun.Prp_MaxValue = CType(value, Decimal)
            Me.Invalidate()
        End Set
    End Property


#End Region

#Region "Event Definition"
    Public Event evtSelected(ByRef prmkey As clsShard.srtPrmKey)            '食品検索画面からのSELECTイベント
    ''' <summary>
    ''' fromTo names the side whose button was pressed: date_from for uscFrom, date_to for uscTo.
    ''' </summary>
    Public Event evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey)
#End Region


End Class
