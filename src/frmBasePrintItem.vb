' Provides a print-item form with a vertical column made up of the uscEiyoSelList list and four
' setting buttons, where each button opens its own setting form. The constructor passes five
' visibility constants through the Prp_Visible properties. Every setter stores its flag and calls
' subVisibleBtn, which rebuilds the whole layout from all five backing fields, so the layout is
' recomputed five times during construction and again on any later change. Clicks pass a form name
' and the shared pro_srtPrmkey to pro_clsCom.subShowNextForm. subOvrInitBefore initializes the
' list from that same key, and fncGetEiyoInfo returns the list's table.
Imports System.Reflection

Public Class frmBasePrintItem

    'フォームコンスト
    Private Const pri_conVisibleBtnEiy As Boolean = True
    ''' <summary>
    ''' Start-up visibility for each button area: all areas are shown except the title button, which
    ''' matches the DefaultValue attributes on the properties.
    ''' </summary>
    Private Const pri_conVisibleBtnKenshoku As Boolean = True
    Private Const pri_conVisibleBtnShnKen As Boolean = True
    Private Const pri_conVisibleBtnOin As Boolean = True
    Private Const pri_conVisibleBtnTitle As Boolean = False

#Region " Delegate Events "

    Private Sub btnClick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnOuinran.Click, btnKenshoku.Click, btnShnKenshu.Click, _
            btnTitle.Click

        Try
            ' Holds the caller's gmn_prt_no while the check-item form is open, so the shared key
            ' can be put back afterward.
            Dim oGmnPrtNo As clsEnum.e_gmn_prt_no
            Dim strNextFormName As String
            Dim strClickname As String

            strNextFormName = ""
            strClickname = pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn)

            ' The string that fncGetSenderName returns for the sender is matched against four
            ' literal names, and each match picks one form name.
            Select Case pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn)
                Case "btnOuinran"
                    strNextFormName = "frmEditOuin"
                Case "btnKenshoku"
                    ' The check-item button reuses frmEditMas, so the shared key's gmn_prt_no is
                    ' saved first and then switched to g_kenshokukomoku for that call.
                    oGmnPrtNo = pro_srtPrmkey.gmn_prt_no
                    pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.g_kenshokukomoku
                    strNextFormName = "frmEditMas"
                Case "btnShnKenshu"
                    strNextFormName = "frmEditShnKenshu"
                Case "btnTitle"
                    strNextFormName = "frmEditPrintTitle"
            End Select

            '呼出先のフォームを設定する
            pro_clsCom.subShowNextForm(Me, strNextFormName, pro_srtPrmkey, False, True, True, True)

            ' Puts the saved gmn_prt_no back once subShowNextForm returns, so this form keeps its
            ' own value; the other buttons never change it.
            If pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn) = "btnKenshoku" Then
                pro_srtPrmkey.gmn_prt_no = oGmnPrtNo
            End If

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' 初期化
    ''' </summary>
    Public Sub New()
        'この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' Each assignment goes through a property setter and re-runs subVisibleBtn, which reads
        ' all five fields; these lines come after InitializeComponent because the layout uses the
        ' designer's controls.
        Prp_VisibleBtnEiy = pri_conVisibleBtnEiy
        Prp_VisibleBtnKenshoku = pri_conVisibleBtnKenshoku
        Prp_VisibleBtnShnKen = pri_conVisibleBtnShnKen
        Prp_VisibleBtnOin = pri_conVisibleBtnOin
        Prp_VisibleBtnTitle = pri_conVisibleBtnTitle
    End Sub

    ''' <summary>
    ''' FORMイベント：初期処理（直前）
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Try
            MyBase.subOvrInitBefore()

            ' After the base pre-initialization has run, the list is initialized from the shared
            ' key and its current gmn_prt_no.
            Me.uscEiyoSelList.subSetInit(pro_srtPrmkey, pro_srtPrmkey.gmn_prt_no)

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, MethodBase.GetCurrentMethod.DeclaringType.ToString(), MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 設定ボタンの表示
    ''' </summary>
    Private Sub subVisibleBtn()
        Dim intBtnHeight As Integer
        Dim intTopBtnChange As Integer
        ' intTopBtnChange is the running top edge: each shown item is placed at it, and then it
        ' grows by that item's height, plus a 5-pixel gap after the check-item, food-inspection
        ' and seal buttons.
        intBtnHeight = 0
        intTopBtnChange = 0

        '栄養価情報一覧、食品検収項目、押印欄設定ボタン、すべてにチェックが入っていない場合、
        '                               ボタン表示領域ならびに上記ボタンをInvisible(非表示)
        If Not _Prp_VisibleBtnEiy And Not _Prp_VisibleBtnKenshoku And _
         Not _Prp_VisibleBtnShnKen And Not _Prp_VisibleBtnOin And Not _Prp_VisibleBtnTitle Then

            ' When every flag is off, only the panel is hidden; the visibility and positions of
            ' the child controls and the panel's size are left as they were.
            Me.pnlButton.Visible = False

        Else

            Me.pnlButton.Visible = True

            'すべてVisible False
            Me.uscEiyoSelList.Visible = False
            Me.btnKenshoku.Visible = False
            Me.btnShnKenshu.Visible = False
            Me.btnOuinran.Visible = False
            Me.btnTitle.Visible = False

            '栄養価情報一覧
            If _Prp_VisibleBtnEiy Then
                Me.uscEiyoSelList.Visible = True
                Me.uscEiyoSelList.Location = New Drawing.Point(0, intTopBtnChange)
                intTopBtnChange = intTopBtnChange + Me.uscEiyoSelList.Height
            End If

            '検食項目設定
            If _Prp_VisibleBtnKenshoku Then
                Me.btnKenshoku.Visible = True
                Me.btnKenshoku.Location = New Drawing.Point(0, intTopBtnChange)
                intTopBtnChange = intTopBtnChange + Me.btnKenshoku.Height + 5
            End If

            '食品検収項目設定
            If _Prp_VisibleBtnShnKen Then
                Me.btnShnKenshu.Visible = True
                Me.btnShnKenshu.Location = New Drawing.Point(0, intTopBtnChange)
                intTopBtnChange = intTopBtnChange + Me.btnShnKenshu.Height + 5
            End If

            '押印欄設定
            If _Prp_VisibleBtnOin Then
                Me.btnOuinran.Visible = True
                Me.btnOuinran.Location = New Drawing.Point(0, intTopBtnChange)
                intTopBtnChange = intTopBtnChange + Me.btnOuinran.Height + 5
            End If

            '帳票タイトル設定
            If _Prp_VisibleBtnTitle Then
                Me.btnTitle.Visible = True
                Me.btnTitle.Location = New Drawing.Point(0, intTopBtnChange)
                intTopBtnChange = intTopBtnChange + Me.btnTitle.Height
            End If

            'パネルのサイズの設定
            Me.pnlButton.Size = New Drawing.Size(Me.pnlButton.Width, intTopBtnChange)

        End If

    End Sub

    Protected Function fncGetEiyoInfo() As System.Data.DataTable
        ' Returns the DataTable held by the list control; the function is Protected, so derived
        ' print forms can read it.
        Return uscEiyoSelList.fncGetDt
    End Function

