' A user control that shows up to six nutrient rows, each with a name label, a value label and a
' unit label. subSetInit reads the row names, units and decimal places from the output nutrient
' settings table and resets every value to zero. subSetEiyouka then rounds and formats incoming
' values using the decimal places saved by subSetInit, so subSetInit must run first. The font size
' and row height properties pass their settings down to the flow panel and the six sub panels.
Option Strict On
Option Explicit On

Imports FarPoint.Win.Spread
Imports System.ComponentModel

Public Class uscEiyokaMain
    Inherits uscBaseOrgFlPnl
    Private clsCom As clsCommon = New clsCommon

    Protected Const pro_conFontSize As clsEnum.e_font_size = clsEnum.e_font_size.fontsize_12
    Protected Const pro_conRowHeight As Integer = 21

    Private lblEiyouDesc() As lblLabel
    Private lblEiyoVal() As lblLabel
    Private lblEiyouTanni() As lblLabel

#Region "コンストラクタ"
    Public Sub New()
        InitializeComponent()
        Me.Prp_FontSize = clsEnum.e_font_size.fontsize_12
        Me.Prp_RowHeight = pro_conRowHeight

        ' The three arrays list the labels in row order, so index y refers to the same row in each
        ' one. Both methods depend on this.
        lblEiyouDesc = New lblLabel() {Me.lblEiyouDesc1, Me.lblEiyouDesc2, Me.lblEiyouDesc3, Me.lblEiyouDesc4, Me.lblEiyouDesc5, Me.lblEiyouDesc6}
        lblEiyoVal = New lblLabel() {lblEiyoVal1, lblEiyoVal2, lblEiyoVal3, lblEiyoVal4, lblEiyoVal5, lblEiyoVal6}
        lblEiyouTanni = New lblLabel() {lblEiyouTanni1, lblEiyouTanni2, lblEiyouTanni3, lblEiyouTanni4, lblEiyouTanni5, lblEiyouTanni6}

        Me.TabStop = False
    End Sub
#End Region

