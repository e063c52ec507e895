''' <summary>
''' Holds four txtTani text boxes alongside uscKanzan and uscEn value controls, and stops any
''' uscKanzan value from rounding to zero. A change in uscKanzan2 to uscKanzan4 runs a check over
''' all four, and subCls blanks and zeroes everything, optionally seeding the first row.
''' </summary>
Public Class uscComUnit

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Prp_FontSize = clsEnum.e_font_size.fontsize_12
    End Sub

    ''' <summary>
    ''' 入力された値の精度チェック
    ''' </summary>
    ''' <remarks>入力値を小数点３位で四捨五入して０になる場合に１に設定する</remarks>
    Private Sub subInputCheck() Handles uscKanzan4.evtValueChanged, uscKanzan3.evtValueChanged, uscKanzan2.evtValueChanged
        Dim objClsCommon As New ComCalLib.clsCommon()
        Dim dciVal As Decimal

        '値が入っていないと都合悪い！
        dciVal = objClsCommon.fncHasuShori(ComCalLib.clsEnum.e_hasu_mode.sisyagonyu, uscKanzan1.Prp_Value, 3)
        ' At three decimals 0.0004 rounds to 0 and is replaced by 1, while 0.0005 rounds to 0.001
        ' and stays as entered, since the rounded value is only tested.
        If dciVal = 0 Then
            uscKanzan1.Prp_Value = 1
        End If

        dciVal = objClsCommon.fncHasuShori(ComCalLib.clsEnum.e_hasu_mode.sisyagonyu, uscKanzan2.Prp_Value, 3)
        If dciVal = 0 Then
            uscKanzan2.Prp_Value = 1
        End If
        dciVal = objClsCommon.fncHasuShori(ComCalLib.clsEnum.e_hasu_mode.sisyagonyu, uscKanzan3.Prp_Value, 3)
        If dciVal = 0 Then
            uscKanzan3.Prp_Value = 1
        End If
        dciVal = objClsCommon.fncHasuShori(ComCalLib.clsEnum.e_hasu_mode.sisyagonyu, uscKanzan4.Prp_Value, 3)
        If dciVal = 0 Then
            uscKanzan4.Prp_Value = 1
        End If

    End Sub

    ''' <summary>
    ''' もろもろの初期化処理
    ''' </summary>
    ''' <param name="bolInit">初期化フラグ</param>
    Public Sub subCls(Optional ByVal bolInit As Boolean = False)

        txtTani1.Text = ""
        txtTani2.Text = ""
        txtTani3.Text = ""
        txtTani4.Text = ""

        uscKanzan1.Prp_Value = 0
        uscKanzan2.Prp_Value = 0
        uscKanzan3.Prp_Value = 0
        uscKanzan4.Prp_Value = 0
        uscEn1.Prp_Value = 0
        uscEn2.Prp_Value = 0
        uscEn3.Prp_Value = 0
        uscEn4.Prp_Value = 0

        ' Seeding follows the zeroing, so Kg and 1000 replace the cleared first row.
        If bolInit Then
            txtTani1.Text = "Kg"
            uscKanzan1.Prp_Value = 1000
        End If
    End Sub

End Class
