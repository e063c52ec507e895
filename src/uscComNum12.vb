' A composite numeric-entry control: an inner numeric box, nudNum, with a unit label beside it,
' whose settings are exposed as Prp_ properties that forward to the inner box. Each value change
' is checked before it is kept. The last accepted value is held in nudNum.Tag, the box is put back
' to it, evtBeforeValueChanged is raised so a subscriber can cancel, and only then is the new
' value applied and evtValueChanged raised. pri_blnLoadFlg stops this check while the constructor
' applies the defaults, and Tag is seeded once they are set. subResize sets the box width and unit
' panel position from the label, unit and spin settings.
Imports System.ComponentModel
Partial Public Class uscComNum12
    Inherits uscComBase12
#Region " Windows フォーム デザイナでサポートされている宣言"

    Public Sub New()
        MyBase.New()
        ' Must exist before the defaults are applied, because the Prp_MaxValue setter calls it.
        pri_clsCom = New clsCommon

        ' Setting the default properties changes nudNum.Value, which would otherwise raise
        ' evtBeforeValueChanged and evtValueChanged during construction.
        pri_blnLoadFlg = True
        'このメソッド呼び出しは、Windows フォーム デザイナで必要です。
        Call InitializeComponent()
        'デフォルト値に設定
        Me.Prp_Value = pri_conValue ' = 1
        Me.Prp_Text = pri_conText ' = "1"
        Me.Prp_LblTani = pri_conLblTani ' = ""
        Me.Prp_MinValue = pri_conMinValue ' = 0
        ' Minimum is set before Maximum, and Prp_Kanma is still False here, so the Maximum setter
        ' formats without separators.
        Me.Prp_MaxValue = New Decimal(pri_conMaxValue) '99
        Me.Prp_DecimalPlaces = pri_conDecimalPlaces ' = 0
        Me.Prp_Increment = pri_conIncrement ' = 1
        Me.Prp_Kanma = pri_conThousandSeparator ' = False
        Me.Prp_DelSetMin = pri_conDelSetMin ' = True

        ' Seeds the last accepted value that nudNum_ValueChanged compares against. Without it the
        ' first user change would be compared with an empty Tag.
        Me.nudNum.Tag = Me.nudNum.Value

        pri_blnLoadFlg = False
    End Sub

#End Region

#Region " Windows フォーム デザイナでサポートされていません "
#End Region

#Region " 内部変数・定数定義 "

    Private pri_clsCom As clsCommon

    ''' <summary>
    ''' These constants are the values the constructor applies and also the DefaultValue attributes,
    ''' so the designer treats them as unchanged settings. pri_conVisibleSpin is only used as an
    ''' attribute default, which matches the False of a new Boolean field.
    ''' </summary>
    Private Const pri_conValue As Int32 = 1
    Private Const pri_conText As String = "1"
    Private Const pri_conVisibleTo As Boolean = False   '未使用
    Private Const pri_conLblTani As String = ""
    Private Const pri_conMinValue As Int32 = 0
    Private Const pri_conMaxValue As Int32 = 99
    Private Const pri_conVisibleSpin As Boolean = False
    Private Const pri_conWidthKeta As Int32 = 0
    Private Const pri_conThousandSeparator As Boolean = False
    Private Const pri_conDecimalPlaces As Int32 = 0
    Private Const pri_conIncrement As Single = 1
    Private Const pri_conDelSetMin As Boolean = True

    ''' <summary>
    ''' True only inside the constructor, and read only by nudNum_ValueChanged.
    ''' </summary>
    Private pri_blnLoadFlg As Boolean

#End Region

