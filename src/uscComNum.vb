' Wraps a numeric entry box (nudNum) with a unit label and a divider line. It exposes range,
' format and width settings as designer properties and forwards the entry box's events. Value
' changes go through a cancellable two-step: nudNum.Tag holds the last accepted value, a new value
' is rolled back while evtBeforeValueChanged lets a handler cancel, and it is reapplied only if
' nothing cancels. Width comes from the maximum value's digits, or from a digit count, times the
' font size, and subSpinVisible then places the unit panel against the entry box's right edge.
Imports System.ComponentModel
Public Class uscComNum
    Inherits uscBaseOrg
    Private pri_clsCom As New clsCommon

    Private Const pri_conValue As Integer = 1               '値
    Private Const pri_conText As String = "1"               'テキスト値
    Private Const pri_conVisibleTo As Boolean = False       'TOメッセージ
    Private Const pri_conLblTani As String = ""             'ラベル単位
    Private Const pri_conMinValue As Integer = 0            'Ｍｉｎ値
    Private Const pri_conMaxValue As Integer = 99           'ＭａｘValue値
    Private Const pri_conVisibleSpin As Boolean = False     'スピンボタン表示
    Private Const pri_conWidthKeta As Integer = 0           '桁幅
    Private Const pri_conThousandSeparator As Boolean = False '桁区切り
    Private Const pri_conDecimalPlaces As Integer = 0       '少数点
    Private Const pri_conIncrement As Single = 1            '増減値
    Private Const pri_conDelSetMin As Boolean = True        '削除時の最小値設定有無

    'イベント宣言
    Public Event evtBeforeValueChanged(ByRef prm_Cancel As Boolean)      '変更ｲﾍﾞﾝﾄ
    Public Event evtValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)      '変更ｲﾍﾞﾝﾄ
    Public Event evtTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)        'ﾃｷｽﾄ変更ｲﾍﾞﾝﾄ
    Public Event evtKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)     'KEYDOWNｲﾍﾞﾝﾄ
    Public Event evtGotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)            'GOTﾌｫｰｶｽｲﾍﾞﾝﾄ
    Public Event evtLostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)           'LOSTﾌｫｰｶｽｲﾍﾞﾝﾄ
    ''' <summary>
    ''' Stays True until the constructor finishes, so the ValueChanged handler ignores the default
    ''' assignments and raises no events during setup.
    ''' </summary>
    Private pri_blnLoadFlg As Boolean = True                     'ロード時フラグ

    Private _Prp_Value As Decimal
    Private _Prp_Text As String
    Private _Prp_LblTani As String
    Private _Prp_MinValue As Decimal
    Private _Prp_MaxValue As Decimal
    Private _Prp_VisibleSpin As Boolean
    Private _Prp_Kanma As Boolean
    Private _Prp_DecimalPlaces As Integer
    Private _Prp_Increment As Single
    Private _Prp_DelSetMin As Boolean
    Private _Prp_WidthKeta As Integer
    Private _Prp_FontSize As clsEnum.e_font_size

    'コンストラクタ
    Public Sub New()
        InitializeComponent()
        Me.Prp_Value = pri_conValue
        Me.Prp_Text = pri_conText
        Me.Prp_LblTani = pri_conLblTani
        Me.Prp_MinValue = pri_conMinValue
        Me.Prp_MaxValue = pri_conMaxValue
        Me.Prp_DecimalPlaces = pri_conDecimalPlaces
        Me.Prp_Increment = pri_conIncrement
        Me.Prp_Kanma = pri_conThousandSeparator
        Me.Prp_DelSetMin = pri_conDelSetMin
        ' Set on the field, not the property, so no width is computed from it here.
        Me._Prp_WidthKeta = 0

        ' Seeds the last-accepted baseline that nudNum_ValueChanged compares against.
        nudNum.Tag = nudNum.Value

        pri_blnLoadFlg = False
    End Sub

    '値変更時
    Private Sub nudNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.ValueChanged
        If pri_blnLoadFlg = True Then
            Exit Sub
        End If

        'エレメントの値が変わっていたら
        If nudNum.Tag <> nudNum.Value Then
            Dim cu_dcmValue As Decimal = nudNum.Value
            Dim cu_blnCancel As Boolean = False
            ' Rolls back before the pre-change event, so handlers reading Prp_Value still see the
            ' old value.
            nudNum.Value = CDec(nudNum.Tag)

            '事前変更イベント
            RaiseEvent evtBeforeValueChanged(cu_blnCancel)

            '取消無し
            If cu_blnCancel = False Then
                ' Tag is updated before Value so that the re-entrant ValueChanged call sees no
                ' difference and raises no second event.
                nudNum.Tag = cu_dcmValue
                nudNum.Value = cu_dcmValue

                '変更イベント
                RaiseEvent evtValueChanged(sender, e)
            End If
        End If
    End Sub

    'テキスト変更時
    Private Sub nudNum_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.TextChanged
        RaiseEvent evtTextChanged(sender, e)
    End Sub

    '入力キー判定
    Private Sub nudNum_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudNum.KeyDown
        RaiseEvent evtKeyDown(sender, e)
    End Sub
    'フォーカス取得時
    Private Sub nudNum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.GotFocus
        ' Selects the whole text on focus, so typing replaces it.
        nudNum.Select(0, nudNum.Text.Length)
        RaiseEvent evtGotFocus(sender, e)
    End Sub

    'フォーカス喪失時
    Private Sub nudNum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.LostFocus
        ' With Prp_DelSetMin on, cleared text becomes Minimum. Otherwise a lone minus sign becomes
        ' Minimum if that is positive, else 0. For example, with a minimum of 3 it becomes "3",
        ' and with -5 it becomes "0".
        If _Prp_DelSetMin = True AndAlso nudNum.Text.Length = 0 Then
            Me.Prp_Value = nudNum.Minimum
        Else
            If nudNum.Text = "-" Then
                nudNum.Text = CStr(If(nudNum.Minimum > 0, nudNum.Minimum, 0D))
            End If
        End If

        RaiseEvent evtLostFocus(sender, e)
    End Sub

    'スピンボタン表示制御
    Private Sub subSpinVisible()
        Dim cu_intWidth As Integer
        '18 - 2px - 34
        cu_intWidth = If(Me.Prp_FontSize = clsEnum.e_font_size.fontsize_12, 18 - 2, 32 + 2)

        ' The grey divider shows only while the spin buttons are hidden.
        lblLine.BackColor = If(_Prp_VisibleSpin = True, Color.Transparent, Color.Gray)
        cu_intWidth = If(_Prp_VisibleSpin = True, 0, cu_intWidth)
        pnlTani.Location = New Point((nudNum.Location.X + nudNum.Width) - cu_intWidth, pnlTani.Location.Y)

    End Sub
    <System.ComponentModel.DefaultValue(pri_conValue), _
    System.ComponentModel.Description("値を取得・設定します。") _
    > _
    Public Property Prp_Value() As Decimal
        Get
            Return nudNum.Value
        End Get
        Set(ByVal value As Decimal)
            nudNum.Value = value

            ' The stored value is read back from nudNum rather than taken from the argument. The
            ' text is rewritten as the value's plain ToString form.
            _Prp_Value = nudNum.Value
            _Prp_Text = nudNum.Value.ToString
            nudNum.Text = _Prp_Text
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conText), _
    System.ComponentModel.Description("テキスト値を取得・設定します。") _
    > _
    Public Property Prp_Text() As String
        Get
            Return nudNum.Text
        End Get
        Set(ByVal value As String)
            Dim cu_dblValue As Double = 0
            ' Empty text counts as 0, or the minimum when it is above 0, and text that does not
            ' parse is ignored without error. The
            ' raw text is written after Prp_Value so it is shown as typed.
            If value.Length = 0 Or Double.TryParse(value, cu_dblValue) = True Then
                Prp_Value = If(value.Length = 0, Math.Max(nudNum.Minimum, 0D), CDec(cu_dblValue))
                nudNum.Text = value
                _Prp_Text = value
                Invalidate()
            End If

        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conLblTani), _
    System.ComponentModel.Description("ラベル単位を取得・設定します。") _
    > _
    Public Property Prp_LblTani() As String
        Get
            Return _Prp_LblTani
        End Get
        Set(ByVal value As String)
            lblTaniFrom.Text = value
            _Prp_LblTani = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conMinValue), _
    System.ComponentModel.Description("ＭＩＮ値を取得・設定します。") _
    > _
    Public Property Prp_MinValue() As Decimal
        Get
            Return _Prp_MinValue
        End Get
        Set(ByVal value As Decimal)
            ' Raising the minimum above the current value moves the value up first, through
            ' Prp_Value, so change events can fire. For example, a value of 1 with a new minimum
            ' of 5 becomes 5, and then Minimum is set.
            If value > nudNum.Value Then Prp_Value = value
            nudNum.Minimum = value
            _Prp_MinValue = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conMaxValue), _
    System.ComponentModel.Description("ＭＡＸ値を取得・設定します。") _
    > _
    Public Property Prp_MaxValue() As Decimal
        Get
            Return _Prp_MaxValue
        End Get
        Set(ByVal value As Decimal)
            Dim cu_strCalc As String
            Dim cu_intWidth As Integer

            ' Only the integer part of the maximum is measured, with group separators when
            ' Prp_Kanma is on. One position is added for the point plus the decimal digits. So
            ' Prp_Kanma and Prp_DecimalPlaces must be set before this property to affect the
            ' width.
            cu_strCalc = CInt(Fix(value)).ToString(If(_Prp_Kanma = True, "###,###,##0", ""))
            cu_intWidth = pri_clsCom.fncGetLenB(cu_strCalc) + If(_Prp_DecimalPlaces > 0, _Prp_DecimalPlaces + 1, 0)
            ' Division binds first, so this is count*size + 50/count. For example, a count of 2
            ' with a font value of 12 gives 24 + 25 = 49.
            nudNum.Width = CInt(cu_intWidth * Prp_FontSize + 50 / cu_intWidth)   'スピンボタン 34
            ' Lowering the maximum below the current value clamps the value before Maximum
            ' changes.
            If value < nudNum.Value Then Prp_Value = value
            nudNum.Maximum = value
            Call subSpinVisible()

            _Prp_MaxValue = value
            ' Cleared because the width now follows the maximum, not a digit count.
            _Prp_WidthKeta = 0

            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conVisibleSpin), _
    System.ComponentModel.Description("スピンボタン表示を取得・設定します。") _
    > _
    Public Property Prp_VisibleSpin() As Boolean
        Get
            Return _Prp_VisibleSpin
        End Get
        Set(ByVal value As Boolean)
            _Prp_VisibleSpin = value
            ' Repositions the unit panel at once for the new spin state.
            Call subSpinVisible()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conThousandSeparator), _
    System.ComponentModel.Description("桁区切りを設定します。TRUE=あり,FALSE＝なし") _
    > _
    Public Property Prp_Kanma() As Boolean
        Get
            Return _Prp_Kanma
        End Get
        Set(ByVal value As Boolean)
            _Prp_Kanma = value
            ' Formatting itself is delegated to nudNum. The width set by Prp_MaxValue is not
            ' recomputed here.
            nudNum.Prp_Kanma = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conDecimalPlaces), _
    System.ComponentModel.Description("少数点を設定。桁数を数値入力") _
    > _
    Public Property Prp_DecimalPlaces() As Integer
        Get
            Return _Prp_DecimalPlaces
        End Get
        Set(ByVal value As Integer)
            _Prp_DecimalPlaces = value
            ' Also passed to nudNum. The width is counted again only when Prp_MaxValue is next
            ' set.
            nudNum.Prp_DecimalPlaces = value
        End Set
    End Property


    <System.ComponentModel.DefaultValue(pri_conIncrement), _
    System.ComponentModel.Description("増減値を設定") _
    > _
    Public Property Prp_Increment() As Single
        Get
            Return _Prp_Increment
        End Get
        Set(ByVal value As Single)
            _Prp_Increment = value
            nudNum.Prp_Increment = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conDelSetMin), _
    System.ComponentModel.Description("削除時の最小値設定有無を設定") _
    > _
    Public Property Prp_DelSetMin() As Boolean
        Get
            Return _Prp_DelSetMin
        End Get
        Set(ByVal value As Boolean)
            ' Read only in nudNum_LostFocus, when empty text is handled.
            _Prp_DelSetMin = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(pri_conWidthKeta), _
    System.ComponentModel.Description("桁から幅を指定") _
    > _
    Public Property Prp_WidthKeta() As Integer
        Get
            Return _Prp_WidthKeta
        End Get
        Set(ByVal value As Integer)
            ' Zero or negative values keep the current width but are still stored. For example, 5
            ' digits with a font value of 12 give 5*12 + 10 = 70.
            If value > 0 Then
                nudNum.Width = CInt(value * Prp_FontSize + 50 / value)     'スピンボタン 34
                Call subSpinVisible()
            End If
            _Prp_WidthKeta = value
        End Set
    End Property

    <DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12"), _
    System.ComponentModel.Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。") _
    > _
    Public Overloads Property Prp_FontSize() As clsEnum.e_font_size
        Get
            Return _Prp_FontSize
        End Get
        Set(ByVal value As clsEnum.e_font_size)
            subSetFontSize(value)

            ' The enum value is used directly as the font's point size.
            nudNum.Font = New System.Drawing.Font("ＭＳ ゴシック", value)
            MyBase.Prp_FontSize = value
            ' Width is not recomputed here. Prp_MaxValue, Prp_WidthKeta and subSpinVisible read
            ' this value when they run, so set the font size before them.
            _Prp_FontSize = value
            Invalidate()
        End Set
    End Property

End Class
