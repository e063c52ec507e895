''' <summary>
''' A user control that groups twelve text boxes, found by name inside the second panel of slcPanel,
''' and treats them as one unit. Any edit in any of the twelve boxes is passed on through the single
''' evtTextChanged event, with the box that changed as sender. Prp_TextAlign sets one horizontal
''' alignment on all twelve boxes. The constructor sets center alignment and then clears every box,
''' and txtTxt gives indexed access to the boxes for all of these steps.
''' </summary>
Public Class uscComTextItemizeEx

    '定数定義
    '--------------------------------------------------------------------------------------------------------
    Private Const pri_conTextAlign As Integer = 2       'テキストアライン

    '--------------------------------------------------------------------------------------------------------
    '変数定義
    '--------------------------------------------------------------------------------------------------------
    Public Event evtTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    '=========================================================================================
    '処 理 概 要：テキスト変更時の処理
    '西暦     年月日     名前      メモ
    '
    '=========================================================================================
    Private Sub txtCom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTxt1.TextChanged, txtTxt2.TextChanged, txtTxt3.TextChanged, txtTxt4.TextChanged, txtTxt5.TextChanged, _
        txtTxt6.TextChanged, txtTxt7.TextChanged, txtTxt8.TextChanged, txtTxt9.TextChanged, txtTxt10.TextChanged, txtTxt11.TextChanged, txtTxt12.TextChanged
        'イベント発生
        RaiseEvent evtTextChanged(sender, e)
    End Sub

    '=========================================================================================
    '処 理 概 要：初期化処理
    '西暦     年月日     名前      メモ
    '
    '=========================================================================================
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Call InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Me.Prp_TextAlign = clsEnum.e_textalign.center

        ' The boxes are cleared after the alignment is set, so each cleared box raises
        ' evtTextChanged while the control is still being built.
        For ii As Integer = 1 To 12
            Me.txtTxt(ii).Text = ""
        Next
    End Sub

    Public Function txtTxt(ByVal prm_index As Integer) As txtLengthTxt
        ' The name is built from the index, so index 3 finds "txtTxt3"; an index outside 1 to 12
        ' matches no control and returns Nothing.
        Return Me.slcPanel.Panel2.Controls("txtTxt" + prm_index.ToString)
    End Function

    '/******************************************************************************
    '　機能：テキストボックスの配置設定
    '
    '　入力：
    '
    '　出力：なし
    '　備考：
    '******************************************************************************/
    <System.ComponentModel.DefaultValue(pri_conTextAlign), _
    System.ComponentModel.Description("テキスト配置を設定します。")> _
    Public Property Prp_TextAlign() As clsEnum.e_textalign
        Get
            Return Me._Prp_TextAlign
        End Get
        Set(ByVal Value As clsEnum.e_textalign)
            Dim ii As Integer

            ' A value other than left, center or right changes no box, but it is still stored
            ' below and returned by the getter.
            Select Case Value
                Case clsEnum.e_textalign.left
                    For ii = 1 To 12
                        Me.txtTxt(ii).TextAlign = HorizontalAlignment.Left
                    Next
                Case clsEnum.e_textalign.center
                    For ii = 1 To 12
                        Me.txtTxt(ii).TextAlign = HorizontalAlignment.Center
                    Next

                Case clsEnum.e_textalign.right
                    For ii = 1 To 12
                        Me.txtTxt(ii).TextAlign = HorizontalAlignment.Right
                    Next
            End Select

            Me._Prp_TextAlign = Value
            ' Invalidate asks the control to repaint so that the new alignment shows.
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Holds the last value given to Prp_TextAlign; the getter reads it back without checking the
    ''' boxes themselves.
    ''' </summary>
    Private _Prp_TextAlign As clsEnum.e_textalign
End Class
