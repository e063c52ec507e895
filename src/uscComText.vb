' Wraps one inner text box, txtCom, in a uscBaseOrg-derived control and re-raises its key, focus
' and text events as this control's own events. Designer-visible properties keep a backing field
' and also push the value to the inner box or the control, then call Invalidate. The constructor
' applies every default through these setters so the inner box starts in the same state the fields
' report.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class uscComText
    Inherits uscBaseOrg

    ''' <summary>
    ''' Each constant feeds both the constructor and the matching DefaultValue attribute, so the
    ''' designer only serializes a property when it differs from what the constructor set.
    ''' </summary>
    Const pri_conMaxByteLength As Integer = 10
    Const pri_conText As String = ""
    Const pri_conCharNumOnly As Boolean = False
    Const pri_conImeMode As ImeMode = ImeMode.NoControl
    Const pri_conPasswordChar As String = ""

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        'プロパティのデフォルト値を設定
        Prp_MaxByteLength = pri_conMaxByteLength
        ' Must come after Prp_MaxByteLength, because that setter may fill the box with a digit
        ' preview in the designer, which setting the text here clears again.
        Prp_Text = pri_conText
        Prp_CharNumOnly = pri_conCharNumOnly
        Prp_ImeMode = pri_conImeMode
        Prp_PasswordChar = pri_conPasswordChar

    End Sub

    ''' <summary>
    ''' Colors go straight to the inner box, not to this control, and none of the properties below
    ''' set them again.
    ''' </summary>
    Public Sub subEnableColorSet(ByVal prm_fore_color As System.Drawing.Color, ByVal prm_back_color As System.Drawing.Color)
        txtCom.ForeColor = prm_fore_color
        txtCom.BackColor = prm_back_color
    End Sub

    Private Sub txtCom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCom.KeyDown

        ' When Prp_CharNumOnly is True, Ctrl+V is suppressed so the keystroke does not reach the
        ' box, and it is not reported through evtKeyDown either.
        If _Prp_CharNumOnly = True AndAlso e.Control = True AndAlso e.KeyCode = Keys.V Then
            'KeyCode=Vの場合
            e.SuppressKeyPress = True
        Else
            ' Every other key, and Ctrl+V when the flag is off, is forwarded with the inner text
            ' box as sender.
            RaiseEvent evtKeyDown(sender, e)
        End If

    End Sub

    Private Sub txtCom_GotFocus(sender As Object, e As System.EventArgs) Handles txtCom.GotFocus
        ' The sender is txtCom, not this user control; the same holds for the other re-raised
        ' events.
        RaiseEvent evtGotFocus(sender, e)
    End Sub

    Private Sub txtCom_LostFocus(sender As Object, e As System.EventArgs) Handles txtCom.LostFocus
        RaiseEvent evtLostFocus(sender, e)
    End Sub

    Private Sub txtCom_TextChanged(sender As Object, e As System.EventArgs) Handles txtCom.TextChanged
        RaiseEvent evtTextChanged(sender, e)
    End Sub

    Public Event evtTextChanged(sender As Object, e As System.EventArgs)
    Public Event evtLostFocus(sender As Object, e As System.EventArgs)
    Public Event evtGotFocus(sender As Object, e As System.EventArgs)
    Public Event evtKeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)

    '最大入力バイト数を設定します。
    Private _Prp_MaxByteLength As Integer
    <DefaultValue(pri_conMaxByteLength)> _
    <Description("最大入力バイト数を設定します。")>
    Public Property Prp_MaxByteLength() As Integer
        Get
            Return _Prp_MaxByteLength
        End Get
        Set(ByVal value As Integer)                         '※プロパティの BrowsableAttribute(False) を削除し、標準プロパティとする
            ' In the designer, the box shows the first value digits of this string as a preview of the limit,
            ' capped at 100. For example, 10 shows "1234567890" and 150 shows all 100 characters.
            Dim mstr As String = "1234567890123456789012345678901234567890123456789012345678901234567890123456789012345678901234567890"
            '上記文字列は100Byte
            txtCom.Prp_MaxByteLength = value       'テキストボックスの最大入力バイト数
            ' The preview text is written only at design time, so at run time setting the limit
            ' leaves the entered text alone.
            If Me.DesignMode Then
                txtCom.Text = mstr.Substring(0, If(value > 100, 100, value))
            End If
            ' The field is stored after the inner box gets the limit, so the getter reports what
            ' was last set, not what the box holds.
            _Prp_MaxByteLength = value
            Me.Invalidate()                                 '再描画
        End Set
    End Property

    Private _Prp_Text As String = pri_conText
    <Description("テキストの内容を設定します。")> _
    <DefaultValue(pri_conText)> _
    Public Property Prp_Text() As String
        Get
            ' The value is rebuilt from the box on each read with line breaks removed, so "AB" &
            ' NewLine & "C" comes back as "ABC" even if the setter received it with the break.
            _Prp_Text = txtCom.Text.Replace(Environment.NewLine, "")
            Return _Prp_Text
        End Get
        Set(ByVal value As String)                      '※プロパティの BrowsableAttribute(False) を削除し、標準プロパティとする
            txtCom.Text = value
            ' The raw value is cached here, but the getter overwrites the cache on its next read.
            _Prp_Text = value
            Me.Invalidate()                                 '再描画
        End Set
    End Property

    '入力制御に数字のみ許可するか設定
    Private _Prp_CharNumOnly As Boolean
    <DefaultValue(False)> _
    <Description("英数字入力設定")> _
     Public Property Prp_CharNumOnly() As Boolean
        Get
            Return _Prp_CharNumOnly
        End Get
        Set(ByVal value As Boolean)
            _Prp_CharNumOnly = value
            Me.Invalidate()                                 '再描画
        End Set
    End Property

    'IME制御
    Private _Prp_ImeMode As ImeMode
    <DefaultValue(ImeMode.NoControl)> _
    <Description("IME設定")> _
     Public Property Prp_ImeMode() As ImeMode
        Get
            Return _Prp_ImeMode
        End Get
        Set(ByVal value As ImeMode)
            ' The mode goes to this control's ImeMode, not to txtCom.
            Me.ImeMode = value
            _Prp_ImeMode = value
            Me.Invalidate()                                 '再描画
        End Set
    End Property

    'マスクキャラクターの内容を設定します。
    Private _Prp_PasswordChar As String = pri_conPasswordChar
    <DefaultValue(pri_conPasswordChar)> _
    <Description("マスクキャラクターの内容を設定します。")> _
    Public Property Prp_PasswordChar() As String
        Get
            Return _Prp_PasswordChar
        End Get
        Set(ByVal value As String)
            ' CChar keeps only the first character, so "*#" masks with "*"; an empty string leaves
            ' the box's current mask character unchanged while the field still records "".
            If value.Length > 0 Then
                txtCom.PasswordChar = CChar(value)
            End If
            _Prp_PasswordChar = value
            Me.Invalidate()                                 '再描画
        End Set
    End Property

End Class
