' Edits one composite food: a header food keyed by group, code and branch, its product weight and
' category, and up to 69 component rows, each with a weight in grams and a percentage share. In
' weight mode the user types component weights, and the product weight and percentages are derived
' from them. In rate mode the user types percentages and the product weight, and component weights
' are derived. Initial setup builds the table name, WHERE clause and delete statement once, and
' read, update and delete all reuse them. Saving replaces the stored rows: one delete, then one
' insert per filled row, and the form then closes.
Option Explicit On
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports Microsoft.VisualBasic.CompilerServices

Public Class frmBaseEditShnFukugo
    Inherits ComCalLib.frmBaseEditOrgTl
    ''' <summary>
    ''' Spreadsheet column indexes 0 to 6. cnt_max_row (69) and cnt_disp_row (18) are row counts
    ''' kept in the same enum. The literal 68 in the row loops below is cnt_max_row minus one, so
    ''' all 69 rows are covered.
    ''' </summary>
    Private Enum e_col_no
        key
        shncode
        no
        search
        name
        juryo
        ritu
        cnt_max_row = 69
        cnt_disp_row = 18
    End Enum
    ''' <summary>
    ''' Selected-index values of the input-mode radio group, starting at 1. A value of 1 means
    ''' component weights are typed, and 2 means percentages are typed.
    ''' </summary>
    Private Enum e_nyuryoku_idx
        jyuryo = 1
        ritu
    End Enum

    ''' <summary>
    ''' Selected-index values of the category radio group. On save these are stored as category 1, 2
    ''' and 0 respectively.
    ''' </summary>
    Private Enum e_fukugou_idx
        pan = 1
        men
        sonota
    End Enum
    Private pri_strGmnNm As String = "複合食品登録"
    ''' <summary>
    ''' Upper limit for the product weight, equal to the 999.99 maximum of the weight column. In
    ''' rate mode it caps the typed product weight; in weight mode it is checked before saving.
    ''' </summary>
    Private pri_decMaxJuryo As Decimal = 999.99D
    ''' <summary>
    ''' Required sum of the percentage column; saving is refused unless the column total equals this
    ''' exactly.
    ''' </summary>
    Private pri_decMaxritu As Decimal = 100
    ''' <summary>
    ''' WHERE template. {0} is the bracketed table name plus a dot, {1} and {2} are the header group
    ''' and code, and {3} is the branch with its single quotes doubled.
    ''' </summary>
    Private pri_where_base As String = "{0}食品群={1} AND {0}食品コード={2} AND {0}食品枝番='{3}'"
    ''' <summary>
    ''' These three are filled only in subOvrInitBefore and are then shared by read, update and
    ''' delete, so none of those may run before initial setup.
    ''' </summary>
    Private pri_where As String = ""
    Private pri_tbl_name As String = ""
    Private pri_del_sql As String = ""
    ''' <summary>
    ''' The title stored in pro_strGmnNm is the caption of every message box this form shows.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm
    End Sub

    'オーバーライド作成後にユーザーコーディング
    Protected Overrides Sub subOvrInitMenu()
        ' Most methods here handle errors the same way. A ThrowException gets this class and
        ' method name added to its route and is rethrown with Throw, which keeps its stack trace.
        ' Any other exception is wrapped once into a ThrowException carrying the same names.
        Try
            'メニューセットのオーバーライド
            '   オーバーライドした時にメニューボタン、バーを動的に作成します
            subAddToolMenu(140, clsEnum.e_tool_kind.tool, False)             '終了ボタン
            subAddToolMenu(160, clsEnum.e_tool_kind.tool, False)             '検索ボタン
            subAddToolMenu(210, clsEnum.e_tool_kind.tool, True)              '更新ボタン
            subAddToolMenu(211, clsEnum.e_tool_kind.tool, False)             '行挿入ボタン
            subAddToolMenu(212, clsEnum.e_tool_kind.tool, False)             '行削除ボタン
            subAddToolMenu(189, clsEnum.e_tool_kind.tool, True)              '比較検索ボタン

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex,
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try
    End Sub
    ''' <summary>
    ''' Applies the input mode to the grid. In weight mode the weight column is editable, the
    ''' percentage column is locked, and the product-weight box is disabled because it is then
    ''' derived from the rows. Rate mode reverses all three. prm_Index is not read, because the mode
    ''' comes from the radio's selected index, so subOvrRead can pass any value.
    ''' </summary>
    Private Sub UscNyuryokuRdo_EvtCheckedChanged(ByVal prm_Index As Integer) Handles uscNyuryokuRdo.EvtCheckedChanged
        Dim blnRituFlg As Boolean

        Try
            ' True in weight mode, despite the variable name.
            blnRituFlg = (uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo))
            ' Rows 0 to 68 cover the whole 69-row grid.
            spdList.subSetLock(0, CInt(e_col_no.juryo), 68, , Not blnRituFlg)
            spdList.subSetLock(0, CInt(e_col_no.ritu), 68, , blnRituFlg)
            uscJyuryoNum.Enabled = Not blnRituFlg
        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Keeps weights, percentages and totals consistent after a weight or percentage cell changes.
    ''' Pasting and picking a food also route through here, so every edit path recalculates the same
    ''' way.
    ''' </summary>
    Private Sub ucpSpd_Change(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) Handles spdList.evtChange
        Dim decWk As Decimal

        Try
            '構成重量または構成重量率の場合のみ
            If prm_intCol = CInt(e_col_no.juryo) Or prm_intCol = CInt(e_col_no.ritu) Then
                '食品が登録されていない時は無処理で終了
                If Not fncShnExist(prm_intRow) Then
                    ' Blanks any number typed on a row without a food, so empty rows never feed
                    ' the totals or the save checks.
                    spdList.subSetValue(prm_intRow, prm_intCol, "")
                    Exit Sub
                End If

                ' Weight mode: the product weight becomes the sum of the weight column, capped at
                ' the control's own maximum, and percentages are then derived from it.
                ' subCalcJuryoToritu reads the control, so the cap must be applied before that
                ' call.
                If uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo) Then
                    '   入力方法が重量
                    '   製品重量を集計
                    '   -合計重量より大きい場合は合計重量を採用
                    decWk = fncCalcTotal(CInt(e_col_no.juryo))
                    ' For example, rows of 120 g and 80 g total 200, which is stored unchanged
                    ' when the control's maximum is above 200.
                    If uscJyuryoNum.Prp_MaxValue > decWk Then
                        uscJyuryoNum.Prp_Value = decWk
                    Else
                        uscJyuryoNum.Prp_Value = uscJyuryoNum.Prp_MaxValue
                    End If
                    subCalcJuryoToritu()

                Else
                    '   入力方法が率の場合
                    subCalcrituToJuryo()
                    '   合計率を集計
                    decWk = fncCalcTotal(CInt(e_col_no.ritu))
                    ' Rate mode: weights were just recomputed from the percentages and the typed
                    ' product weight. The total percentage shown is the column sum, capped at the
                    ' total control's maximum.
                    If uscTotalRituNum.Prp_MaxValue > decWk Then
                        uscTotalRituNum.Prp_Value = decWk
                    Else
                        uscTotalRituNum.Prp_Value = uscTotalRituNum.Prp_MaxValue
                    End If
                End If
            End If

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' A paste is handled like a typed edit of that cell, so derived values are recalculated.
    ''' </summary>
    Private Sub spdList_evtPasteChange(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtPasteChange
        ucpSpd_Change(prm_intRow, prm_intCol)
    End Sub

    ''' <summary>
    ''' Only clicks in the search column do anything. They open the food-selection screen,
    ''' preselecting the row's current food when it has one.
    ''' </summary>
    Private Sub ucpSpd_CellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellClick
        Dim strPrmKey As String
        Dim strValue As String
        Try
            Select Case prm_intCol
                Case e_col_no.search
                    '食品選択画面表示
                    '   選択値からプライマリキーをセット
                    pro_srtPrmkey.subSetPrmKey(clsEnum.e_shn_newButton_kind.show_off)
                    ' Component codes are held as text 'group-code-branch', so splitting on '-'
                    ' gives the three key parts. A blank cell leaves the key as subSetPrmKey reset
                    ' it.
                    strPrmKey = spdList.fncGetText(prm_intRow, CInt(e_col_no.shncode), True)
                    If strPrmKey.Length > 0 Then
                        pro_srtPrmkey.shnGun = CInt(strPrmKey.Split("-"c)(0))
                        pro_srtPrmkey.shnCode = CInt(strPrmKey.Split("-"c)(1))
                        pro_srtPrmkey.shnEda = strPrmKey.Split("-"c)(2)
                    End If
                    ' The selection screen answers through pro_srtPrmkey. selected tells whether a
                    ' food was picked, and select_inf holds group, code, branch and name in
                    ' positions 0 to 3.
                    pro_clsCom.subShowNextForm(Me, "frmListSelShn", pro_srtPrmkey, False)
                    If pro_srtPrmkey.selected = True Then
                        strValue = pro_srtPrmkey.select_inf(0) & "-" & pro_srtPrmkey.select_inf(1) & "-" & pro_srtPrmkey.select_inf(2)
                        spdList.subSetValue(prm_intRow, CInt(e_col_no.shncode), strValue)
                        spdList.subSetValue(prm_intRow, CInt(e_col_no.name), pro_srtPrmkey.select_inf(3))
                        ' The new food starts at 0 in whichever column the current mode makes
                        ' editable. Running the change handler then refreshes the derived column
                        ' and the totals for it.
                        If uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.ritu) Then
                            spdList.subSetValue(prm_intRow, CInt(e_col_no.ritu), 0)
                            ucpSpd_Change(prm_intRow, CInt(e_col_no.ritu))
                        Else
                            spdList.subSetValue(prm_intRow, CInt(e_col_no.juryo), 0)
                            ucpSpd_Change(prm_intRow, CInt(e_col_no.juryo))
                        End If
                        pro_blnEditFlg = True
                    End If
            End Select
        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex,
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' In rate mode the product weight is typed by the user, so a change here recomputes every
    ''' component weight; this is skipped while pro_blnExecFlg is set. In weight mode ucpSpd_Change
    ''' sets this control itself, so only the edit flag is raised.
    ''' </summary>
    Private Sub uscJyuryoNum_evtValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uscJyuryoNum.evtValueChanged
        Try
            '   入力方法が率の場合
            If Not pro_blnExecFlg And uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.ritu) Then
                '   -合計重量より大きい場合は合計重量を採用
                If uscJyuryoNum.Prp_Value > pri_decMaxJuryo Then
                    ' Values over 999.99 are pulled back to the limit before weights are derived,
                    ' so 1200 becomes 999.99.
                    uscJyuryoNum.Prp_Value = pri_decMaxJuryo
                End If
                subCalcrituToJuryo()
            End If
            '編集ﾌﾗｸﾞを立てる
            pro_blnEditFlg = True
        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try


    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        '削除処理呼出
        subOvrDelete()
    End Sub

    ''' <summary>
    ''' Leaving a row without a food name blanks its weight and percentage, so leftover numbers on
    ''' empty rows are not summed.
    ''' </summary>
    Private Sub spdList_evtLeaveCell(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtLeaveCell
        '食品未入力時は量/率をクリア
        If spdList.fncGetText(prm_intRow, CInt(e_col_no.name), True) = "" Then
            spdList.subSetText(prm_intRow, CInt(e_col_no.juryo), "")
            spdList.subSetText(prm_intRow, CInt(e_col_no.ritu), "")
        End If
    End Sub


    'オーバーライド作成後にユーザーコーディング
    Protected Overrides Sub subOvrInitBefore()
        Try
            '初期表示前処理をオーバーライド
            '   初期表示に必要な処理は以下に記述する。
            '   諸設定や、コンボボックス項目設定等
            Me.uscShnCode.Prp_uscGunValue = CInt(pro_srtPrmkey.shnGun.ToString)
            Me.uscShnCode.Prp_uscCodeValue = CInt(pro_srtPrmkey.shnCode.ToString)
            Me.uscShnCode.Prp_uscEdaValue = pro_srtPrmkey.shnEda.ToString
            uscShnNm.Prp_Text = CStr(If(pro_srtPrmkey.prm_ary_key(0) Is Nothing, "", pro_srtPrmkey.prm_ary_key(0)))
            'プライマリーキー変数をクリア
            pro_srtPrmkey.subListPrmClr()

            pro_clsCom.subSetIconBtn(btnDelete, My.Resources.del, 3)
            'スプレッド初期化
            '- スプレッド使用設定、初期表示行数、表示列数をセット
            spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, _
                               False, _
                               0, _
                               True, _
                               False, _
                               , , , , 40, _
                               True, _
                               True, _
                               True, , _
                               False, _
                               , _
                               2, _
                               True, _
                               False, _
                               True, _
                               True, , , _
                               True, _
                               False, _
                               False, _
                               False, _
                               False)
            '- 表示列見出項目をセット
            spdList.subSetListDataInit(CInt(e_col_no.cnt_max_row), , 0, 0, 0)
            '- キー項目
            spdList.subSetInfNumber(, , clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25.0F, True, False, Color.AntiqueWhite, _
                                    clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, , , , , , , 0, 99, 0, , 1, "0")
            '- 食品コード
            spdList.subSetInfText(, , clsEnum.e_spd_inf_act.column_add, "構成食品コード", 25.0F, True, , , _
                                  clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, , , , , , , 100, , , System.Windows.Forms.ImeMode.On)
            '- No
            spdList.subSetInfNumber(, , clsEnum.e_spd_inf_act.column_add, "No", 25.0F, True, True, Color.AntiqueWhite, _
                                    clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, , , , , , Color.Black, 0, 99, 0, , 1, "0")
            '- 検索
            spdList.subSetInfImage(, , clsEnum.e_spd_inf_act.column_add, "読" & vbNewLine & "込", 25.0F, True, True, , _
                                   clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, , , , , , , My.Resources.serch1.ToBitmap)
            '- 食品名
            spdList.subSetInfText(, , clsEnum.e_spd_inf_act.column_add, "食　品　名", 280.0F, True, True, , _
                                  clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, , , , , , Color.Black, 36, , , System.Windows.Forms.ImeMode.On)
            '- 構成重量 "0.00"
            spdList.subSetInfNumber(, , clsEnum.e_spd_inf_act.column_add, "構成重量" & vbNewLine & "（ｇ）", 80.0F, False, True, , _
                                    clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, , "構成重量", , , , , 2, 999.99, 0, , 1, )
            '- 構成重量率
            spdList.subSetInfNumber(, , clsEnum.e_spd_inf_act.column_add, "構成重量率" & vbNewLine & "（％）", 90.0F, False, True, , _
                                    clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, , "構成重量率", , , , , 2, 100, 0, , 1, )
            ' The table name carries the pub_strWkPlace prefix. The branch has its single quotes
            ' doubled so it can sit inside the quoted literal of the WHERE template.
            pri_tbl_name = "[" & pub_strWkPlace & "M_複合食品]"
            pri_where = String.Format(pri_where_base, pri_tbl_name & ".", uscShnCode.Prp_uscGunValue, uscShnCode.Prp_uscCodeValue, Replace(uscShnCode.Prp_uscEdaValue, "'", "''"))
            ' Update runs this delete before reinserting, and the delete command runs it alone.
            pri_del_sql = "DELETE FROM " & pri_tbl_name & " WHERE " & pri_where
            ' Numbering before the load also numbers rows beyond the stored data. As a side effect
            ' it raises the edit flag.
            subSetRowNo()
            subOvrReadMain()
        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub


    ''' <summary>
    ''' Fills one grid row per stored row, in the order the data table returns them. It then
    ''' reapplies the input-mode locks and shows the total percentage.
    ''' </summary>
    Protected Overrides Sub subOvrRead()
        '修正処理
        Dim strSql As String = ""
        Dim dtbl_LoadData As DataTable
        Dim intRowIdx As Integer
        Dim drow_Data As DataRow

        Try
            ' pri_where limits the rows to the current header food.
            dtbl_LoadData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_fukugou, "", pri_where, pri_tbl_name)
            Using dtbl_LoadData
                With dtbl_LoadData
                    ' With nothing stored there is nothing to delete, so the delete button and
                    ' both delete menu entries are disabled.
                    If .Rows.Count = 0 Then
                        '登録データが無い場合は削除貼り付け無効
                        btnDelete.Enabled = False
                        subMenuEnableSet(pro_menu_id.f_del, False)
                        subToolMenuEnableSet(pro_menu_id.f_del, False)
                    Else
                        ' Update writes the same product weight and category on every row, so the
                        ' first row supplies both.
                        uscJyuryoNum.Prp_Value = CDec(.Rows(0)("製品重量"))
                        ' Stored category e_fukugou_kbn.sonota maps to radio index 3. Any other
                        ' stored value is used directly as the radio index, which matches the 1
                        ' and 2 that update writes for the other two categories.
                        If .Rows(0)("複合食品区分") = clsEnum.e_fukugou_kbn.sonota Then
                            uscKbnRdo.Prp_rdoSelectedIdx = CInt(e_fukugou_idx.sonota)
                        Else
                            uscKbnRdo.Prp_rdoSelectedIdx = CInt(.Rows(0)("複合食品区分"))
                        End If

                        For intRowIdx = 0 To .Rows.Count - 1
                            drow_Data = .Rows(intRowIdx)
                            ' Rebuilds the 'group-code-branch' text that cell clicks and update
                            ' later split on '-'. strSql serves only as a text buffer here.
                            strSql = drow_Data("構成食品群") & "-" & drow_Data("構成食品コード") & "-" & drow_Data("構成食品枝番")
                            spdList.subSetValue(intRowIdx, CInt(e_col_no.no), (intRowIdx + 1).ToString)
                            spdList.subSetValue(intRowIdx, CInt(e_col_no.shncode), strSql)
                            spdList.subSetValue(intRowIdx, CInt(e_col_no.name), drow_Data("呼び名"))
                            spdList.subSetValue(intRowIdx, CInt(e_col_no.juryo), drow_Data("構成分量"))
                            spdList.subSetValue(intRowIdx, CInt(e_col_no.ritu), drow_Data("構成比率"))
                            drow_Data = Nothing
                        Next
                    End If
                End With
            End Using
            ' Reapplies the column locks for the current input mode after loading; the argument is
            ' ignored.
            Call UscNyuryokuRdo_EvtCheckedChanged(1)
            Me.uscTotalRituNum.Prp_Value = fncCalcTotal(CInt(e_col_no.ritu))

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        Finally
            ' Runs on success and failure alike, so the grid's exec flag is always reset after a
            ' load attempt.
            spdList.subSetExecFlg(False)

        End Try

    End Sub

    ''' <summary>
    ''' Validates before saving and returns False after showing a message for the first problem
    ''' found. Totals are taken over the whole grid, so the checks give the same answer on every
    ''' food row; the loop returns on the first food row that fails.
    ''' </summary>
    Protected Overrides Function fncOvrUpdErrChk() As Boolean
        Dim intCnt As Integer
        Dim bln_Update As Boolean = False

        Try
            '**************************    入力チェック  *****************************

            '行数ループ
            For intCnt = 0 To 68
                '食品がある行の場合　入力チェック実行
                If fncShnExist(intCnt) Then
                    ' Set on any row holding a food, so the final check can tell an empty grid
                    ' from a valid one.
                    bln_Update = True
                    ' Weight mode requires a total weight above 0 and at most 999.99, and
                    ' percentages that sum to exactly 100. The last weighted row absorbs rounding
                    ' in subCalcJuryoToritu, so three rows of 1 g give 33.33, 33.33 and 33.34,
                    ' which sum to 100.
                    If uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo) Then
                        '分量入力の場合
                        '   合計重量が最大値を超えた場合エラー
                        If fncCalcTotal(CInt(e_col_no.juryo)) > pri_decMaxJuryo Then
                            MessageBox.Show("製品重量が最大値 " & CStr(pri_decMaxJuryo) & " を超えています。", pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        ElseIf fncCalcTotal(CInt(e_col_no.juryo)) = 0 Then
                            MessageBox.Show("製品重量が 0g です。", pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                            '      合計量100以外の時はエラー
                        ElseIf fncCalcTotal(CInt(e_col_no.ritu)) <> pri_decMaxritu Then
                            MessageBox.Show("構成重量率の合計は 100％ になるよう設定してください", pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    Else
                        '率入力の場合
                        If fncCalcTotal(CInt(e_col_no.ritu)) <> pri_decMaxritu Then
                            ' Rate mode checks the percentage sum first, then the derived weight
                            ' total, which is 0 whenever the product weight is 0. Each failure
                            ' moves focus to the control that needs fixing.
                            MessageBox.Show("構成重量率の合計は 100％ になるよう設定してください", pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Me.spdList.Focus()
                            Return False

                        ElseIf fncCalcTotal(CInt(e_col_no.juryo)) = 0 Then
                            MessageBox.Show("製品重量が 0g です。", pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            uscJyuryoNum.Focus()
                            Return False
                        End If
                    End If

                End If
            Next

            If Not bln_Update Then
                MessageBox.Show("食品が登録されていません。", pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Return True

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Saves by replacement. The statement list starts with pri_del_sql, which removes every stored
    ''' row for this food, and gets one INSERT per grid row with a food code. All statements go to
    ''' fncDbExec in a single call.
    ''' </summary>
    Protected Overrides Sub subOvrUpdate()

        Dim strSql() As String
        Dim intLastCnt As Integer
        Dim intSqlCnt As Integer
        Dim intRowCnt As Integer
        Dim strToday As String             '日付格納変数
        Dim strShnCode As String

        Try
            '**************************    更新実行  *****************************
            intLastCnt = -1
            ' One timestamp is fetched, so every inserted row carries the same update time.
            strToday = pro_clsDb.fncGetUpdTime()
            strShnCode = ""

            '削除SQL
            intLastCnt += 1
            ReDim Preserve strSql(intLastCnt)
            strSql(intLastCnt) = pri_del_sql

            ' Rows are selected by their code text, not by name as in validation. Rows without a
            ' code are skipped, so gaps in the grid close up in the saved data.
            For intRowCnt = 0 To 68
                strShnCode = spdList.fncGetText(intRowCnt, CInt(e_col_no.shncode), True)
                If strShnCode.Length > 0 Then

                    '   複合食品区分
                    intSqlCnt = 0
                    ' Radio indexes 1 and 2 are stored as 1 and 2, and index 3 as 0. An index
                    ' outside these also stores 0.
                    Select Case uscKbnRdo.Prp_rdoSelectedIdx
                        Case CInt(e_fukugou_idx.pan)
                            intSqlCnt = 1
                        Case CInt(e_fukugou_idx.men)
                            intSqlCnt = 2
                        Case CInt(e_fukugou_idx.sonota)
                            intSqlCnt = 0
                    End Select

                    ' intLastCnt doubles as the detail number. The delete took index 0, so the
                    ' first insert is detail 1; for example, filled rows 0, 3 and 4 are saved as
                    ' details 1, 2 and 3.
                    intLastCnt += 1
                    ReDim Preserve strSql(intLastCnt)
                    ' INSERT ... SELECT with literal values. Text parts are wrapped in single
                    ' quotes with embedded quotes doubled, and numeric parts are inserted
                    ' unquoted.
                    strSql(intLastCnt) = "INSERT INTO " & "[" & pub_strWkPlace & "M_複合食品]" & " " & _
                        "SELECT {0} [食品群],{1} [食品コード],'{2}' [食品枝番] "
                    strSql(intLastCnt) &= ",{3} [構成明細番号]"
                    strSql(intLastCnt) &= ",{4} [構成食品群] "
                    strSql(intLastCnt) &= ",{5} [構成食品コード] "
                    strSql(intLastCnt) &= ",'{6}' [構成食品枝番] "
                    strSql(intLastCnt) &= ",{7} [製品重量] "
                    strSql(intLastCnt) &= ",{8} [構成分量] "
                    strSql(intLastCnt) &= ",{9} [構成比率] "
                    strSql(intLastCnt) &= ",{10} [複合食品区分] "
                    strSql(intLastCnt) &= ",'{11}' [更新ユーザー名],'{12}' [更新日付] " & vbNewLine

                    strSql(intLastCnt) = String.Format(strSql(intLastCnt), _
                                                       uscShnCode.Prp_uscGunValue, _
                                                       uscShnCode.Prp_uscCodeValue, _
                                                       Replace(uscShnCode.Prp_uscEdaValue, "'", "''"), intLastCnt, _
                                                       CInt(strShnCode.Split("-"c)(0)), _
                                                       CInt(strShnCode.Split("-"c)(1)), _
                                                       Replace(strShnCode.Split("-"c)(2), "'", "''"), _
                                                       uscJyuryoNum.Prp_Value, spdList.fncGetValue(intRowCnt, CInt(e_col_no.juryo), True), spdList.fncGetValue(intRowCnt, CInt(e_col_no.ritu), True), intSqlCnt, Replace(pro_srtPrmkey.user_nm, "'", "''"), strToday)
                End If

            Next
            ' After the statements run, the edit flag is cleared, changed is set in pro_srtPrmkey,
            ' and the form closes.
            pro_clsDb.fncDbExec(strSql, , , 1)
            pro_blnEditFlg = False
            pro_srtPrmkey.changed = True

            subOvrFormClose()
        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Deletes every stored row of this food after a Yes/No confirmation. It does so only if the
    ''' grid shows at least one food, so the check is against the grid, not the database.
    ''' </summary>
    Protected Overrides Sub subOvrDelete()
        Dim intRowCnt As Integer
        Dim bln_Exist As Boolean = False
        Dim strSql() As String

        Try

            '**************************    削除実行  *****************************
            '中身が空でないスプレッドの行がある行の場合のみ更新を実行
            With spdList
                For intRowCnt = 0 To 68
                    If Me.fncShnExist(intRowCnt) Then
                        bln_Exist = True
                    End If
                Next
            End With


            If Not bln_Exist Then
                MessageBox.Show("削除対象の食品が存在しません。", pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            '削除確認
            If fncShowMessage(clsEnum.e_msg_no.q_del, pri_strGmnNm,, MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                Exit Sub
            End If

            ' A one-element array lets the same fncDbExec call that update uses run just the
            ' delete statement.
            ReDim Preserve strSql(0)

            '削除処理SQL
            strSql(0) = pri_del_sql
            pro_clsDb.fncDbExec(strSql, , , 1)
            pro_srtPrmkey.changed = True
            subOvrFormClose()
        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' Clears the block from row 0 in the name column to row 68 in the percentage column, then
    ''' resets the totals. In rate mode the typed product weight is kept and only the total
    ''' percentage is reset. Weight mode and any other index reset both.
    ''' </summary>
    Private Sub subListClear(Optional ByVal intIdxJyuryo As Integer = 0)

        Try
            spdList.subSetClear(0, e_col_no.name, e_col_no.cnt_max_row - 1, e_col_no.ritu)
            Select Case intIdxJyuryo
                Case e_nyuryoku_idx.jyuryo
                    uscJyuryoNum.Prp_Value = 0
                    uscTotalRituNum.Prp_Value = 0

                Case e_nyuryoku_idx.ritu
                    uscTotalRituNum.Prp_Value = 0

                Case Else
                    uscJyuryoNum.Prp_Value = 0
                    uscTotalRituNum.Prp_Value = 0

            End Select

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' A row counts as holding a food when its name cell has a value that is not blank after
    ''' trimming. The code column is not consulted.
    ''' </summary>
    Private Function fncShnExist(ByVal intPrmRow As Integer) As Boolean
        '引き当てた食品が全て入力されているか
        fncShnExist = False

        Try
            If Not spdList.fncGetValue(intPrmRow, CInt(e_col_no.name), True) Is Nothing AndAlso spdList.fncGetValue(intPrmRow, CInt(e_col_no.name), True).ToString.Trim <> "" Then
                fncShnExist = True
            End If

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Sums one numeric column over rows 0 to 68, skipping cells whose text is empty. Blank cells
    ''' therefore count as 0, and an empty grid gives 0.
    ''' </summary>
    Private Function fncCalcTotal(ByVal intCol As Integer) As Decimal

        Dim intRowCnt As Integer

        Try
            fncCalcTotal = 0

            For intRowCnt = 0 To 68
                If spdList.fncGetText(intRowCnt, intCol, True) <> "" Then
                    fncCalcTotal += spdList.fncGetValue(intRowCnt, intCol, True)
                End If
            Next

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Derives each row's percentage from its weight and the product weight, rounded to 2 places.
    ''' The last row with a positive weight receives whatever remains of 100, so the column sums to
    ''' exactly 100. Named rows with a zero or blank weight get 0. In rate mode no cell changes, and
    ''' only the total percentage is refreshed.
    ''' </summary>
    Private Sub subCalcJuryoToritu()
        Dim decKei As Decimal
        Dim decJyuryo As Decimal
        Dim intLastRow As Integer
        Dim decWk As Decimal
        Dim decLastRitu As Decimal
        Dim decRituCul As Decimal
        Dim cls_WkClsCom As clsCommon
        Dim blnTotalExist As Boolean
        Dim intRowCnt As Integer

        Try
            decJyuryo = uscJyuryoNum.Prp_Value
            decWk = 0
            intLastRow = 0
            decRituCul = 0
            decLastRitu = 0
            cls_WkClsCom = New clsCommon
            blnTotalExist = False

            '*******************************************************************************************
            '* 順　序
            '*      合計集計済み入力行の集計処理を行う
            '*      残り行の処理
            '*          最終入力行＝総量なら最終行に残り率、古い行は削除　残っていればエラー
            '*          求めた率を四捨五入、合計して残り率を求める　残っていればエラー

            For intRowCnt = 0 To 68
                If spdList.fncGetText(intRowCnt, CInt(e_col_no.name), True) <> "" Then
                    If uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo) Then
                        If spdList.fncGetText(intRowCnt, CInt(e_col_no.juryo), True) = "" Then
                            decKei = 0
                        Else
                            decKei = CDec(spdList.fncGetValue(intRowCnt, CInt(e_col_no.juryo), True))
                        End If
                        decWk += decKei
                        If decKei > 0 Then
                            ' decRituCul collects the rounded percentages of earlier positive
                            ' rows. After the loop it therefore holds every such row except the
                            ' last one.
                            decRituCul += decLastRitu
                            ' For example, 30 g in a 200 g product gives 15. decJyuryo is the
                            ' product-weight control, which callers set before calling here.
                            decLastRitu = decKei / decJyuryo * 100
                            '行の率を四捨五入
                            decLastRitu = cls_WkClsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decLastRitu, 2)
                            spdList.subSetValue(intRowCnt, CInt(e_col_no.ritu), decLastRitu)
                            intLastRow = intRowCnt
                        Else
                            spdList.subSetValue(intRowCnt, CInt(e_col_no.ritu), decKei)
                        End If

                    End If
                    blnTotalExist = True
                End If
            Next

            '最終入力行の率を残り率で設定
            If spdList.fncGetText(intLastRow, CInt(e_col_no.name), True) <> "" Then
                If uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo) Then
                    '食品量が個々に入力された場合
                    '   最終行修正
                    If decWk > 0 Then
                        decRituCul = 100 - decRituCul
                    End If

                    ' A negative remainder is written as 0. For example, 600, 500 and 100 g with
                    ' the product weight capped at 999.99 give 60.00 and 50.00 before the last
                    ' row, which leaves -10.
                    If decRituCul < 0 Then
                        spdList.subSetValue(intLastRow, CInt(e_col_no.ritu), 0)
                    Else
                        spdList.subSetValue(intLastRow, CInt(e_col_no.ritu), decRituCul)
                    End If
                End If
            End If

            '合計率を再集計
            If blnTotalExist Then
                uscTotalRituNum.Prp_Value = fncCalcTotal(CInt(e_col_no.ritu))
            Else
                Call subListClear(uscNyuryokuRdo.Prp_rdoSelectedIdx)
            End If

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Derives each food row's weight as percentage / 100 × product weight, rounded to 2 places.
    ''' Blank or non-positive percentages give 0, and rows without a food are left untouched. There
    ''' is no remainder adjustment, so 33.33, 33.33 and 33.34 percent of 10 g all give 3.33, for a
    ''' total of 9.99.
    ''' </summary>
    Private Sub subCalcrituToJuryo()
        Dim decWk As Decimal
        Dim decJuryo As Decimal
        Dim decRitu As Decimal
        Dim intRow As Integer
        Dim cls_WkClsCom As clsCommon


        Try
            decJuryo = uscJyuryoNum.Prp_Value
            decWk = 0
            cls_WkClsCom = New clsCommon
            With spdList
                For intRow = 0 To 68
                    decRitu = CDec(IIf(.fncGetText(intRow, CInt(e_col_no.ritu), True) = "", 0, .fncGetValue(intRow, CInt(e_col_no.ritu), True)))
                    If Me.fncShnExist(intRow) Then
                        If decRitu > 0 Then
                            decWk = decRitu / 100 * decJuryo
                            decWk = cls_WkClsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decWk, 2)
                            .subSetValue(intRow, CInt(e_col_no.juryo), decWk)
                        Else
                            .subSetValue(intRow, CInt(e_col_no.juryo), 0)
                        End If
                    End If
                Next
            End With

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the search column's image and header after rows are inserted or cleared. objColor
    ''' is left at its default value.
    ''' </summary>
    Protected Sub subSetIconCol(Optional ByVal prm_spd_act As clsEnum.e_spd_inf_act = clsEnum.e_spd_inf_act.column_set)
        Dim objColor As Color

        spdList.subSetInfImage(CInt(e_col_no.search), , prm_spd_act, "読" & vbNewLine & "込", 25.0F, True, True, _
                                objColor, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, , , , , , , My.Resources.serch1.ToBitmap)

    End Sub
    ''' <summary>
    ''' Used after rows are inserted, deleted or cleared. In weight mode it sets the product weight
    ''' to the weight sum of named rows when that sum is not 0, then re-derives percentages through
    ''' subCalcJuryoToritu.
    ''' </summary>
    Private Sub subReKeisan()

        Dim decJuryo As Decimal = 0.0
        Dim decRitu As Decimal = 0.0
        Dim intRowCnt As Integer

        ' Loops to Prp_RowCnt, the grid's current row count, rather than to the literal 68.
        For intRowCnt = 0 To spdList.Prp_RowCnt - 1
            If spdList.fncGetText(intRowCnt, CInt(e_col_no.name), True) <> "" Then
                decJuryo += spdList.fncGetValue(intRowCnt, CInt(e_col_no.juryo), True)
                decRitu += spdList.fncGetValue(intRowCnt, CInt(e_col_no.ritu), True)
            End If
        Next
        If decJuryo <> 0.0 Then
            If uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo) Then
                uscJyuryoNum.Prp_Text = CStr(decJuryo)
            End If
        End If

        Call subCalcJuryoToritu()
    End Sub

    '行挿入
    Protected Overrides Sub subOvrLineIns()
        ' Inserts as many blank rows as are selected in the first selection block, within a fixed
        ' 69-row grid. The user is asked first if foods would be pushed off the bottom. Afterwards
        ' the overflow rows are deleted: with 69 rows and 2 inserted, rows 69 and 70 go. The
        ' inactive-mode column is then locked on the insert start row and the bottom row, and the
        ' search column, numbers and values are restored.
        Dim row_cnt As Integer
        Dim srtWk As srtListSelection()

        '選択行の取得
        srtWk = spdList.fncGetSelection

        'まず選択行の行数を取得
        row_cnt = srtWk(0).row_cnt

        ' Stops when fncChkDelLine reports that the user answered No.
        If fncChkDelLine(row_cnt) Then
            Exit Sub
        End If

        '挿入実行
        spdList.subListAction(clsEnum.e_spd_lst_act.ins, srtWk(0).row_no, srtWk(0).row_no + row_cnt - 1, True, 0, 1)
        '挿入された行のロックを設定する
        spdList.subSetLock(srtWk(0).row_no, CInt(IIf(uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo), e_col_no.ritu, e_col_no.juryo)), , , True, , )
        'はみ出した最終行を削除
        spdList.subListAction(clsEnum.e_spd_lst_act.del, e_col_no.cnt_max_row, _
                              e_col_no.cnt_max_row + row_cnt - 1, True, 0, 1)
        '項目見出の設定
        subSetIconCol(clsEnum.e_spd_inf_act.column_set)
        '行NOの設定
        subSetRowNo()
        '最終行読み取り専用設定
        spdList.subSetLock(e_col_no.cnt_max_row - 1, CInt(IIf(uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo), e_col_no.ritu, e_col_no.juryo)), , , True, , )
        '   量/率再計算
        Call subReKeisan()

    End Sub

    '行削除
    Protected Overrides Sub subOvrLineDel()
        ' Deletes the first selected block of rows, and subOvrLineDelAfter then tops the grid back
        ' up to 69 rows. Numbers and derived values are rebuilt last.
        Dim srtWk As srtListSelection()

        '選択行の取得
        srtWk = spdList.fncGetSelection()

        '行削除
        spdList.subListAction(clsEnum.e_spd_lst_act.del, srtWk(0).row_no, srtWk(0).row_no + srtWk(0).row_cnt - 1, True, 0, 1)
        subOvrLineDelAfter()
        '   行NO再設定
        Call subSetRowNo()
        '   量/率再計算
        Call subReKeisan()
    End Sub

    ''' <summary>
    ''' Refills the grid to 69 rows after a delete, numbers it through the grid's auto number, and
    ''' restores the search column. It then locks the inactive-mode column on the bottom row. Being
    ''' Overridable, a derived form can replace this step.
    ''' </summary>
    Protected Overridable Sub subOvrLineDelAfter()

        Try
            '行数チェック
            If spdList.Prp_RowCnt < e_col_no.cnt_max_row Then
                spdList.subSetRowCnt(e_col_no.cnt_max_row)
                '行noの設定
                spdList.subSetAutoNo(0, 1)
                subSetIconCol(clsEnum.e_spd_inf_act.column_set)
            End If

            '一番下の行をロック
            spdList.subSetLock(e_col_no.cnt_max_row - 1, CInt(IIf(uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo), e_col_no.ritu, e_col_no.juryo)), , , True, , )
        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '行クリア
    Protected Overrides Sub subOvrLineClr()
        ' Each selected block is deleted and reinserted in place, which blanks it without shifting
        ' other rows. The inactive-mode column is then locked again on the block's first row.
        Dim row_cnt As Integer
        Dim srtWk() As srtListSelection

        srtWk = spdList.fncGetSelection

        '選択部分をクリアする
        '（クリア後に自動採番しないように一度削除してから再度挿入する）
        '   コントロールからデータセットし直さない限り画面内部ではクリアされない
        For row_cnt = 0 To srtWk.Length - 1
            spdList.subListAction(clsEnum.e_spd_lst_act.del, srtWk(row_cnt).row_no, srtWk(row_cnt).row_no + srtWk(row_cnt).row_cnt - 1, True, 0, 1)
            spdList.subListAction(clsEnum.e_spd_lst_act.ins, srtWk(row_cnt).row_no, srtWk(row_cnt).row_no + srtWk(row_cnt).row_cnt - 1, True, 0, 1)
            spdList.subSetLock(srtWk(row_cnt).row_no, CInt(IIf(uscNyuryokuRdo.Prp_rdoSelectedIdx = CInt(e_nyuryoku_idx.jyuryo), e_col_no.ritu, e_col_no.juryo)), , , True, , )
        Next

        subSetIconCol(clsEnum.e_spd_inf_act.column_set)
        subSetRowNo()
        Call subReKeisan()
    End Sub

    ''' <summary>
    ''' Returns True, cancelling the insert of prm_add_cnt rows, when one of the bottom prm_add_cnt
    ''' rows holds a food and the user answers No. Only the first such row is shown and asked about.
    ''' With 69 rows and 2 to insert, rows 67 and 68 are checked, and a food on row 67 asks about
    ''' row 68 onward, counting from 1.
    ''' </summary>
    Protected Function fncChkDelLine(ByVal prm_add_cnt As Integer) As Boolean
        Dim intRowCnt As Integer

        fncChkDelLine = False

        '食品が登録されている場合最終行が削除されるか確認
        For intRowCnt = spdList.Prp_RowCnt - prm_add_cnt To spdList.Prp_RowCnt - 1
            If spdList.fncGetText(intRowCnt, CInt(e_col_no.name), True).Length > 0 Then
                ' Sets that row as the grid's top row before asking.
                spdList.subSetTopRow(intRowCnt)
                If fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, String.Format("{0}行目以降が削除されます。よろしいですか？", intRowCnt + 1), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    'NOの場合キャンセル
                    fncChkDelLine = True
                End If
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Writes 1 to 69 into the No column, the same numbering subOvrRead writes. It raises the edit
    ''' flag on every call, including the one during initial setup.
    ''' </summary>
    Private Sub subSetRowNo()

        Dim intRowCnt As Integer
        Try
            With spdList

                For intRowCnt = 0 To 68
                    .subSetValue(intRowCnt, CInt(e_col_no.no), (intRowCnt + 1).ToString)
                Next
                pro_blnEditFlg = True
            End With

        Catch exTrow As clsShard.ThrowException
            'ログ格納、再throw
            exTrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'ExThrow発行
            Throw New clsShard.ThrowException(ex.Message, ex, _
               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


End Class
