Imports System.ComponentModel

''' <summary>
''' 栄養価一覧ユーザーコントロールクラス
''' </summary>
''' <remarks>
''' 栄養価マスタの項目を Prp_ColCnt 列 × Prp_RowCnt 行に並べる。1項目は「チェック・名称・値・単位」の4列で、
''' 各列幅は Prp_ColWidth1～4（0は非表示）。出力栄養価選択（eiyoka_sel）はチェックで選び、
''' 食品（shokuhin）・基準値（kijunti）は値を入力する。
''' </remarks>
Public Class uscEiyokaList
    Inherits uscBaseOrgPnl

#Region "イベント定義"
    ''' <summary>項目のチェック変更（prm_Result=False はチェック上限超え）</summary>
    Public Event EvtButtonClicked(ByVal prm_dspno As Integer, ByVal prm_meisho As String, ByVal prm_blnChk As Boolean, ByVal prm_Result As Boolean)
#End Region

#Region "変数の宣言"
    ''' <summary>1項目あたりの列</summary>
    Private Enum e_sub_col
        ''' <summary>
        ''' Offsets of an item's four columns inside its group of grid columns. cnt (4) is the group
        ''' width, so item group g starts at grid column g × 4, and its check, name, value and unit
        ''' columns sit at +0 to +3.
        ''' </summary>
        chk = 0
        name
        value
        tani
        cnt
    End Enum

    ''' <summary>栄養価マスタ（表示順）</summary>
    Private pri_dt As DataTable
    ''' <summary>チェック可能数（0は制限なし）</summary>
    Private pri_intCheckMax As Integer = 0
    ''' <summary>一覧の行数（項目数が Prp_ColCnt × Prp_RowCnt を超える時は増える）</summary>
    Private pri_intListRow As Integer = 0
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' The label settings go through the property setters, so they act on ucpLabel directly.
    ''' Prp_LblFontSize also swaps in a new bold Font.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Prp_VisibleLabel = True
        Prp_LblFontSize = 12.0!
    End Sub
#End Region

#Region "プロパティ"
    <Description("項目を並べる列数を取得・設定します。"), DefaultValue(3)> _
    Public Property Prp_ColCnt As Integer = 3

    <Description("1列あたりの項目数を取得・設定します。"), DefaultValue(20)> _
    Public Property Prp_RowCnt As Integer = 20

    <Description("チェック列の幅を取得・設定します。(0は非表示)"), DefaultValue(0)> _
    Public Property Prp_ColWidth1 As Integer = 0

    <Description("名称列の幅を取得・設定します。"), DefaultValue(150)> _
    Public Property Prp_ColWidth2 As Integer = 150

    <Description("値列の幅を取得・設定します。(0は非表示)"), DefaultValue(90)> _
    Public Property Prp_ColWidth3 As Integer = 90

    <Description("単位列の幅を取得・設定します。(0は非表示)"), DefaultValue(50)> _
    Public Property Prp_ColWidth4 As Integer = 50

    <Description("一覧の種類を取得・設定します。"), DefaultValue(GetType(clsEnum.e_eiyoka_sel_kind), "shokuhin")> _
    Public Property Prp_LstPtn As clsEnum.e_eiyoka_sel_kind = clsEnum.e_eiyoka_sel_kind.shokuhin

    <Description("タイトルラベルの表示／非表示を取得・設定します。"), DefaultValue(True)> _
    Public Property Prp_VisibleLabel() As Boolean
        Get
            Return ucpLabel.Visible
        End Get
        Set(ByVal value As Boolean)
            ucpLabel.Visible = value
        End Set
    End Property

    <Description("ラベルフォントサイズを取得・設定します。"), DefaultValue(12.0!)> _
    Public Property Prp_LblFontSize() As Single
        Get
            Return ucpLabel.Font.Size
        End Get
        Set(ByVal value As Single)
            ' Builds a new Font that keeps only the current name and is always Bold, so any other
            ' style set on the label before this is dropped.
            ucpLabel.Font = New Font(ucpLabel.Font.Name, value, FontStyle.Bold)
        End Set
    End Property
#End Region

#Region "公開メソッド"
    ''' <summary>
    ''' 栄養価マスタを読み、一覧を作る
    ''' </summary>
    ''' <param name="prm_Key">主キー情報</param>
    Public Sub subSetInit(ByVal prm_Key As clsShard.srtPrmKey)
        ' Widths in e_sub_col order, so intWidth(e_sub_col.x) is the width for column x of every
        ' group.
        Dim intWidth() As Integer = {Prp_ColWidth1, Prp_ColWidth2, Prp_ColWidth3, Prp_ColWidth4}
        Dim blnSel As Boolean = (Prp_LstPtn = clsEnum.e_eiyoka_sel_kind.eiyoka_sel)
        Try
            pri_dt = New clsDbMain().fncGetTblData(clsEnum.e_data_kind.m_eiyoka, "", "", "", "", "", Nothing)
            ' Rows are the larger of Prp_RowCnt and the rows needed to fit every item into
            ' Prp_ColCnt groups. With 70 items, 3 groups and RowCnt 20: ceil(70 / 3) = 24 > 20, so
            ' 24 rows. Math.Max(..., 1) keeps the division off zero.
            pri_intListRow = Math.Max(Prp_RowCnt, CInt(Math.Ceiling(pri_dt.Rows.Count / Math.Max(Prp_ColCnt, 1))))

            With spdList
                ' Keeps the exec flag set while the grid is built. spdList_evtButtonClicked
                ' ignores clicks while it is on, so building raises no check events. The Finally
                ' block clears the flag even if loading fails.
                .subSetExecFlg(True)
                .subSetInit(clsEnum.e_spd_op_mode.nomal, False, CSng(Prp_FontSize), False, False, -1, -1, -1, 0, 20, False, False, True, Nothing, False, False, -1, False)
                For intGrp As Integer = 0 To Prp_ColCnt - 1
                    ' Each pass adds one item group: check, name, value and unit, in e_sub_col
                    ' order. A width of 0 passes False as the last argument, matching the "0 is
                    ' hidden" rule in the width property descriptions.
                    .subSetInfCheck(-1, -1, clsEnum.e_spd_inf_act.column_add, "", intWidth(0), Not blnSel, intWidth(0) > 0)
                    .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "", intWidth(1), True, intWidth(1) > 0)
                    .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "", intWidth(2), blnSel, intWidth(2) > 0, , , , , , , , , , , 999999999.99, 0, False, 1D, "0")
                    .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "", intWidth(3), True, intWidth(3) > 0)
                Next
                .subSetListDataInit(pri_intListRow, -1, 0, 0, If(blnSel, e_sub_col.chk, e_sub_col.value))
                ' 項目の無いセルは全てロックする
                .subSetLock(0, 0, pri_intListRow - 1, .Prp_ColCnt - 1, True, Color.Black)

                ' Items fill the grid column-major: down one group's rows, then into the next
                ' group. With 20 rows, item 45 goes to row 45 mod 20 = 5 and group 45 \ 20 = 2, so
                ' its check cell is grid column 8.
                For intIdx As Integer = 0 To pri_dt.Rows.Count - 1
                    Dim intRow As Integer = intIdx Mod pri_intListRow
                    Dim intCol As Integer = (intIdx \ pri_intListRow) * e_sub_col.cnt
                    Dim intKeta As Integer = CInt(pri_dt.Rows(intIdx)("小数桁"))
                    .subSetTag(intRow, intCol + e_sub_col.chk, CInt(pri_dt.Rows(intIdx)("栄養価番号")))
                    .subSetText(intRow, intCol + e_sub_col.name, pri_dt.Rows(intIdx)("名称").ToString)
                    .subSetText(intRow, intCol + e_sub_col.tani, pri_dt.Rows(intIdx)("表示単位").ToString)
                    ' Builds the limit from the item's 小数桁 digit count. For 2 digits it is
                    ' "999999999" & ".99" = 999999999.99. For 0 or fewer it is 999999999.
                    .subSetKeta(intRow, intCol + e_sub_col.value, CDbl("999999999" & If(intKeta > 0, "." & New String("9"c, intKeta), "")), 0)
                    .subSetValue(intRow, intCol + e_sub_col.value, 0)
                    ' Unlocks only the chosen input cell of a real item. Every other cell stays
                    ' locked from the blanket lock above, including the groups' spare rows.
                    .subSetLock(intRow, intCol + If(blnSel, e_sub_col.chk, e_sub_col.value), -1, -1, False)
                Next
            End With

        Catch ex As clsShard.ThrowException
            ' A ThrowException from deeper code has this method added to its path and is rethrown.
            ' Any other exception is wrapped in a new ThrowException named after this method.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' 栄養価番号の項目のチェックを設定する
    ''' </summary>
    ''' <param name="prm_dspno">栄養価番号</param>
    ''' <param name="prm_blnChk">チェック</param>
    ''' <param name="prm_blnEvent">True=EvtButtonClickedを上げる</param>
    Public Sub subEiyokaSelChecked(ByVal prm_dspno As Integer, ByVal prm_blnChk As Boolean, ByVal prm_blnEvent As Boolean)
        ' An 栄養価番号 that is not in the master, or a call before subSetInit, does nothing and raises
        ' no event.
        Dim intIdx As Integer = fncGetIdx(prm_dspno)
        If intIdx < 0 Then Exit Sub
        ' The flag stops the grid's own click handler from raising an event for this programmatic
        ' change. The event is raised below only when the caller asks for it.
        spdList.subSetExecFlg(True)
        spdList.subSetValue(intIdx Mod pri_intListRow, (intIdx \ pri_intListRow) * e_sub_col.cnt + e_sub_col.chk, prm_blnChk)
        spdList.subSetExecFlg(False)
        ' The limit is checked after the value is set, so the count in subRaiseChecked already
        ' includes this check.
        If prm_blnEvent Then subRaiseChecked(intIdx, prm_blnChk)
    End Sub

    ''' <summary>全ての項目のチェックを外す</summary>
    Public Sub subCheckClear()
        ' Nothing has been loaded before subSetInit, so this returns early. Clearing runs under
        ' the exec flag and raises no events.
        If IsNothing(pri_dt) Then Exit Sub
        spdList.subSetExecFlg(True)
        For intIdx As Integer = 0 To pri_dt.Rows.Count - 1
            spdList.subSetValue(intIdx Mod pri_intListRow, (intIdx \ pri_intListRow) * e_sub_col.cnt + e_sub_col.chk, False)
        Next
        spdList.subSetExecFlg(False)
    End Sub

    ''' <summary>チェック可能数を設定する（0は制限なし）</summary>
    Public Sub subSetCheckMax(ByVal prm_intMax As Integer)
        ' The limit is read only in subRaiseChecked, when the next change is reported. Checks
        ' already set are not touched.
        pri_intCheckMax = prm_intMax
    End Sub

    ''' <summary>
    ''' DataRow の「栄養価N」列の値を各項目に設定する
    ''' </summary>
    Public Sub subSetEiyoData(ByVal prm_row As DataRow)
        Dim strCol As String
        If IsNothing(pri_dt) Then Exit Sub
        For intIdx As Integer = 0 To pri_dt.Rows.Count - 1
            ' Source columns are named 栄養価 followed by the number, e.g. 栄養価 number 12 reads column
            ' "栄養価12". If that column is missing, the cell keeps its current value. DBNull is
            ' written as 0.
            strCol = "栄養価" & pri_dt.Rows(intIdx)("栄養価番号").ToString
            If prm_row.Table.Columns.Contains(strCol) Then
                spdList.subSetValue(intIdx Mod pri_intListRow, (intIdx \ pri_intListRow) * e_sub_col.cnt + e_sub_col.value, _
                                    If(IsDBNull(prm_row(strCol)), 0D, CDec(prm_row(strCol))))
            End If
        Next
    End Sub

    ''' <summary>
    ''' 各項目の値を 栄養価番号→値(文字列) で Hashtable に入れる（1～pub_MaxEiyokaCnt は初期値"0"）
    ''' </summary>
    Public Sub subGetEiyoVal(ByVal prm_hst As Hashtable)
        Dim objVal As Object
        ' Every number from 1 to pub_MaxEiyokaCnt is first set to "0", so numbers not in the
        ' master still get a key. Numbers in the master are overwritten below.
        For intNo As Integer = 1 To clsShard.pub_MaxEiyokaCnt
            prm_hst(intNo) = "0"
        Next
        If IsNothing(pri_dt) Then Exit Sub
        For intIdx As Integer = 0 To pri_dt.Rows.Count - 1
            objVal = spdList.fncGetValue(intIdx Mod pri_intListRow, (intIdx \ pri_intListRow) * e_sub_col.cnt + e_sub_col.value, True)
            ' A cell value that is not numeric is stored as "0". The invariant culture keeps "."
            ' as the decimal mark, so 1.5 is stored as "1.5" whatever the machine's locale.
            prm_hst(CInt(pri_dt.Rows(intIdx)("栄養価番号"))) = If(IsNumeric(objVal), CDec(objVal), 0D).ToString(Globalization.CultureInfo.InvariantCulture)
        Next
    End Sub

    ''' <summary>編集可否に合わせてロックセルの文字色を変える</summary>
    Public Sub subSetEnableForeColor(ByVal prm_blnEnable As Boolean)
        spdList.subSetEnableForeColor(If(prm_blnEnable, Color.Black, Color.DarkGray))
    End Sub
