' Edits which nutrition values a screen or report outputs and in what order, stored as rows of
' M_出力栄養価設定. A combo lists screens or reports from the screen/report master, and its selected row
' supplies the target number and the selectable count. Checking items in spdListEiyo appends them
' to spdListSelect, unchecking removes them, and the move buttons reorder them. Throughout,
' pri_intSelListLastRow holds the number of filled rows. Startup fills the combo before subSetData
' reads from it, and saving deletes the number's kind 1 rows, then inserts one row per selected
' item with its list position as display order.
Option Explicit On
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Math
Imports System.Reflection
Imports ComCalLib.clsShard
Imports ComCalLib.clsEnum

Public Class frmBaseEditEiyo

#Region "名称定数宣言"
    ''' <summary>栄養価マスタ選択一覧情報</summary>
    ''' <remarks></remarks>
    Private Enum e_list_eiyo As Integer
        ''' <summary>一覧表示行数</summary>
        cnt_disp_row = 20
        ''' <summary>一覧表示列数</summary>
        cnt_disp_col = 3
    End Enum

    ''' <summary>選択一覧列位置定義</summary>
    ''' <remarks></remarks>
    Private Enum e_col_sel
        ''' <summary>キー項目</summary>
        key = 0
        ''' <summary>コード</summary>
        code
        ''' <summary>名称</summary>
        name
    End Enum

    ''' <summary>選択済項目移動方向定義</summary>
    ''' <remarks></remarks>
    Private Enum c_move_code
        ''' <summary>上に移動</summary>
        up = 1
        ''' <summary>下に移動</summary>
        down
        ''' <summary>先頭に移動</summary>
        top
        ''' <summary>末尾に移動</summary>
        bottom
    End Enum
#End Region

#Region "変数宣言"

    ''' <summary>
    ''' Filter template where {0} is the screen/report number and {1} the default kind; reads use it
    ''' as is and the DELETE strips the table prefix, e.g. number 501 and kind 1 give 画面帳票番号 = 501
    ''' AND デフォルト区分 = 1.
    ''' </summary>
    Const pri_con_strWhere As String = "M_出力栄養価設定.画面帳票番号 = {0}  AND M_出力栄養価設定.デフォルト区分 = {1}"
    ''' <summary>
    ''' Default kind that every save deletes and inserts, whichever kind was last read into the
    ''' list.
    ''' </summary>
    Const pri_conData_DefKb As Integer = 1

    ''' <summary>画面名</summary>
    Private pri_strGmnNm As String = "出力栄養価設定"
    '''<summary>画面帳票番号</summary>
    Private pri_intGmnPrtNo As Integer
    '''<summary>選択可能項目数</summary>
    Private pri_intMaxSelSu As Integer
    '''<summary>選択済項目数</summary>
    Private pri_intSelListLastRow As Integer = 0
    '''<summary>コンボボックス用データテーブル</summary>
    Private pri_dt_cmb As New DataTable
    '''<summary>デフォルト区分用変数</summary>
    ''' <remarks>初期化処理時、ボタンが押された場合は"0"、それ以外は"1"で設定</remarks>
    Private pri_intData_DefKb As Integer = 1
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Passes the screen name to the base form's pro_strGmnNm, which every message box of this form
    ''' uses as its caption.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm

    End Sub
#End Region