#Region "メソッド"
    Public Sub subSetInit(ByVal prm_Key As clsShard.srtPrmKey)

        Dim objDb As clsDbMain
        Dim sSQLwhere As String = Nothing
        Dim sSQLorder As String = Nothing
        Dim nCnt As Integer = Nothing

        Try
            objDb = New clsDbMain
            Dim vwkStr As String = ""
            Dim y As Integer
            Dim x As Integer
            '----------------------------------------------------------
            '     デフォルト区分：1(オン)で、取得する
            '----------------------------------------------------------

            For y = 0 To 5
                ' All six rows are cleared first so that rows beyond the returned record count
                ' stay blank. A blank description also makes subSetEiyouka skip that row.
                lblEiyouDesc(y).Text = ""
                lblEiyoVal(y).Text = ""
                lblEiyouTanni(y).Text = ""

            Next y
            '　主栄養価データ取得
            sSQLwhere = "M_出力栄養価設定.画面帳票番号 = {0} AND M_出力栄養価設定.デフォルト区分 = 1 "
            ' The screen number enum is converted to its integer, so the placeholder becomes a
            ' numeric literal in the where clause.
            sSQLwhere = String.Format(sSQLwhere, CInt(clsEnum.e_gmn_prt_no.g_eiyoka_main).ToString)

            Using tbl As DataTable = objDb.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka, , sSQLwhere, , , , clsEnum.e_db_kind.process)

                '６レコードで読み込む。←汎用マスタに依存する。
                For y = 0 To tbl.Rows.Count - 1
                    ' Records after the sixth are ignored because there are only six label rows.
                    If y > 5 Then Exit For

                    lblEiyouDesc(y).Text = tbl.Rows(y)("主要栄養価用名称").ToString
                    lblEiyouTanni(y).Text = tbl.Rows(y)("表示単位").ToString
                    lblEiyoVal(y).Text = "0"

                    ' The array grows by one slot per loaded row and is rebuilt from index 0 on
                    ' each call. If the table is empty, it is never allocated, but every
                    ' description stays blank, so subSetEiyouka never reads it.
                    ReDim Preserve Me.pri_intDecPlaces(y)
                    Me.pri_intDecPlaces(y) = CInt(tbl.Rows(y)("小数桁"))
                Next y

            End Using

            ' The "0" values go back through the formatter, so each loaded row shows zero with its
            ' own decimal places; for example, one place gives "0.0".
            Me.subSetEiyouka(lblEiyoVal(0).Text, lblEiyoVal(1).Text, lblEiyoVal(2).Text _
            , lblEiyoVal(3).Text, lblEiyoVal(4).Text, lblEiyoVal(5).Text)



        Catch ex As clsShard.ThrowException
            ' An exception that is already wrapped gets this method added to its route and is
            ' rethrown.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception

            ' Any other exception is wrapped together with the class and method name.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Sub

    Private pri_intDecPlaces() As Integer
    ''' <summary>
    ''' Values after the sixth are ignored. A non-numeric value, or a row with no description, keeps
    ''' its current text.
    ''' </summary>
    Public Sub subSetEiyouka(ByVal ParamArray prm_ary() As String)
        Try
            Dim y As Integer
            For y = 0 To UBound(prm_ary)
                If y > 5 Then
                    Exit For
                End If
                If IsNumeric(prm_ary(y)) AndAlso lblEiyouDesc(y).Text.Length > 0 Then
                    ' The value is passed to fncHasuShori with the row's decimal places and then
                    ' formatted. Zero places gives the pattern "0". Two places pads "0." to length
                    ' 4, which gives "0.00".
                    lblEiyoVal(y).Text = Format(clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, Decimal.Parse(prm_ary(y)), pri_intDecPlaces(y)), If(pri_intDecPlaces(y) = 0, "0", "0.".PadRight(pri_intDecPlaces(y) + 2, "0"c))).ToString
                End If
            Next y
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub
#End Region


    <Description("ユーザーコントロール全体の、フォントサイズを取得・設定します。"), _
    DefaultValue(GetType(clsEnum.e_font_size), "fontsize_12")> _
    Public Property Prp_FontSize() As clsEnum.e_font_size
        Set(ByVal value As clsEnum.e_font_size)

            ' The setter passes the size to the flow panel and each sub panel, then uses the
            ' enum's numeric value as the control's own font size.
            Me.flpFlowLayoutPanel.Prp_FontSize = value

            pnlPanelSub1.Prp_FontSize = value
            pnlPanelSub2.Prp_FontSize = value
            pnlPanelSub3.Prp_FontSize = value
            pnlPanelSub4.Prp_FontSize = value
            pnlPanelSub5.Prp_FontSize = value
            pnlPanelSub6.Prp_FontSize = value

            Me.Font = New Font("ＭＳ ゴシック", CSng(value))

            _Prp_FontSize = value

            Me.Invalidate()
        End Set
        Get

            Return _Prp_FontSize

        End Get
    End Property
    Private _Prp_FontSize As clsEnum.e_font_size

    <Description("1行の高さを取得・設定します。"), _
    DefaultValue(pro_conRowHeight)> _
    Public Property Prp_RowHeight() As Integer
        Set(ByVal value As Integer)
            ' Each of the six sub panels is one display row, so its height sets the row height.
            pnlPanelSub1.Height = value
            pnlPanelSub2.Height = value
            pnlPanelSub3.Height = value

            pnlPanelSub4.Height = value
            pnlPanelSub5.Height = value
            pnlPanelSub6.Height = value

            _Prp_RowHeight = value

            Me.Invalidate()

        End Set
        Get
            Return _Prp_RowHeight
        End Get
    End Property
    Private _Prp_RowHeight As Integer
End Class