#Region "イベントの定義"

    ''' <summary>
    ''' 変更前発生イベント
    ''' </summary>
    ''' <param name="prm_Cancel">
    ''' False：値変更　True ： 値変更なし
    ''' </param>
    ''' <remarks></remarks>
    Public Event evtBeforeValueChanged(ByRef prm_Cancel As Boolean)
    ''' <summary>
    ''' 値変更後発生イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event evtValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' テキスト変更イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event evtTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' 入力キーイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event evtKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
    ''' <summary>
    ''' フォーカス入イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event evtGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' フォーカス出イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event evtLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region " イベント処理 "

    ''' <summary>
    ''' 数値変更時 数値確定時に発生
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudNum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudNum.ValueChanged
        ' Tag holds the last accepted value. Each assignment to nudNum.Value below calls this
        ' handler again, but by then Tag already equals Value, so the nested call does nothing.
        If Not (pri_blnLoadFlg) Then

            If Me.nudNum.Tag <> Me.nudNum.Value Then

                Dim prm_Vsave As Decimal = Me.nudNum.Value
                Dim prm_blncancel As Boolean = False

                ' Subscribers of evtBeforeValueChanged therefore still see the old value in
                ' Prp_Value while they decide.
                Me.nudNum.Value = nudNum.Tag
                RaiseEvent evtBeforeValueChanged(prm_blncancel)

                If Not (prm_blncancel) Then
                    'コントロール取扱注意エリアに入力されたデータ値と入力可能に設定された場合に表示されている値が異なる場合アンドゥが出来ませんでした。
                    'そこでコントロールが使っているタグに入力可能データ値を格納することにしました。
                    Me.nudNum.Tag = prm_Vsave
                    ' Tag is updated before Value, so the nested ValueChanged call finds them
                    ' equal and does not raise the events a second time. If cancelled, the box
                    ' keeps the old value. For example, typing 5 over 3 with cancel set leaves 3
                    ' and raises no evtValueChanged.
                    Me.nudNum.Value = prm_Vsave
                    RaiseEvent evtValueChanged(sender, e)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' 変更時 子レベルに委譲
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudNum_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.TextChanged
        RaiseEvent evtTextChanged(sender, e)
    End Sub

    ''' <summary>
    ''' キー入力時 子レベルに委譲
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudNum_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudNum.KeyDown
        RaiseEvent evtKeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' フォーカス入時 子レベルに委譲 表示：反転
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudNum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.GotFocus
        ' Selects the whole text so that typing replaces the value instead of adding to it.
        nudNum.Select(0, nudNum.Text.Length) '表示：反転
        RaiseEvent evtGotFocus(sender, e)
    End Sub

    ''' <summary>
    ''' フォーカス出時 子レベルに委譲
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudNum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.LostFocus

        '入力が無い場合は当項目がNullにならないようにMIN値を設定
        Dim prm_blnnull As Boolean = False
        ' Prp_DelSetMin is read only here. A cleared box becomes the minimum through Prp_Value, so
        ' evtBeforeValueChanged can still cancel it, and then the setter rewrites the text from
        ' the old value.
        If Me._Prp_DelSetMin = True AndAlso Me.nudNum.Text.Length = 0 Then prm_blnnull = True

        If prm_blnnull = True Then
            Me.Prp_Value = Me.nudNum.Minimum
        ElseIf Me.nudNum.Text = "-" Then
            ' A lone minus sign becomes the minimum when that is positive, otherwise 0. For
            ' example, Minimum -5 gives "0" and Minimum 3 gives "3".
            Me.nudNum.Text = If(Me.nudNum.Minimum > 0, Me.nudNum.Minimum, 0D)
        End If

        RaiseEvent evtLostFocus(sender, e)
    End Sub


#End Region

#Region " プロパティ定義 "

    ''' <summary>
    ''' 値を取得・設定します。
    ''' </summary>
    ''' <value>値</value>
    ''' <remarks></remarks>
    <Description("値を取得・設定します。"), DefaultValue(pri_conValue)> _
    Public Property Prp_Value() As Decimal
        Get
            Return nudNum.Value
        End Get
        Set(ByVal Value As Decimal)
            ' Passes through nudNum_ValueChanged, so a cancel leaves the old value in place.
            ' _Prp_Value and the text are then taken from the box, not from the argument.
            Me.nudNum.Value = Value
            Me._Prp_Value = Me.nudNum.Value
            Me._Prp_Text = Me._Prp_Value.ToString
            Me.nudNum.Text = Me._Prp_Text
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_Value As Decimal

    ''' <summary>
    ''' テキスト値を取得・設定します。
    ''' </summary>
    ''' <value>テキスト</value>
    ''' <remarks></remarks>
    <Description("テキスト値を取得・設定します。"), DefaultValue(pri_conText)> _
    Public Property Prp_Text() As String
        Get
            Return nudNum.Text
        End Get
        Set(ByVal Value As String)
            '数値以外の文字列も入力できていたため、数値のみに限定
            Dim voutValue As Double = 0D
            ' Text that is neither empty nor numeric is ignored without error. Empty text gives
            ' value 0, or the minimum when it is above 0, while the field stays blank.
            If Value.Length = 0 Or Double.TryParse(Value, voutValue) Then
                ' Prp_Value rewrites the text from the decimal first, then the original string is
                ' put back. For example, "1.50" stays "1.50" rather than "1.5". Parsing uses
                ' Double.TryParse with the current culture.
                Me.Prp_Value = If(Value.Length = 0, Math.Max(Me.nudNum.Minimum, 0D), CDec(voutValue))
                Me.nudNum.Text = Value
                Me._Prp_Text = Value
                Me.Invalidate()
            End If
        End Set
    End Property
    Private _Prp_Text As String

    ''' <summary>
    ''' ラベル単位を取得・設定します。
    ''' </summary>
    ''' <value>ラベル単位</value>
    ''' <remarks></remarks>
    <Description("ラベル単位を取得・設定します。"), DefaultValue(pri_conLblTani)> _
    Public Property Prp_LblTani() As String
        Get
            ' Returns the stored unit, not the label text. Changing it does not re-layout the
            ' control, so the new unit width takes effect on the next resize or Prp_VisibleSpin
            ' change.
            Return Me._Prp_LblTani
        End Get
        Set(ByVal Value As String)
            lblTaniFrom.Text = Value
            Me._Prp_LblTani = Value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_LblTani As String = pri_conLblTani

    ''' <summary>
    ''' ＭＩＮ値を取得・設定します。
    ''' </summary>
    ''' <value>ＭＩＮ値</value>
    ''' <remarks></remarks>
    <Description("ＭＩＮ値を取得・設定します。"), DefaultValue(pri_conMinValue)> _
    Public Property Prp_MinValue() As Decimal
        Get
            ' Returns the stored value rather than reading nudNum.Minimum.
            Return Me._Prp_MinValue
        End Get
        Set(ByVal Value As Decimal)

            ' The value is raised first when it is below the new minimum. For example, with value
            ' 1, setting the minimum to 5 sets the value to 5 and then Minimum to 5. This change
            ' goes through the cancellable value-change path.
            If Value > nudNum.Value Then
                Me.Prp_Value = Value
            End If
            nudNum.Minimum = Value
            Me._Prp_MinValue = Value
            Me.Invalidate()
        End Set
    End Property
    Private _Prp_MinValue As Decimal

    ''' <summary>
    ''' ＭＡＸ値を取得・設定します。
    ''' </summary>
    ''' <value>ＭＡＸ値</value>
    ''' <remarks></remarks>
    <Description("ＭＡＸ値を取得・設定します。"), DefaultValue(pri_conMaxValue)> _
    Public Property Prp_MaxValue() As Decimal
        Get
            Return Me._Prp_MaxValue
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal.ToInt32 truncates toward zero and throws OverflowException outside the Int32
            ' range, which happens before Maximum is changed.
            Dim prm_int As Int32 = System.Decimal.ToInt32(Value)
            Dim prm_MaxStr As String
            If _Prp_Kanma = True Then
                prm_MaxStr = prm_int.ToString("###,###,##0")
            Else
                prm_MaxStr = prm_int.ToString
            End If

            Dim prm_StrB As Int32 = pri_clsCom.fncGetLenB(prm_MaxStr) + If(_Prp_DecimalPlaces > 0, _Prp_DecimalPlaces + 1, 0)

            nudNum.Maximum = Value
            Me._Prp_MaxValue = Value

            Me.Invalidate()
        End Set
    End Property
    Private _Prp_MaxValue As Decimal

    ''' <summary>
    ''' スピンボタン表示を取得・設定します。
    ''' </summary>
    ''' <value>スピンボタン表示</value>
    ''' <remarks></remarks>
    <Description("スピンボタン表示を取得・設定します。"), DefaultValue(pri_conVisibleSpin)> _
    Public Property Prp_VisibleSpin() As Boolean
        Get
            Return Me._Prp_VisibleSpin
        End Get
        Set(ByVal Value As Boolean)
            Me._Prp_VisibleSpin = Value
            ' Re-runs the layout so the box width, the line colour and the unit panel follow the
            ' new setting at once.
            Me.subResize()
        End Set
    End Property
    Private _Prp_VisibleSpin As Boolean

    ''' <summary>
    ''' 桁区切りを設定します。
    ''' TRUE=あり,FALSE＝なし
    ''' </summary>
    ''' <value>桁区切り</value>
    ''' <remarks></remarks>
    <Description("桁区切りを設定します。TRUE=あり,FALSE＝なし"), DefaultValue(pri_conThousandSeparator)> _
    Public Property Prp_Kanma() As Boolean
        Get
            Return Me._Prp_Kanma
        End Get
        Set(ByVal Value As Boolean)
            Me._Prp_Kanma = Value
            ' Stored here for the getter and for the formatting in the Prp_MaxValue setter, and
            ' also passed to the inner box.
            Me.nudNum.Prp_Kanma = Value
        End Set
    End Property
    Private _Prp_Kanma As Boolean

    ''' <summary>
    ''' 少数点を設定。桁数を数値入力
    ''' </summary>
    ''' <value>少数点桁数</value>
    ''' <remarks></remarks>
    <Description("少数点を設定。桁数を数値入力"), DefaultValue(pri_conDecimalPlaces)> _
    Public Property Prp_DecimalPlaces() As Int32
        Get
            Return Me._Prp_DecimalPlaces
        End Get
        Set(ByVal Value As Int32)
            Me._Prp_DecimalPlaces = Value
            ' The getter returns this cached copy, not a value read back from nudNum.
            Me.nudNum.Prp_DecimalPlaces = Value
        End Set
    End Property
    Private _Prp_DecimalPlaces As Int32

    ''' <summary>
    ''' 増減値を設定
    ''' </summary>
    ''' <value>増減値</value>
    ''' <remarks></remarks>
    <Description("増減値を設定"), DefaultValue(pri_conIncrement)> _
    Public Property Prp_Increment() As Single
        Get
            Return Me._Prp_Increment
        End Get
        Set(ByVal Value As Single)
            Me._Prp_Increment = Value
            ' The getter returns this cached copy, not a value read back from nudNum.
            Me.nudNum.Prp_Increment = Value
        End Set
    End Property
    Private _Prp_Increment As Single

    ''' <summary>
    ''' 削除時の最小値設定有無を設定
    ''' </summary>
    ''' <value>削除時の最小値設定有無</value>
    ''' <remarks></remarks>
    <Description("削除時の最小値設定有無を設定"), DefaultValue(pri_conDelSetMin)> _
    Public Property Prp_DelSetMin() As Boolean
        Get
            Return _Prp_DelSetMin
        End Get
        Set(ByVal Value As Boolean)
            _Prp_DelSetMin = Value
        End Set
    End Property
    Private _Prp_DelSetMin As Boolean

