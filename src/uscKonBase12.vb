''' <summary>
''' Lets the user enter a 献立番号 range in a From box and a To box, each with a list button. Both
''' buttons share the key stored by subSetInit: a click raises evtBtnClick, shows frmListSelGen with
''' the key, and raises evtSelected if a selection was made. Each change to either box runs
''' subChangeToValue, which raises To to match From whenever From is larger, but only while To is
''' visible. The font-size override rearranges the controls for the larger size.
''' </summary>
Public Class uscKonBase12

#Region "メンバー定数宣言"
#Region "基本番号コントロール初期化用"
    'コントロール用定数
    Private pri_srtPrmkey As clsShard.srtPrmKey
    Const pri_conVisibleBaseNo As Boolean = True            '基本番号 ※プロパティとして作成
    Const pri_conVisibleKonNoFrom As Boolean = True         '献立番号 ※プロパティとして作成
    Const pri_conVisibleKonNoTo As Boolean = True           '献立番号 ※プロパティとして作成
    Const pri_conValueBaseKonNo As Integer = 1              '基本番号
    ''' <summary>
    ''' These defaults reach the value properties only through their DefaultValue attributes. The
    ''' attributes tell the designer which values need not be serialized. The constructor does not
    ''' assign these values to the boxes.
    ''' </summary>
    Const pri_conValueKonNoFrom As Integer = 1              '献立番号From
    Const pri_conValueKonNoTo As Integer = 99               '献立番号To
    'プロパティを追加
    Const pri_conVisibleListBtn As Boolean = True           '一覧ボタン表示／非表示
#End Region
#End Region

#Region "イベント定義"
    'イベント定義
    '★引数にFrom,ToのEnumを渡す
    Public Event evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey)

    'イベント定義
    '★引数にFrom,ToのEnumを渡す
    Public Event evtSelected(ByVal fromTo As clsEnum.e_from_to, ByVal prmkey As clsShard.srtPrmKey)
#End Region

#Region "コンストラクタ"
    '------------------------------------------
    '　機能：イニシャライズ
    '　引数：なし
    '　戻値：なし
    '------------------------------------------
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        'コントロール初期化
		Prp_VisibleKonNoTo = pri_conVisibleKonNoTo
		' With both constants True, the To box and both list buttons start out visible.
		Prp_VisibleListBtn = pri_conVisibleListBtn

	End Sub
#End Region 

#Region "イベント処理"
    '------------------------------------------
    '　機能：一覧ボタンクリック
    '　引数：なし
    '　戻値：なし
    '------------------------------------------
    Private Sub btnKonItiran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFrom.Click, btnListTo.Click
        ' The key is passed by reference, so an evtBtnClick handler can change pri_srtPrmkey
        ' before the list form receives it.
        RaiseEvent evtBtnClick(If(sender.Equals(btnListFrom), clsEnum.e_from_to.From, clsEnum.e_from_to.To), pri_srtPrmkey)
        Dim common As New clsCommon
        common.subShowNextForm(Me.ParentForm, "frmListSelGen", pri_srtPrmkey, True, True, True, True)
        ' The selected flag is read from the key after the list form has run. If it is unset,
        ' evtSelected is not raised and the range is not rechecked.
        If pri_srtPrmkey.selected Then
            RaiseEvent evtSelected(If(sender.Equals(btnListFrom), clsEnum.e_from_to.From, clsEnum.e_from_to.To), pri_srtPrmkey)
            If sender.Equals(btnListFrom) Then
                subChangeToValue()
            Else
                subChangeToValue()
            End If
        End If
    End Sub

    '------------------------------------------
    '　機能：献立番号値変更時
    '　引数：なし
    '　戻値：なし
    '------------------------------------------
    Private Sub nudKonNoFrom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudKonNoFrom.ValueChanged  'ToValueとFromValueを連結
        subChangeToValue()
    End Sub

    Private Sub nudKonNoTo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudKonNoTo.ValueChanged  'ToValueとFromValueを連結
        ' Lowering To below From snaps it back to From. Setting To raises this event once more,
        ' and that second pass finds From not greater and stops.
        subChangeToValue()
    End Sub

#End Region

