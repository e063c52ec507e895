''' <summary>
''' A user control for choosing a paper size (A4, A3 or B4) with radio buttons and a print scale
''' with a numeric up-down. Checking a radio button loads that size's scale into the up-down. The
''' scale is either a per-size value stored through subSetYoushiBairitsu or a fixed default. Stored
''' values only take effect on the next radio change, so subSetYoushiBairitsu should be called
''' before subSetInit or subSelectYoushi.
''' </summary>
Public Class uscPrintSelect
    Const pri_RadioY As Integer = 8
    ''' <summary>
    ''' -1 means no scale has been stored, so the radio handler falls back to its built-in default
    ''' for that size.
    ''' </summary>
    Dim pri_intBairitsuA4 As Integer = -1
    Dim pri_intBairitsuA3 As Integer = -1
    Dim pri_intBairitsuB4 As Integer = -1

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナでも必要です。
        Call Me.InitializeComponent()

        '== フォントサイズと増分の設定
        Me.Prp_FontSize = clsEnum.e_font_size.fontsize_12
        Me.nudScale.Increment = 1

    End Sub

    ''' <summary>
    ''' 画面の初期設定
    ''' </summary>
    ''' <param name="prm_Key">[IN]Keyクラス</param>
    Public Sub subSetInit(ByVal prm_Key As clsShard.srtPrmKey)

        ' A paper_size outside 1 to 3 leaves the current radio selection untouched.
        Select Case prm_Key.sys_inf.paper_size

            Case 1
                Me.rdoA4.Checked = True
            Case 2
                Me.rdoA3.Checked = True
            Case 3
                Me.rdoB4.Checked = True

        End Select

        ' This runs after the radio is checked, because checking it fires rdoYousi_CheckedChanged
        ' and resets the scale. Setting the scale here overwrites that reset with paper_ritsu.
        Me.nudScale.Value = prm_Key.sys_inf.paper_ritsu

    End Sub

    ''' <summary>
    ''' リサイズイベント
    ''' </summary>
    Private Sub uscComOrgPrintSelect_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    ''' <summary>
    ''' 様式のチェックイベント
    ''' </summary>
    Private Sub rdoYousi_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    rdoA4.CheckedChanged, rdoA3.CheckedChanged, rdoB4.CheckedChanged

        Try

            Dim ax As decimal = 0
            ' The handler also fires for the button being unchecked, so the scale may be set twice
            ' in a row. The last write comes from the newly checked button.
            Select Case pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.radio)
                Case "rdoA3"
                    ' For example, with pri_intBairitsuA3 = -1 the scale becomes 100, and with 150
                    ' stored it becomes 150.
                    ax = CDec(IIf(pri_intBairitsuA3 = -1, 100D, pri_intBairitsuA3))

                    Me.nudScale.Value = ax
                Case "rdoB4"

                    ax = CDec(IIf(pri_intBairitsuB4 = -1, 84D, pri_intBairitsuB4))

                    Me.nudScale.Value = ax
                Case "rdoA4"

                    ax = CDec(IIf(pri_intBairitsuA4 = -1, 68D, pri_intBairitsuA4))

                    Me.nudScale.Value = ax
            End Select

        Catch p_clsThrow As clsShard.ThrowException

            p_clsThrow.subErrMsgDisp(p_clsThrow.strClassName, p_clsThrow.strMethodName, Me.Text, p_clsThrow.Message, MessageBoxIcon.Hand, "なし")

        Catch ex As Exception

            Dim clsThrow As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")

            clsThrow.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name, Me.Text, ex.Message, MessageBoxIcon.Hand, "なし")

        Finally

            ' Runs on success and failure alike, so the cursor always returns to the default.
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' 様式の取得
    ''' </summary>
    Public Function fncGetYoushi() As clsEnum.e_youshi

        ' If no button is checked, the function falls through and returns the enum's zero-valued
        ' member.
        If Me.rdoA4.Checked Then

            Return clsEnum.e_youshi.a4

        ElseIf Me.rdoA3.Checked Then

            Return clsEnum.e_youshi.a3

        ElseIf Me.rdoB4.Checked Then

            Return clsEnum.e_youshi.b4

        End If

    End Function

    ''' <summary>
    ''' 拡大率の取得
    ''' </summary>
    Public Function fncGetScale() As Integer

        ' CInt rounds a fractional value to the nearest integer, with ties going to the even
        ' number.
        Return CInt(Me.nudScale.Value)

    End Function

    ''' <summary>
    ''' 様式比率の設定
    ''' </summary>
    ''' <param name="prm_intBairitsuA4">[IN]Ａ４比率</param>
    ''' <param name="prm_intBairitsuA3">[IN]Ａ３比率</param>
    ''' <param name="prm_intBairitsuB4">[IN]Ｂ４比率</param>
    Public Sub subSetYoushiBairitsu(Optional ByVal prm_intBairitsuA4 As Integer = -1, _
                              Optional ByVal prm_intBairitsuA3 As Integer = -1, Optional ByVal prm_intBairitsuB4 As Integer = -1)

        ' Each omitted argument stays -1. That passes validation and resets the stored value to
        ' "use default".
        Call subSetBairitsu(pri_intBairitsuA4, prm_intBairitsuA4)
        Call subSetBairitsu(pri_intBairitsuA3, prm_intBairitsuA3)
        Call subSetBairitsu(pri_intBairitsuB4, prm_intBairitsuB4)

    End Sub

    ''' <summary>
    ''' 倍率の設定
    ''' </summary>
    ''' <param name="prm_intBairitsu">[MODIFY]退避変数</param>
    ''' <param name="prm_intData">[IN]設定する値</param>
    Private Sub subSetBairitsu(ByRef prm_intBairitsu As Integer, ByVal prm_intData As Integer)

        '== 値が妥当であれば設定
        If prm_intData = -1 Or prm_intData > 9 And prm_intData < 201 Then

            ' In VB, And binds tighter than Or, so this accepts -1 or 10 to 200. For example, 5 or
            ' 201 leaves the stored value unchanged, while 150 is stored.
            prm_intBairitsu = prm_intData

        End If

    End Sub

    ''' <summary>
    ''' 様式の選択
    ''' </summary>
    ''' <param name="prm_intYoushi">[IN]様式</param>
    Public Sub subSelectYoushi(ByVal prm_intYoushi As clsEnum.e_youshi)

        '== 一旦解除
        Me.rdoA4.Checked = False
        ' All three buttons are cleared first, so a value that matches no Case leaves nothing
        ' checked.
        Me.rdoA3.Checked = False
        Me.rdoB4.Checked = False

        '== 選択されている様式を設定
        Select Case prm_intYoushi

            Case clsEnum.e_youshi.a4

                Me.rdoA4.Checked = True

            Case clsEnum.e_youshi.a3

                Me.rdoA3.Checked = True

            Case clsEnum.e_youshi.b4

                Me.rdoB4.Checked = True

        End Select

    End Sub

#Region "プロパティ"

#Region "フォントサイズ"

    Private _Prp_FontSize As clsEnum.e_font_size
    ''' <summary>フォントサイズの設定をする</summary>
    <ComponentModel.Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。")> _
    <ComponentModel.DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")> _
    Public Overloads Property Prp_FontSize() As clsEnum.e_font_size
        Get
            Return Me._Prp_FontSize
        End Get
        Set(ByVal value As clsEnum.e_font_size)

            ' The nested panel and the base class receive the size before the backing field is
            ' updated, and the control is repainted last.
            Call subSetFontSize(value)
            Me.pnlPanelRadio.Prp_FontSize = value

            MyBase.Prp_FontSize = value
            Me._Prp_FontSize = value

            Call subSetBaseSize(0)

            Me.Invalidate()

        End Set
    End Property

#End Region

#End Region

End Class
