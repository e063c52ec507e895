' Manages a panel of twelve dish toggle buttons, each paired with an intake radio group whose
' choice maps to a multiplier of 1, 1/3, 1/2 or 2/3. The caller loads dishes with subSetRyoInfo,
' may restore saved states with subSetEnabled and subSetSesshuSelected, and reads results with
' fncGetRyoEnable and fncGetSesshuRyou. Control events flow through tbnRyo_Click and
' rdoSesshu_Click, which update the per-dish arrays and raise evtRyoClick or evtSesshuClick with
' the enabled flags and the current multipliers. Every per-dish array is indexed 1 to 12 with slot
' 0 unused, and pri_blnEvent mutes both handlers while the setters change controls in code.
Option Explicit On

Partial Public Class uscRyoBtn
    Inherits uscBaseOrgPnl
#Region "定数"
    ''' <summary>
    ''' Upper bound for every per-dish array; declaring arrays with this bound gives 13 slots, and
    ''' only 1 to 12 are used.
    ''' </summary>
    Public Const pub_conRyoNoMax As Integer = 12
    ''' <summary>
    ''' Initial radio visibility, applied in the constructor and also used as the designer default
    ''' of Prp_VisibleRyou.
    ''' </summary>
    Private Const pri_conVisibleRyou As Boolean = False
#End Region