#Region " PROPERTY "

    ''' <summary>
    ''' プロパティ：栄養価設定ボタン領域の表示状態を取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("出力栄養価設定ボタン領域の表示状態を取得・設定します。"), _
     System.ComponentModel.DefaultValue(True)> Public Property Prp_VisibleBtnEiy() As Boolean
        Get
            Return _Prp_VisibleBtnEiy
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleBtnEiy = Value
            Call Me.subVisibleBtn()
        End Set
    End Property
    ''' <summary>
    ''' Backing fields like this one are read directly by subVisibleBtn, so setting a field without
    ''' going through its property leaves the layout unchanged.
    ''' </summary>
    Private _Prp_VisibleBtnEiy As Boolean

    ''' <summary>
    ''' プロパティ：検食項目設定ボタン領域の表示状態を取得・設定します。
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("検食項目設定ボタン領域の表示状態を取得・設定します。")> Public Property Prp_VisibleBtnKenshoku() As Boolean
        Get
            Return _Prp_VisibleBtnKenshoku
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleBtnKenshoku = Value
            Call Me.subVisibleBtn()
        End Set
    End Property
    Private _Prp_VisibleBtnKenshoku As Boolean

    ''' <summary>
    ''' プロパティ：食品検収項目設定ボタン領域の表示状態を取得・設定します。
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Description("食品検収項目設定ボタン領域の表示状態を取得・設定します。")> Public Property Prp_VisibleBtnShnKen() As Boolean
        Get
            Return _Prp_VisibleBtnShnKen
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleBtnShnKen = Value
            Call Me.subVisibleBtn()
        End Set
    End Property
    Private _Prp_VisibleBtnShnKen As Boolean

    ''' <summary>
    ''' プロパティ：押印欄設定ボタン領域の表示状態を取得・設定します。
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
      System.ComponentModel.Description("押印欄設定ボタン領域の表示状態を取得・設定します。")> Public Property Prp_VisibleBtnOin() As Boolean
        Get
            Return _Prp_VisibleBtnOin
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleBtnOin = Value
            Call Me.subVisibleBtn()
        End Set
    End Property
    Private _Prp_VisibleBtnOin As Boolean

    ''' <summary>
    ''' プロパティ：帳票タイトル設定ボタン領域の表示状態を取得・設定します。
    ''' </summary>
    <System.ComponentModel.Description("帳票タイトル設定ボタン領域の表示状態を取得・設定します。"), _
    System.ComponentModel.DefaultValue(False)> _
    Public Property Prp_VisibleBtnTitle() As Boolean
        Get
            Return _Prp_VisibleBtnTitle
        End Get
        Set(ByVal Value As Boolean)
            _Prp_VisibleBtnTitle = Value
            Call Me.subVisibleBtn()
        End Set
    End Property
    Private _Prp_VisibleBtnTitle As Boolean

#End Region

End Class
