' A user control that lists the short names of the nutrient values set as defaults for one
' screen/report number. It also opens a settings form to change them. subSetInit stores the key
' and number and fills the list. The button opens the form by name and then rebuilds the list from
' the database, and fncGetDt hands callers the same table that was last loaded.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType


''' <summary>
''' 出力栄養価選択ユーザーコントロールクラス
''' </summary>
''' <remarks>出力栄養価選択ユーザーコントロールクラス</remarks>
Partial Public Class uscEiyokaSel
    Inherits uscBaseOrgPnl

#Region "定数の定義"

#End Region

#Region "変数の宣言"
    ''' <summary>主キー情報設定構造体</summary>
    Private pri_srtPrmkey As clsShard.srtPrmKey

    ''' <summary>共通クラス</summary>
    Private pri_clsCom As New clsCommon

    ''' <summary>継承元フォーム名情報取得用</summary>
    Private pri_type As System.Type

    ''' <summary>画面帳票番号格納変数</summary>
    Private pri_prt_no As clsEnum.e_gmn_prt_no

    ''' <summary>栄養価項目名称格納用</summary>
    Private pri_dt As DataTable

    ''' <summary>フォントサイズ格納用</summary>
    Private _Prp_FontSize As clsEnum.e_font_size

#End Region


#Region "Windows フォーム デザイナーで生成されたコード "

    ''' <summary>
    ''' ユーザーコントロールクラス
    ''' </summary>
    ''' <remarks>ユーザーコントロールクラス</remarks>
    Public Sub New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        Prp_FontSize = clsEnum.e_font_size.fontsize_12
    End Sub


#End Region


#Region "ボタン・ラベルイベント"

    ''' <summary>
    ''' 出力栄養価設定ボタンクリック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>出力栄養価設定ボタンクリック処理</remarks>
    Private Sub btnEiyoChg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEiyoChg.Click


        ' Only the stored screen/report number and a False flag go into the key; every other
        ' argument is Nothing.
        Dim clsCmb As clsCommon
        '各種変数初期化
        pri_srtPrmkey.subSetKey(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                pri_prt_no, Nothing, Nothing, False, Nothing, Nothing)

        clsCmb = New clsCommon
        '出力栄養価設定画面の呼び出し
        clsCmb.subShowNextForm(Me.ParentForm, "frmEditEiyo", pri_srtPrmkey, True, True, True, True)
        ' Reloads once the form call returns, so saved changes show in the list.
        subListView()

    End Sub

#End Region


#Region "コントロール操作メソッド"
    ''' <summary>
    ''' コントロール初期処理
    ''' </summary>
    ''' <param name="prmKey">主キー情報設定構造体</param>
    ''' <remarks></remarks>
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey, ByVal prm_printNo As clsEnum.e_gmn_prt_no)

        ' subSetInit must run before the button is used; until then pri_prt_no holds the enum's
        ' zero value.
        pri_srtPrmkey = prmKey
        pri_prt_no = prm_printNo

        subListView()

    End Sub

    ''' <summary>
    ''' グリッド表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subListView()
        Dim Where As String
        Dim row As Integer

        '各種変数初期化
        lstEiyo.Items.Clear()


        '検索条件設定
        Where = "M_出力栄養価設定.画面帳票番号 IN ({0}) AND M_出力栄養価設定.デフォルト区分 = {1} "
        ' The enum is cast to its integer, so a number of 5 gives "画面帳票番号 IN (5) AND デフォルト区分 = 1".
        Where = String.Format(Where, CInt(pri_prt_no), 1)

        Dim clsDB As New clsDbMain
        Dim dt As DataTable = clsDB.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka, "", Where, "", "", "", Nothing)
        ' Kept so fncGetDt returns exactly the rows behind the listed items, in the same order.
        pri_dt = dt

        For row = 0 To pri_dt.Rows.Count - 1
            lstEiyo.Items.Add(dt.Rows(row).Item("略称"))
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing until subSetInit has loaded the list at least once.
    ''' </summary>
    Public Function fncGetDt() As DataTable
        Return pri_dt
    End Function


    ''' <summary>
    ''' フォントサイズ設定
    ''' </summary>
    ''' <param name="value">設定するフォントサイズ(6～18、24)</param>
    ''' <remarks>ユーザーコントロール全体（主に子コントロール）の、フォントサイズを設定します。</remarks>
    <System.ComponentModel.Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。"), _
    System.ComponentModel.DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")> _
    Public Shadows Property Prp_FontSize() As clsEnum.e_font_size

        Get
            Return _Prp_FontSize
        End Get

        Set(ByVal value As clsEnum.e_font_size)
            ' Children and the base control get the size first; the field is stored next and the
            ' control is redrawn last.
            subSetFontSize(value)

            ucpLabel.Prp_FontSize = value
            MyBase.Prp_FontSize = value
            _Prp_FontSize = value

            Me.Invalidate()

        End Set
    End Property
#End Region


End Class