#Region "宣言"
    ''' <summary>
    ''' Values double as indexes into pri_decSesshuRyou and as the selected index of each radio
    ''' group.
    ''' </summary>
    Private Enum e_sesshu_ryou
        all = 0
        _1_3 = 1
        _1_2 = 2
        _2_3 = 3
    End Enum
    ''' <summary>
    ''' Both events pass the enabled flags and a freshly built multiplier array, each indexed 1 to
    ''' 12.
    ''' </summary>
    Public Event evtRyoClick(ByVal prm_blnRyoEnable() As Boolean, ByVal prm_decSesshuRyou() As Decimal)
    Public Event evtSesshuClick(ByVal prm_blnRyoEnable() As Boolean, ByVal prm_decSesshuRyou() As Decimal)

    ''' <summary>
    ''' Cleared by subSetEnabled and subSetSesshuSelected while they set controls, so the click
    ''' handlers neither update state nor raise events during that time.
    ''' </summary>
    Private pri_blnEvent As Boolean = True                              'イベントを発生させるか否かのフラグ

    Private pri_tbnRyo(pub_conRyoNoMax) As tbnToggleBtn                    '料理ボタン
    Private pri_rdoSesshu(pub_conRyoNoMax) As uscRadioGrpEx                '摂取量ラジオボタン
    Private pri_strRyoNm(pub_conRyoNoMax) As String                        '料理名称(登録の際にDBから取得した名称を覚えておくためのもの
    Private pri_intRyoCnt As Integer                                      '登録されている料理の数
    ''' <summary>
    ''' True when a dish button is pressed; fncGetRyoEnable returns this array itself, so a caller
    ''' holding it sees later changes.
    ''' </summary>
    Private pri_blnRyoEnable(pub_conRyoNoMax) As Boolean                   '料理ボタンに該当するフラグ（
    ''' <summary>
    ''' Holds each dish's radio index (0 to 3), which fncGetSesshuRyou looks up in
    ''' pri_decSesshuRyou.
    ''' </summary>
    Private pri_intSesshuRyou(pub_conRyoNoMax) As Integer                  '摂取量ラジオの選択情報を覚えておく


    ''' <summary>
    ''' Multiplier table indexed by e_sesshu_ryou; the 1/3 and 2/3 entries are rounded constants, so
    ''' subSetSesshuSelected only matches these exact values.
    ''' </summary>
    Private pri_decSesshuRyou(3) As Decimal                               '配列に含まれている摂取量を格納するための変数(0:全部、1:1/3、2:1/2、3:2/3)

    Private _Prp_VisibleRyou As Boolean                                   '摂取量ラジオボタンの表示状態

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Arrays must be filled before Prp_VisibleRyou is set, because its setter loops over
    ''' pri_rdoSesshu and would hit empty slots otherwise.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windowsフォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        'ボタン(料理)配列に格納する
        pri_tbnRyo(1) = tbnRyo1
        pri_tbnRyo(2) = tbnRyo2
        pri_tbnRyo(3) = tbnRyo3
        pri_tbnRyo(4) = tbnRyo4
        pri_tbnRyo(5) = tbnRyo5
        pri_tbnRyo(6) = tbnRyo6
        pri_tbnRyo(7) = tbnRyo7
        pri_tbnRyo(8) = tbnRyo8
        pri_tbnRyo(9) = tbnRyo9
        pri_tbnRyo(10) = tbnRyo10
        pri_tbnRyo(11) = tbnRyo11
        pri_tbnRyo(12) = tbnRyo12

        'Radioボタン配列に格納する
        pri_rdoSesshu(1) = rdoSesshu1
        pri_rdoSesshu(2) = rdoSesshu2
        pri_rdoSesshu(3) = rdoSesshu3
        pri_rdoSesshu(4) = rdoSesshu4
        pri_rdoSesshu(5) = rdoSesshu5
        pri_rdoSesshu(6) = rdoSesshu6
        pri_rdoSesshu(7) = rdoSesshu7
        pri_rdoSesshu(8) = rdoSesshu8
        pri_rdoSesshu(9) = rdoSesshu9
        pri_rdoSesshu(10) = rdoSesshu10
        pri_rdoSesshu(11) = rdoSesshu11
        pri_rdoSesshu(12) = rdoSesshu12

        ' Runs the property setter so all twelve radio groups start hidden or shown according to
        ' the constant.
        Prp_VisibleRyou = pri_conVisibleRyou
        'Radioボタンの摂取量ごとの倍率を設定する
        pri_decSesshuRyou(e_sesshu_ryou.all) = 1                          '摂取量＝全部の時の倍率
        pri_decSesshuRyou(e_sesshu_ryou._1_3) = 0.333333333333333D        '摂取量＝1/3の時の倍率
        pri_decSesshuRyou(e_sesshu_ryou._1_2) = 0.5D                      '摂取量＝1/2の時の倍率
        pri_decSesshuRyou(e_sesshu_ryou._2_3) = 0.666666666666667D        '摂取量＝2/3の時の倍率

    End Sub
#End Region

#Region "料理ボタンをクリックした場合の処理"
    ''' <summary>
    ''' Shared by all twelve dish buttons; flips the pressed state, enables or disables that dish's
    ''' radio group to match, and reports the new state through evtRyoClick.
    ''' </summary>
    Private Sub tbnRyo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            If pri_blnEvent = True Then
                Dim blnSelect As Boolean
                Dim tbn As tbnToggleBtn
                Dim strName As String
                Dim intIdx As Integer

                tbn = DirectCast(sender, tbnToggleBtn)         'tbnToggleBtn型でキャストする
                blnSelect = Not tbn.Prp_Selected                          '現在の選択を反転する
                strName = tbn.Name
                ' Recovers the slot from the control name, e.g. "tbnRyo7" becomes 7, so the
                ' designer names must keep this prefix-plus-number form.
                intIdx = Integer.Parse(strName.Replace("tbnRyo", ""))     'インデックスを数値に変換する

                '選択状態を設定する
                tbn.Prp_Selected = blnSelect                              '押されている時はTrueが入る
                pri_blnRyoEnable(intIdx) = blnSelect                      '押されている時はTrueが入る
                pri_rdoSesshu(intIdx).Enabled = blnSelect                 '押されている時は摂取量を有効にする

                ' The multipliers are rebuilt on each raise, while the flag array is passed as the
                ' field itself.
                RaiseEvent evtRyoClick(pri_blnRyoEnable, fncGetSesshuRyou())     '該当する料理ボタンがクリックされたことを知らせる
            End If
        Catch AppEx As clsShard.ThrowException
            ' ThrowException already raised deeper gets this type and method appended via
            ' subAddKeiro and is rethrown; any other exception is wrapped in a new ThrowException
            ' with the same location.
            AppEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exc As Exception
            Throw New clsShard.ThrowException(exc.Message, exc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

#Region "摂取量ラジオボタンのクリック処理"
    ''' <summary>
    ''' prm_Index is the radio's selected position; it is stored as given, so it must stay within 0
    ''' to 3 or fncGetSesshuRyou will fail on lookup.
    ''' </summary>
    Private Sub rdoSesshu_Click(ByVal sender As Object, ByVal prm_Index As Integer)
        Try
            If pri_blnEvent = True Then
                Dim strName As String
                Dim intIdx As Integer

                ' Late-bound read of the sender's name, e.g. "rdoSesshu12" gives slot 12.
                strName = sender.name
                intIdx = Integer.Parse(strName.Replace("rdoSesshu", ""))

                pri_intSesshuRyou(intIdx) = prm_Index
                RaiseEvent evtSesshuClick(pri_blnRyoEnable, fncGetSesshuRyou())             '該当するラジオボタンがクリックされたタイミングを知らせる
            End If
        Catch AppEx As clsShard.ThrowException
            AppEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exc As Exception
            Throw New clsShard.ThrowException(exc.Message, exc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

#Region "初期化用関数（表示されているものをすべて消します）"
    ''' <summary>
    ''' 初期化用処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetInit()
        ' Only delegates to subClear so a caller can reset the panel without loading dishes.
        Try
            subClear()
        Catch AppEx As clsShard.ThrowException
            AppEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exc As Exception
            Throw New clsShard.ThrowException(exc.Message, exc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region


#Region "イベントハンドラーの追加（基底クラスのイベントを発生する前に発生させます。）"
    '------------------------------------------------------------------------------
    '機能：イベントハンドラーの追加
    '
    '返り値：なし
    '
    '機能説明：イベントハンドラーの追加
    '
    '備考：設定の都合上、下位クラスの複数箇所でサブルーチンの上書きをしたい場合に使用します。
    '      上位クラスのsubAddHandlerを呼ぶ必要はありません。
    '------------------------------------------------------------------------------
    Protected Overrides Sub subOvrAddHandler()
        ' イベント ハンドラーを追加します。
        AddHandler tbnRyo1.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo2.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo3.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo4.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo5.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo6.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo7.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo8.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo9.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo10.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo11.Click, AddressOf Me.tbnRyo_Click
        AddHandler tbnRyo12.Click, AddressOf Me.tbnRyo_Click

        ' Each radio group is wired to one shared handler, which, like tbnRyo_Click, finds the
        ' slot by parsing the control name.
        AddHandler rdoSesshu1.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu2.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu3.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu4.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu5.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu6.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu7.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu8.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu9.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu10.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu11.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
        AddHandler rdoSesshu12.evtCheckedChangedSender, AddressOf Me.rdoSesshu_Click
    End Sub
#End Region

#Region "料理名称等の設定"
    ''' <summary>
    ''' 料理名称等の設定を行う
    ''' </summary>
    ''' <param name="prm_intRyoCnt">料理の数</param>
    ''' <param name="prm_strRyoNm">DBに登録されている料理の名称配列</param>
    ''' <remarks></remarks>
    Public Sub subSetRyoInfo(ByVal prm_intRyoCnt As Integer, ByVal prm_strRyoNm() As String)
        Try
            Dim intIdx As Integer
            ' Clearing first disables and unpresses every slot, so slots beyond the new count stay
            ' off after a reload with fewer dishes.
            subClear()
            pri_intRyoCnt = prm_intRyoCnt                       '料理数の設定
            ' Clamps the count, e.g. 15 becomes 12; a count of zero or less skips both loops and
            ' leaves every button cleared.
            If pri_intRyoCnt > pub_conRyoNoMax Then
                pri_intRyoCnt = pub_conRyoNoMax                 '料理数に12以上がいれられた時の対応
            End If
            '料理名の設定
            For intIdx = 1 To pri_intRyoCnt
                ' Names are read from index 1 upward, so prm_strRyoNm needs at least count + 1
                ' elements and its element 0 is ignored.
                pri_strRyoNm(intIdx) = prm_strRyoNm(intIdx)
            Next

            '料理の存在する分だけ有効にする
            For intIdx = 1 To pri_intRyoCnt
                ' Loaded dishes start pressed and enabled with their intake radios active, so a
                ' fresh load counts every dish as selected.
                With pri_tbnRyo(intIdx)
                    .Text = pri_strRyoNm(intIdx)
                    .Prp_Selected = True
                    .Enabled = True
                    pri_blnRyoEnable(intIdx) = True
                End With
                With pri_rdoSesshu(intIdx)
                    .Enabled = True
                End With
            Next
            Me.TabStop = True                                   '一つ以上の料理が存在する
        Catch AppEx As clsShard.ThrowException
            AppEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exc As Exception
            Throw New clsShard.ThrowException(exc.Message, exc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Sub
#End Region

#Region "料理ボタンの情報（ON／OFF）の設定"
    ''' <summary>
    ''' 料理ボタンの情報（ON／OFF）の設定を行う
    ''' </summary>
    ''' <param name="prm_blnRyoEnable">True:料理ボタンが押されている</param>
    ''' <remarks>料理が押されているかどうかをセットする</remarks>
    Public Sub subSetEnabled(ByVal prm_blnRyoEnable() As Boolean)
        Dim intIdx As Integer
        Dim blnEnbld As Boolean

        Try
            ' A Nothing argument leaves all state untouched.
            If IsNothing(prm_blnRyoEnable) = True Then
                Exit Sub
            End If

            ' Handlers are muted so setting Prp_Selected here cannot toggle the state back or
            ' raise evtRyoClick.
            pri_blnEvent = False
            For intIdx = 1 To pub_conRyoNoMax
                ' Reads indexes 1 to 12, so the argument must have at least 13 elements.
                blnEnbld = prm_blnRyoEnable(intIdx)
                pri_tbnRyo(intIdx).Prp_Selected = blnEnbld  'ボタンが押されているか否かの設定
                pri_rdoSesshu(intIdx).Enabled = blnEnbld       '（参照）摂取量があるか否かの設定
            Next
            ' Replaces the field with the caller's array, so later clicks write into that same
            ' array.
            pri_blnRyoEnable = prm_blnRyoEnable
            pri_blnEvent = True
        Catch AppEx As clsShard.ThrowException
            AppEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exc As Exception
            Throw New clsShard.ThrowException(exc.Message, exc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

#Region "摂取量ラジオボタンの選択情報の設定"
    ''' <summary>
    ''' 摂取量ラジオボタンの選択情報の設定を行う
    ''' </summary>
    ''' <param name="prm_decSesshuRyou">料理ごとの摂取量の倍率</param>
    ''' <remarks>摂取量を設定する</remarks>
    Public Sub subSetSesshuSelected(ByVal prm_decSesshuRyou() As Decimal)
        Try
            Dim intIdxCnt As Integer
            ' A Nothing argument leaves the radio selections unchanged.
            If IsNothing(prm_decSesshuRyou) = True Then
                Exit Sub
            End If

            Dim intIdx As Integer
            Dim intSelIdx As Integer
            pri_blnEvent = False
            For intIdx = 1 To pub_conRyoNoMax
                intSelIdx = e_sesshu_ryou.all
                For intIdxCnt = 0 To 3
                    ' Exact Decimal comparison against the table: 0.5 selects index 2, while a
                    ' value not in the table such as 0.4 stays at index 0 (full amount); 1D / 3D
                    ' also falls back to 0 because it differs from the stored 0.333333333333333D.
                    If pri_decSesshuRyou(intIdxCnt) = prm_decSesshuRyou(intIdx) Then
                        intSelIdx = intIdxCnt
                        Exit For
                    End If
                Next
                ' Moves the radio and the stored index together so fncGetSesshuRyou agrees with
                ' what is shown.
                pri_rdoSesshu(intIdx).Prp_BtnSelectedIdx = intSelIdx  '選択されているボタンの設定
                pri_intSesshuRyou(intIdx) = intSelIdx
            Next
            pri_blnEvent = True

        Catch AppEx As clsShard.ThrowException
            AppEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exc As Exception
            Throw New clsShard.ThrowException(exc.Message, exc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

#Region "表示をクリアするための処理"
    ''' <summary>
    ''' Returns every slot to its empty state, disabling controls and resetting flags; subSetInit
    ''' and subSetRyoInfo both rely on it.
    ''' </summary>
    Private Sub subClear()
        Dim intIdx As Integer

        Try
            For intIdx = 1 To pub_conRyoNoMax
                With pri_tbnRyo(intIdx)
                    ' Placeholder label with a full-width digit, e.g. slot 3 becomes "料理３".
                    .Text = "料理" & StrConv(intIdx.ToString(), VbStrConv.Wide, 0)
                    .Prp_Selected = False
                    .Enabled = False
                End With
                With pri_rdoSesshu(intIdx)
                    .Enabled = False
                End With
            Next
            Me.TabStop = False                                   '料理が無い
            ' Zero selects the full-amount entry, so cleared dishes report a multiplier of 1 from
            ' fncGetSesshuRyou.
            For intIdx = 1 To pub_conRyoNoMax
                pri_blnRyoEnable(intIdx) = False
                pri_intSesshuRyou(intIdx) = 0
            Next

        Catch AppEx As clsShard.ThrowException
            AppEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exc As Exception
            Throw New clsShard.ThrowException(exc.Message, exc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "選択したラジオボタンの摂取量（配列）を取得する"

    Public Function fncGetSesshuRyou() As Decimal()
        Dim decSesshuRyou() As Decimal
        Dim intIdx As Integer

        Try

            ' A new 13-element array is built on each call; slot 0 stays 0 and callers read 1 to
            ' 12.
            ReDim decSesshuRyou(pub_conRyoNoMax)
            For intIdx = 1 To pub_conRyoNoMax
                ' Translates each stored radio index into its multiplier, e.g. dish 4 with index 2
                ' yields 0.5.
                decSesshuRyou(intIdx) = pri_decSesshuRyou(pri_intSesshuRyou(intIdx))
            Next
            Return decSesshuRyou

        Catch AppEx As clsShard.ThrowException
            AppEx.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch exc As Exception
            Throw New clsShard.ThrowException(exc.Message, exc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

#End Region

#Region "存在する料理に該当するボタンの状態を示すブール値の配列を取得する"
    Public Function fncGetRyoEnable() As Boolean()
        Return pri_blnRyoEnable

    End Function
#End Region

#Region "摂取量の倍率ボタンの表示・非表示を行うプロパティの作成（強くするために倍率の拡張ボタンは表示しない）"
    ''' <summary>
    ''' 摂取量の倍率ボタンの表示・非表示を行うプロパティ
    ''' </summary>
    ''' <remarks>
    ''' プロパティの表示属性の設定です。
    ''' </remarks>
    <System.ComponentModel.Description("摂取量のラジオボタンの表示状態を取得・設定します。"), _
    ComponentModel.DefaultValue(pri_conVisibleRyou)> _
    Public Property Prp_VisibleRyou() As Boolean
        Get
            Return _Prp_VisibleRyou
        End Get

        Set(ByVal prm_VisibleEncho As Boolean)
            _Prp_VisibleRyou = prm_VisibleEncho
            Dim intIdx As Integer
            ' Visibility applies to all twelve groups, including slots with no dish loaded.
            For intIdx = 1 To pub_conRyoNoMax
                pri_rdoSesshu(intIdx).Visible = prm_VisibleEncho
            Next
            Invalidate()
        End Set
    End Property
#End Region

End Class