#Region "イベント処理"

    ''' <summary>
    ''' Runs before the combo selection changes; outside execution mode (pro_blnExecFlg False), a
    ''' True result from fncChkEditChanged cancels the change and keeps the current list.
    ''' </summary>
    Private Sub uscMeishou_BeforeChanged(ByRef prm_Cancel As Boolean) Handles uscMeishouCmb.evtBeforeSelectedIndexChanged
        If pro_blnExecFlg = False Then
            If fncChkEditChanged() = True Then
                prm_Cancel = True
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>コンボ変更後処理</summary>
    ''' <remarks></remarks>
    Private Sub uscMeishou_Changed() Handles uscMeishouCmb.evtSelectedIndexChanged
        ' subSetData must run before subOvrReadMain so the reload sees the new number and
        ' selectable count; the edit flag is then reset to False.
        If pro_blnExecFlg = False Then
            subSetData()
            subOvrReadMain(True)
            pro_blnEditFlg = False
        End If

    End Sub
    ''' <summary>
    ''' 栄養価一覧のチェック変更時、選択済一覧に項目を追加・削除する
    ''' </summary>
    Private Sub spdEiyo_CheckBoxChanged(ByVal prm_dspno As Integer, ByVal prm_meisho As String, ByVal prm_blnChk As Boolean, ByVal prm_Result As Boolean) Handles spdListEiyo.EvtButtonClicked
        ' Keeps pri_intSelListLastRow in step with the checks: it is raised on each accepted check
        ' and lowered on each matched uncheck.
        Try
            With spdListSelect
                If prm_blnChk = True Then
                    ' prm_Result False means this check would exceed the selectable count, so the
                    ' check is undone and nothing is appended.
                    If prm_Result = False Then
                        MessageBox.Show("選択可能項目数を超えています", pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        spdListEiyo.subEiyokaSelChecked(prm_dspno, False, False)
                        Exit Sub
                    End If
                    ' Appends at the first empty row, whose index equals the filled count; e.g.
                    ' with rows 0 to 2 filled, the item goes to row 3 and the count becomes 4.
                    .subSetValue(pri_intSelListLastRow, e_col_sel.key, prm_dspno)
                    .subSetText(pri_intSelListLastRow, e_col_sel.name, prm_meisho)
                    pri_intSelListLastRow = pri_intSelListLastRow + 1
                Else
                    ' Scans rows 0 to selectable count minus 1 for the unchecked key, deletes the
                    ' first match and lowers the count; with no match the count is unchanged.
                    For idx As Integer = 0 To fncGetLastRow()
                        If CInt(.fncGetValue(idx, e_col_sel.key, True)) = prm_dspno Then
                            .subListAction(clsEnum.e_spd_lst_act.del, idx, -1, False, 1, 0)
                            pri_intSelListLastRow = pri_intSelListLastRow - 1
                            Exit For
                        End If
                    Next

                End If
            End With
            subEditChanged()
        Catch ex As ThrowException
            ' Adds this method to the exception's route and rethrows; any other exception is
            ' wrapped in ThrowException with the same type and method names.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '移動ボタン押下時
    Private Sub btnMove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMoveBottom.Click, btnMoveDown.Click, btnMoveTop.Click, btnMoveUp.Click
        Dim move_Code As c_move_code
        ' Maps the clicked button's name to a direction; the Handles clause covers exactly these
        ' four buttons.
        Select Case pro_clsCom.fncGetSenderName(sender, clsEnum.e_type.btn)
            Case "btnMoveUp"
                move_Code = c_move_code.up
            Case "btnMoveDown"
                move_Code = c_move_code.down
            Case "btnMoveTop"
                move_Code = c_move_code.top
            Case "btnMoveBottom"
                move_Code = c_move_code.bottom
        End Select
        subMove(move_Code)
        subEditChanged()
    End Sub

    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click
        Try
            If fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "現在の編集内容を初期値に戻します。よろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, "", False) _
                = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
            ' Kind 0 makes subOvrRead load the default rows instead of the saved ones; the Finally
            ' restores 1 even when reading fails, so later reads and every save use kind 1.
            pri_intData_DefKb = 0
            subOvrRead()
            subEditChanged()
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            pri_intData_DefKb = 1
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, "現在の編集内容をクリアします。よろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, "", False) _
            = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If
        ' Unchecks everything and empties the selected list on screen only; nothing reaches the
        ' database until an update runs.
        subListClear()
        subEditChanged()
    End Sub

#End Region

#Region "オーバーライドメソッド"

    Protected Overrides Sub subOvrInitBefore()
        Try
            ' The combo must be filled and its first row selected before subSetData reads the
            ' number and selectable count from that row.
            subSetMeishouCmb()
            subSetData()

            With spdListEiyo
                .Prp_LstPtn = clsEnum.e_eiyoka_sel_kind.eiyoka_sel
                .Prp_ColCnt = e_list_eiyo.cnt_disp_col
                .Prp_RowCnt = e_list_eiyo.cnt_disp_row
                ' Width fits all display columns: the four column widths summed, times the column
                ' count, plus 8; e.g. widths 30, 40, 100 and 20 give 190 × 3 + 8 = 578.
                .Width = (.Prp_ColWidth1 + .Prp_ColWidth2 + .Prp_ColWidth3 + .Prp_ColWidth4) * .Prp_ColCnt + 8
                .subSetInit(pro_srtPrmkey)
            End With

            'スプレッド初期処理　すべてを行う
            With spdListSelect
                'スプレッドオブジェクト初期仕様作成
                .subSetInit(clsEnum.e_spd_op_mode.row_single_row, True, 0, False, False, -1, -1, -1, -1, 20, False, True, True, Nothing, False, False, -1, True, False, True, True, False, 0, True, False, False, False, False)

                '情報行項目編集
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 99, 0, False, 1D, "0")
                ' With the key column added just before, columns follow e_col_sel order, key 0, No
                ' 1, name 2, so reordering these calls breaks every e_col_sel lookup.
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 40, True, True, Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 0, 99, 0, False, 1D, "0")
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "名  称", 241, True, True, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", True, 0, False, Color.Black, 100, False, False, ImeMode.On)

            End With

            ' Startup loads the saved rows of kind 1.
            pri_intData_DefKb = 1
            subOvrRead()

        Catch ex As ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Protected Overrides Sub subOvrRead()
        Try
            With spdListSelect
                ' The exec flag stays raised during the reload and is lowered in Finally, so it is
                ' cleared even when the query fails.
                .subSetExecFlg(True)
                ' Clearing first resets the checks, the check limit and the filled count, so the
                ' loaded rows start from an empty list.
                subListClear()

                Dim strWhere As String = String.Format(pri_con_strWhere, pri_intGmnPrtNo, pri_intData_DefKb)
                ' Each returned 栄養価番号 is checked in the nutrition list in the order the rows come
                ' back; an empty result leaves the list empty.
                Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka, "", strWhere, "", "", "", Nothing)
                    If dt.Rows.Count > 0 Then
                        For index As Integer = 0 To dt.Rows.Count - 1
                            spdListEiyo.subEiyokaSelChecked(CInt(dt.Rows(index).Item("栄養価番号")), True, True)
                        Next
                    End If
                End Using
            End With

        Catch ex As ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' Runs whether or not the read succeeded: the first row is made active and the name
            ' column is sized as the last column.
            subSetActiveRow()
            spdListSelect.subSetExecFlg(False)
            spdListSelect.subSetLastColWidth(e_col_sel.name)
        End Try
    End Sub

    ''' <summary>
    ''' 各画面毎の個別更新項目チェック処理
    ''' </summary>
    ''' <returns>True:更新項目にエラーなし False:更新項目にエラーあり</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrUpdErrChk() As Boolean
        fncOvrUpdErrChk = False
        Try
            ' Saving with no selected item is refused: focus moves to the first row's name cell, a
            ' not-set message naming 出力栄養価 is shown, and the result stays False.
            If pri_intSelListLastRow = 0 Then
                spdListSelect.Focus()
                spdListSelect.subSetActiveCell(0, e_col_sel.name, clsEnum.e_focus_set.fcs_none)
                fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "出力栄養価", False)
                Exit Function
            End If

            fncOvrUpdErrChk = True

        Catch ex As ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>各画面毎の個別更新処理を行う所</summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrUpdate()

        Try
            Dim j As Integer = -1
            ' One update time is fetched so every inserted row carries the same timestamp.
            Dim upd_Time As String = pro_clsDb.fncGetUpdTime  '旧数値４

            '４．更新SQL文の作成
            Dim sql_Value() As String = Nothing
            j = j + 1
            ' Statement 0 is the DELETE, so N selected rows give N + 1 statements; e.g. 3 rows
            ' fill indexes 0 to 3.
            ReDim Preserve sql_Value(j)  'ここで書いたSQL文により古い場合は何件でも削除する。もし、存在しない場合はなにもしない。

            Dim strWhere As String = String.Format(pri_con_strWhere, pri_intGmnPrtNo, pri_conData_DefKb)
            ' The DELETE names the bare table, so the prefix is stripped from the shared filter;
            ' it removes the current number's kind 1 rows, and none if they do not exist.
            strWhere = Replace(strWhere, "M_出力栄養価設定.", "")
            sql_Value(j) = "DELETE FROM M_出力栄養価設定 "
            sql_Value(j) += "WHERE " & strWhere

            ' List row idx - 1 supplies the key and idx becomes the display order, so the list is
            ' saved top to bottom as 1, 2, 3 and so on.
            For idx As Integer = 1 To pri_intSelListLastRow
                j = j + 1
                ReDim Preserve sql_Value(j)

                sql_Value(j) = "INSERT INTO M_出力栄養価設定 ("
                sql_Value(j) &= "  デフォルト区分"
                sql_Value(j) &= ", 画面帳票番号"
                sql_Value(j) &= ", 出力栄養価番号"
                sql_Value(j) &= ", 表示順序"
                sql_Value(j) &= ", 更新ユーザー名, 更新日付) " & Environment.NewLine
                sql_Value(j) &= "SELECT {0}, {1}, {2}, {3}, '{4}', '{5}'" & Environment.NewLine
                ' Single quotes in the user name are doubled so the value stays one SQL string
                ' literal.
                sql_Value(j) = String.Format(sql_Value(j), pri_conData_DefKb, pri_intGmnPrtNo, spdListSelect.fncGetValue(idx - 1, e_col_sel.key, True), idx, Replace(pro_srtPrmkey.user_nm, "'", "''"), upd_Time)

            Next
            ' All statements go to fncDbExec in a single call, the DELETE first and then the
            ' inserts in list order.
            pro_clsDb.fncDbExec(sql_Value, "", Nothing, 1, 10, Nothing)

            'システム情報の更新
            pro_clsCom.subSetSystemInf(pro_srtPrmkey)
            pro_srtPrmkey.subSetKey(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing)
        Catch ex As ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
        End Try

    End Sub