#End Region

#Region "リサイズメソッド"
    '
    Protected Sub subResize() Handles MyBase.Resize
        ' 16 is the width kept for the spin area. The label takes 129 when Prp_VisibleLabel is
        ' True, and each character of the trimmed unit takes 20.
        Dim pri_MinWid As Int32 = 16
        Dim pri_LblWid As Int32
        Dim pri_TaniWid As Int32 = Me._Prp_LblTani.Trim.Length * 20
        pri_LblWid = If(Me.Prp_VisibleLabel = True, 129, 0)
        Me.lblLine.BackColor = If(Me._Prp_VisibleSpin = True, System.Drawing.Color.Transparent, System.Drawing.Color.Gray)
        ' For example, with Width 200, no label, a one-character unit and the spin shown: 200 - (0
        ' + 20) - 16 = 164. With the spin hidden the box width is 180.
        Me.nudNum.Width = Me.Width - ((pri_LblWid + pri_TaniWid) + If(Me._Prp_VisibleSpin = True, pri_MinWid, 0))
        ' The unit panel X is the same in both cases: 164 when shown, and 180 - 16 = 164 when
        ' hidden. Hiding the spin lets the box run under the panel, and the line turns gray.
        Me.pnlTani.Location = New Point(nudNum.Width - If(Me._Prp_VisibleSpin = True, 0, pri_MinWid), Me.pnlTani.Location.Y)
    End Sub
#End Region

End Class