#Region "メソッド"
    '------------------------------------------
    '　機能：親フォームからキー情報を設定
    '　引数：prmKey  ：　キー情報
    '　戻値：なし
    '------------------------------------------
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey)
        Try
            pri_srtPrmkey = prmKey
        Catch In_ThrowException As clsShard.ThrowException
            ' A ThrowException from below gets this method's class and name added to its route and
            ' is rethrown. Any other exception is wrapped in a new ThrowException that carries the
            ' same location.
            In_ThrowException.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Protected Overrides Sub subOvrSetFontSize(prm_font_size As clsEnum.e_font_size)
        MyBase.subOvrSetFontSize(prm_font_size)
        'フォント毎サイズ変更
        Dim int_shim As Integer = 0
        ' Only fontsize_14 moves controls; other sizes get only the base handling. The offsets are
        ' added to the current layout, so each further call with fontsize_14 shifts the controls
        ' again.
        Select Case prm_font_size
            Case clsEnum.e_font_size.fontsize_14
                int_shim = 5
                ' With a shim of 5, the panel widens by 15, lblKara moves right 5, the To box and
                ' its button move right 10, and both buttons move down 5.
                Me.PnlPanel1.Size = New System.Drawing.Size(Me.PnlPanel1.Width + (int_shim * 3), Me.PnlPanel1.Height)
                Me.nudKonNoFrom.subSetFontSize(prm_font_size)
                Me.nudKonNoTo.subSetFontSize(prm_font_size)
                Me.lblKara.Location = New System.Drawing.Point(Me.lblKara.Location.X + int_shim, Me.lblKara.Location.Y)
                Me.nudKonNoTo.Location = New System.Drawing.Point(Me.nudKonNoTo.Location.X + (int_shim * 2), Me.nudKonNoTo.Location.Y)
                Me.btnListFrom.Location = New System.Drawing.Point(Me.btnListFrom.Location.X, Me.btnListFrom.Location.Y + int_shim)
                Me.btnListTo.Location = New System.Drawing.Point(Me.btnListTo.Location.X + (int_shim * 2), Me.btnListTo.Location.Y + int_shim)
        End Select
    End Sub

    '----------------------------------------------------------------------------------
    '　機能：献立番号From値が献立番号To値以上にならないよう自動更新
    '　引数：なし
    '　戻値：なし
    '----------------------------------------------------------------------------------
    Private Sub subChangeToValue()

        Dim blnFrom As Boolean = True               'FromをベースにするならTrue
        Dim inttmp As Integer
        ' While To is hidden no adjustment happens, so To may stay below From.
        If Not _Prp_VisibleKonNoTo Then
            Exit Sub
        End If

        ' For example, From 12 and To 10 stores 12 and clears blnFrom, so To becomes 12. From 3
        ' and To 10 leaves To unchanged.
        If Prp_ValueKonNoFrom > Prp_ValueKonNoTo Then
            inttmp = CInt(Prp_ValueKonNoFrom)
            blnFrom = False
        End If
        If Not blnFrom Then
            Prp_ValueKonNoTo = inttmp
        End If

    End Sub

    Private _Prp_VisibleListBtn As Boolean
    Private _Prp_VisibleKonNoTo As Boolean
    ''' <summary>
    ''' The value getters read the boxes directly, so these two fields only hold the last value
    ''' assigned through the setters.
    ''' </summary>
    Private _Prp_ValueKonNoFrom As Decimal
    Private _Prp_ValueKonNoTo As Decimal
#End Region

#Region "プロパティ"
    <System.ComponentModel.Description("一覧ボタン表示／非表示を取得・設定します。"), _
    System.ComponentModel.DefaultValue(pri_conVisibleListBtn)> _
    Public Property Prp_VisibleListBtn() As Boolean
        Get
            Return _Prp_VisibleListBtn
        End Get
        Set(ByVal value As Boolean)
            ' btnListTo is shown only while To is visible. The constructor sets
            ' Prp_VisibleKonNoTo first and this property second.
            Me.btnListFrom.Visible = value
            Me.btnListTo.Visible = value AndAlso _Prp_VisibleKonNoTo
            _Prp_VisibleListBtn = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("献立番号TO表示を設定します。"), _
    System.ComponentModel.DefaultValue(pri_conVisibleKonNoTo)> _
    Public Property Prp_VisibleKonNoTo() As Boolean
        Get
            Return _Prp_VisibleKonNoTo
        End Get
        Set(ByVal value As Boolean)
            _Prp_VisibleKonNoTo = value
            Me.nudKonNoTo.Visible = value
            ' btnListTo follows this value directly, whatever Prp_VisibleListBtn holds.
            Me.btnListTo.Visible = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("献立番号From値を取得・設定します。"), _
    System.ComponentModel.DefaultValue(pri_conValueKonNoFrom)> _
    Public Property Prp_ValueKonNoFrom() As Decimal
        Get
            Return Me.nudKonNoFrom.Value
        End Get
        Set(ByVal value As Decimal)
            ' Assigning the box fires its ValueChanged handler, so setting From can also raise To.
            Me.nudKonNoFrom.Value = value
            _Prp_ValueKonNoFrom = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("献立番号To値を取得・設定します。"), _
    System.ComponentModel.DefaultValue(pri_conValueKonNoTo)> _
    Public Property Prp_ValueKonNoTo() As Decimal
        Get
            Return Me.nudKonNoTo.Value
        End Get
        Set(ByVal value As Decimal)
            Me.nudKonNoTo.Value = value
            _Prp_ValueKonNoTo = value
            Me.Invalidate()
        End Set
    End Property

#End Region

End Class