#End Region

#Region "サブルーチン"

    ''' <summary>
    ''' コンボで選択された帳票の番号と選択可能項目数を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetData()
        Try
            ' Both values come from the pri_dt_cmb row at the combo's selected index, the same
            ' table the combo was bound to.
            pri_intGmnPrtNo = CInt(pri_dt_cmb.Rows.Item(uscMeishouCmb.Prp_SelectedIndex).Item("NO"))
            pri_intMaxSelSu = CInt(pri_dt_cmb.Rows.Item(uscMeishouCmb.Prp_SelectedIndex).Item("栄養価数"))

            lblSelMaxSu.Text = "選択可能項目数： " & pri_intMaxSelSu.ToString
        Catch ex As ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Sub subListClear()
        Try
            ' Unchecks every item, caps checks at the selectable count, zeroes the filled count,
            ' then re-creates the selected list sized by the selectable count and renumbers it.
            spdListEiyo.subCheckClear()
            spdListEiyo.subSetCheckMax(pri_intMaxSelSu)
            pri_intSelListLastRow = 0
            spdListSelect.subSetListDataInit(pri_intMaxSelSu, -1, 0, 0, 2)
            spdListSelect.subSetAutoNo(1, 0)
            spdListSelect.subClearSelection()
        Catch ex As ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
    ''' <summary>選択済一覧アクティブ行取得処理</summary>
    ''' <returns>アクティブ行</returns>
    ''' <remarks></remarks>
    Private Function fncSelectedRow()
        fncSelectedRow = Me.spdListSelect.fncGetActiveRowIndex
    End Function
    ''' <summary>選択済一覧最終行取得処理</summary>
    ''' <returns>最終行</returns>
    ''' <remarks></remarks>
    Private Function fncGetLastRow()
        fncGetLastRow = pri_intMaxSelSu - 1 '選択可能項目数は、ListのMax件数に等しい
    End Function

    ''' <summary>選択済一覧アクティブ行設定処理</summary>
    ''' <remarks>アクティブ行が先頭以外の場合、先頭行をアクティブにする</remarks>
    Private Sub subSetActiveRow()

        ' Only an active row below the top is reset; row 0 or a negative index is left alone.
        If fncSelectedRow() > 0 Then spdListSelect.subSetActiveRow(0)

    End Sub
    ''' <summary>
    ''' 選択済項目移動処理
    ''' </summary>
    ''' <param name="prm_move">移動方向</param>
    ''' <remarks></remarks>
    Private Sub subMove(ByVal prm_move As c_move_code)

        With spdListSelect
            Try
                '移動可否チェック
                If prm_move = c_move_code.top Or prm_move = c_move_code.up Then
                    ' Up and top are refused on row 0, which cannot rise, and on rows at or past
                    ' the filled count, which are empty; e.g. with 4 filled rows, row 4 cannot
                    ' move.
                    If fncSelectedRow() = 0 Or fncSelectedRow() >= pri_intSelListLastRow Then Exit Sub
                End If
                If prm_move = c_move_code.bottom Or prm_move = c_move_code.down Then
                    ' Down and bottom are refused from the last filled row or any empty row; e.g.
                    ' with 4 filled rows, rows 3 and beyond stay put.
                    If fncSelectedRow() >= pri_intSelListLastRow - 1 Then Exit Sub
                End If

                .subSetExecFlg(True)
                '上キー／下キー／先頭／末尾
                Select Case prm_move
                    Case c_move_code.up
                        ' Bottom targets the last filled row rather than the list's last row, so
                        ' filled items stay above the empty rows.
                        .subMoveRow(fncSelectedRow, fncSelectedRow - 1, 1, -1)
                    Case c_move_code.down
                        .subMoveRow(fncSelectedRow, fncSelectedRow + 1, 1, -1)
                    Case c_move_code.top
                        .subMoveRow(fncSelectedRow, 0, 1, -1)
                    Case c_move_code.bottom
                        .subMoveRow(fncSelectedRow, pri_intSelListLastRow - 1, 1, -1)
                End Select
                ' Renumbers the list after the reorder so the numbers follow the new order.
                .subSetAutoNo(1, 0)
            Catch ex As ThrowException
                ex.subAddKeiro(MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
                Throw
            Catch ex As Exception
                Throw New ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Finally
                .subSetExecFlg(False)
            End Try
        End With

    End Sub

    ''' <summary>
    ''' コンボボックスの選択リストを一々取得する処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetMeishouCmb()
        Try
            ' The selectable count stays 0 until subSetData reads a combo row.
            pri_intMaxSelSu = 0
            Dim intGmnPrtNo As Integer = pro_srtPrmkey.gmn_prt_no

            Dim msgErrNm As String   'メッセージボックスのキャプション

            '栄養価を持つ帳票のNO取得
            Dim strWhere As String
            ' Numbers of 500 or more restrict the combo to that one number; number 100 lists every
            ' number from 100 to 499; any other number shows an error and stops with
            ' UserException.
            If intGmnPrtNo >= 500 Then
                strWhere = "画面帳票番号={0}"
                strWhere = String.Format(strWhere, CInt(pro_srtPrmkey.gmn_prt_no))
            ElseIf intGmnPrtNo = 100 Then
                strWhere = "画面帳票番号>={0} AND 画面帳票番号<{1}"
                strWhere = String.Format(strWhere, 100, 500)
            Else
                '処理中止 10-04-20 ADD START
                msgErrNm = "画面帳票番号が不正です。" & vbCrLf & "処理を終了します。"
                MessageBox.Show(msgErrNm, pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Throw New UserException(msgErrNm, MessageBoxIcon.Exclamation, -1)
                '処理中止 10-04-20 ADD E N D
            End If
            Dim dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gamen_print, "", strWhere, "", "", "", Nothing)   '画面帳票マスタより取得

            Using dt
                ' No matching master row is treated as an error and stops setup.
                If dt.Rows.Count < 1 Then
                    '1件もないときは異常
                    msgErrNm = "画面帳票番号が画面帳票マスタに登録されていません。" & vbCrLf & "処理を終了します。"
                    MessageBox.Show(msgErrNm, pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Throw New UserException(msgErrNm, MessageBoxIcon.Exclamation, -1)
                End If

                ' The combo table holds the number as value, the name as display text and the
                ' output count that subSetData reads as the selectable count.
                pri_dt_cmb.Columns.Add("NO", GetType(Integer))
                pri_dt_cmb.Columns.Add("名称", GetType(String))
                pri_dt_cmb.Columns.Add("栄養価数", GetType(Integer))

                For cnt As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = pri_dt_cmb.NewRow()
                    dr("NO") = CInt(dt.Rows(cnt).Item("画面帳票番号"))
                    dr("名称") = dt.Rows(cnt).Item("画面帳票名")
                    dr("栄養価数") = CInt(dt.Rows(cnt).Item("出力栄養価数"))
                    pri_dt_cmb.Rows.Add(dr)
                Next

                uscMeishouCmb.subSetDataSource("NO", "名称", pri_dt_cmb)
                ' Selecting row 0 gives subSetData a row to read right after this call.
                uscMeishouCmb.Prp_SelectedIndex = 0
                '帳票の時は使用不可にする
                If intGmnPrtNo >= 500 Then
                    ' For numbers of 500 or more the combo holds that one entry and is disabled.
                    uscMeishouCmb.Enabled = False
                End If
            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region


End Class