#End Region

#Region "内部処理"
    ''' <summary>栄養価番号の項目の位置（無い時は-1）</summary>
    Private Function fncGetIdx(ByVal prm_dspno As Integer) As Integer
        ' Linear search over the master in display order. If 栄養価番号 repeats, the first row wins.
        If IsNothing(pri_dt) Then Return -1
        For intIdx As Integer = 0 To pri_dt.Rows.Count - 1
            If CInt(pri_dt.Rows(intIdx)("栄養価番号")) = prm_dspno Then Return intIdx
        Next
        Return -1
    End Function

    ''' <summary>チェックの変更を通知する（チェック数が上限を超えたら prm_Result=False）</summary>
    Private Sub subRaiseChecked(ByVal prm_intIdx As Integer, ByVal prm_blnChk As Boolean)
        ' Counts every checked item in the grid, including the one just changed. The result is
        ' False only when an item is being checked, a limit is set, and the count is over it. For
        ' example, with a limit of 3 and a fourth check, 4 > 3 gives False. Unchecking always
        ' gives True. The cell itself stays as set; only the event reports the result.
        Dim intCnt As Integer = 0
        For intIdx As Integer = 0 To pri_dt.Rows.Count - 1
            intCnt += spdList.fncGetCheck(intIdx Mod pri_intListRow, (intIdx \ pri_intListRow) * e_sub_col.cnt + e_sub_col.chk)
        Next
        RaiseEvent EvtButtonClicked(CInt(pri_dt.Rows(prm_intIdx)("栄養価番号")), pri_dt.Rows(prm_intIdx)("名称").ToString, prm_blnChk, _
                                    Not (prm_blnChk AndAlso pri_intCheckMax > 0 AndAlso intCnt > pri_intCheckMax))
    End Sub

    Private Sub spdList_evtButtonClicked(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_btn_kind As clsEnum.e_spd_cell_type, ByVal prm_on As Boolean) Handles spdList.evtButtonClicked
        ' Inverse of the column-major layout. With 24 rows, a click at row 3, grid column 9 is
        ' group 9 \ 4 = 2, so item 2 × 24 + 3 = 51.
        Dim intIdx As Integer = (prm_intCol \ e_sub_col.cnt) * pri_intListRow + prm_intRow
        ' Ignores the click when the exec flag is on (programmatic changes), when the column is
        ' not a check column, before any data is loaded, and on spare rows past the last item.
        If spdList.fncGetExecFlg() OrElse prm_intCol Mod e_sub_col.cnt <> e_sub_col.chk OrElse IsNothing(pri_dt) OrElse intIdx >= pri_dt.Rows.Count Then Exit Sub
        subRaiseChecked(intIdx, prm_on)
    End Sub
#End Region

End Class
