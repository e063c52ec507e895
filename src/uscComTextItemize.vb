' Manages six text boxes, txtTxt1 to txtTxt6, inside the second panel of slcPanel and reaches them
' by number through txtTxt. The constructor sets the default alignment and then clears every box.
' A text change in any box is re-raised as evtTextChanged, and the alignment setter applies one
' HorizontalAlignment to all six.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class uscComTextItemize
    Inherits uscBaseOrg

   
    Const pri_conTextAlign As clsEnum.e_textalign = clsEnum.e_textalign.center
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        'プロパティのデフォルト値を設定
        Prp_TextAlign = pri_conTextAlign

        '6個のテキストボックスを空文字でセット
        For i As Integer = 1 To 6
            txtTxt(i).Text = ""
        Next i

    End Sub


    ''' <summary>
    ''' Looks the box up by name, so 3 finds "txtTxt3"; a number with no matching control yields
    ''' Nothing.
    ''' </summary>
    Public Function txtTxt(ByVal prm_index As Integer) As txtLengthTxt
        Return CType(slcPanel.Panel2.Controls("txtTxt" & prm_index.ToString), txtLengthTxt)
    End Function

    Private Sub txtCom_TextChanged(sender As Object, e As System.EventArgs) Handles txtTxt1.TextChanged, txtTxt2.TextChanged, txtTxt3.TextChanged, txtTxt4.TextChanged, txtTxt5.TextChanged, txtTxt6.TextChanged
        ' The sender is the individual box that changed, which lets handlers tell the six apart.
        RaiseEvent evtTextChanged(sender, e)
    End Sub

    Public Event evtTextChanged(sender As Object, e As System.EventArgs)

    'テキスト配置
    Private _Prp_TextAlign As clsEnum.e_textalign
    <DefaultValue(pri_conTextAlign)> _
    <Description("テキスト配置を設定します。")> _
Public Property Prp_TextAlign() As clsEnum.e_textalign
        Get
            Return _Prp_TextAlign
        End Get
        Set(ByVal value As clsEnum.e_textalign)
            ' A value outside the three cases leaves the boxes' alignment untouched but is still
            ' stored below.
            Select Case value
                Case clsEnum.e_textalign.left
                    For i As Integer = 1 To 6
                        txtTxt(i).TextAlign = HorizontalAlignment.Left
                    Next i
                Case clsEnum.e_textalign.center
                    For i As Integer = 1 To 6
                        txtTxt(i).TextAlign = HorizontalAlignment.Center
                    Next i
                Case clsEnum.e_textalign.right
                    For i As Integer = 1 To 6
                        txtTxt(i).TextAlign = HorizontalAlignment.Right
                    Next i
            End Select

            _Prp_TextAlign = value
            Me.Invalidate()

        End Set
    End Property

 
End Class
