' Wraps an inner checkbox, chkChkBox, in a control built on uscBaseOrg, and exposes its caption,
' checked state and kind as designer properties. It also passes the checkbox's checked-change
' event on to its own subscribers. Setting the kind can rewrite both the base label caption and
' the checkbox caption. The constructor therefore sets the caption before the kind, so that preset
' captions for a kind replace the blank default.
Imports System.ComponentModel

Public Class uscComChk
    Inherits uscBaseOrg

    '----------------------------------------
    ' 定数
    '----------------------------------------
    Private Const pri_conChkTitle As String = " "
    Private Const pri_conChecked As Boolean = False
    Private Const pri_conChkKind As clsEnum.e_chk_kind = clsEnum.e_chk_kind.any

    Private _Prp_ChkTitle As String
    ''' <summary>
    ''' The setter writes this field, but the getter reads chkChkBox directly, so a user click
    ''' changes what Prp_Checked returns without updating this field.
    ''' </summary>
    Private _Prp_Checked As Boolean
    Private _Prp_ChkKind As clsEnum.e_chk_kind

#Region "イベント・デリゲート宣言"
    ''' <summary>
    ''' チェック状態変更イベント・デリゲート
    ''' </summary>
    ''' <param name="blnChecked"></param>
    ''' <remarks></remarks>
    Public Event evtCheckedChanged(ByVal blnChecked As Boolean)
#End Region

#Region "プロパティ定義"
    ''' <summary>
    ''' チェックボックスの表示テキストを取得・設定します。
    ''' </summary>
    ''' <value>表示テキストを設定します。</value>
    ''' <returns>チェックボックスの表示テキストを返します。</returns>
    ''' <remarks></remarks>
    <Description("チェックボックスの表示テキストを取得・設定します。"), _
    DefaultValue(pri_conChkTitle)> _
Public Property Prp_ChkTitle() As String
        Get
            Return Me._Prp_ChkTitle
        End Get
        Set(ByVal value As String)
            Me.chkChkBox.Text = value
            Me._Prp_ChkTitle = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' チェックボックスのチェック状態を取得・設定するプロパティ
    ''' </summary>
    ''' <value>チェックボックスのチェック状態を設定します。</value>
    ''' <returns>チェックボックスのチェック状態を返します。</returns>
    ''' <remarks></remarks>
    <Description("チェックボックスのチェック状態を取得します。"), _
    DefaultValue(pri_conChecked)> _
Public Property Prp_Checked() As Boolean
        Get
            ' Returns the live state of the inner checkbox, which reflects user clicks as well as
            ' values set in code.
            Return Me.chkChkBox.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkChkBox.Checked = value
            Me._Prp_Checked = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' チェックボックスの種類を取得・設定するプロパティ
    ''' </summary>
    ''' <value>チェックボックスの種類を設定します。</value>
    ''' <returns>チェックボックスの種類を返します。</returns>
    ''' <remarks></remarks>
    <Description("チェックボックスの種類を取得・設定します。"), _
    DefaultValue(pri_conChkKind)> _
Public Property Prp_ChkKind() As clsEnum.e_chk_kind
        Get
            Return Me._Prp_ChkKind
        End Get
        Set(ByVal value As clsEnum.e_chk_kind)
            '-----コントロール内の文字統一
            Dim ww_strTitle As String = ""      '_Lbl(ﾗﾍﾞﾙ部)
            Dim ww_strChkTitle As String = ""   '_Chk(ﾁｪｯｸﾎﾞｯｸｽ部)
            ' Only alrmark has preset captions. For any other kind both strings stay empty, so the
            ' checks below leave the current label and checkbox captions unchanged.
            Select Case value
                Case clsEnum.e_chk_kind.alrmark
                    ww_strTitle = "ｱﾚﾙｷﾞｰ食品"
                    ww_strChkTitle = "アレルギーマークを印字する"
            End Select
            ' The length check keeps an empty preset from clearing a caption set earlier in code
            ' or in the designer.
            If ww_strTitle.Length > 0 Then
                Me.Prp_LblTitle = ww_strTitle
            End If
            If ww_strChkTitle.Length > 0 Then
                Me.Prp_ChkTitle = ww_strChkTitle
            End If

            ' The kind is passed to the inner checkbox after the captions are applied.
            Me.chkChkBox.Prp_ChkKind = value
            Me._Prp_ChkKind = value
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region "コンストラクタ"
    Public Sub New()
        InitializeComponent()

        '-----プロパティ初期化
        Me.Prp_ChkTitle = pri_conChkTitle
        ' With the default kind "any", no preset applies and the checkbox caption stays the single
        ' space set on the line above.
        Me.Prp_ChkKind = pri_conChkKind
    End Sub
#End Region

#Region "イベント処理"
    ''' <summary>
    ''' チェックボックスチェンジイベント
    ''' </summary>
    ''' <param name="prm_blnChecked"></param>
    ''' <remarks></remarks>
    Private Sub chkCheckBox_TextChanged(ByVal prm_blnChecked As Boolean) Handles chkChkBox.evtCheckedChanged
        ' Passes the inner checkbox's checked value on unchanged to code using this control.
        RaiseEvent evtCheckedChanged(prm_blnChecked)
    End Sub

#End Region

#Region "メソッド"
    Protected Overrides Sub subSetFontSize(prm_value As clsEnum.e_font_size)
        ' Routes the base class's font-size hook to subSetFontSizeEx.
        Me.subSetFontSizeEx(prm_value)
    End Sub
#End Region

    Public Sub subSetInit(prm_Key As clsShard.srtPrmKey)
        ' Passes the key straight to the inner checkbox, so this control keeps none of it.
        Me.chkChkBox.subSetInit(prm_Key)
    End Sub

End Class
