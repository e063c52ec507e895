' Lets the user choose which allergy items are output for a screen/report number, and saves that
' choice to M_出力アレルギー設定. subOvrInitBefore first fixes the screen/report number through the name
' combo. It then lays out spdList as four blocks of key, checkbox and name columns, with room for
' 100 master items, and records each item's cell in key_to_pos and its display text in
' pri_alr_name. The checked state is held twice: in the spdList checkboxes and in pri_alr_chk,
' indexed by item code. subOvrRead, subInitRead, subListClear and the checkbox events keep the two
' in step, and subSelListDisp rebuilds spdListSelect from pri_alr_chk after each change.
' subOvrUpdate reads the checkboxes back from the grid, deletes the screen's saved rows and
' inserts one row per checked item.
Option Strict On
Option Explicit On

Imports ComCalLib.clsEnum
''' <summary>
''' アレルギーキー基本編集画面の基本クラス
''' </summary>
''' <remarks></remarks>
Public Class frmBaseEditAllergySet
    Inherits frmBaseEditOrg

#Region "フィールド"
    
#End Region

#Region "列挙体"
    ''' <summary>
    ''' 一覧の列種類
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum e_col
        ''' <summary>ｷｰ項目(Hidden)</summary>
        key
        'chk
        chk
        ''' <summary>名称</summary>
        name
        ''' <summary>列数</summary>
        col_set_cnt
        ''' <summary>イージー一覧の最大行数</summary>
        max_row_cnt = 25
        ''' <summary>列ブロック数</summary>
        max_col_cnt = 4
    End Enum
    ''' <summary>
    ''' 選択一覧の列種類
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum e_col_sel
        ''' <summary>ｷｰ項目(Hidden)</summary>
        key
        ''' <summary>
        ''' Column 1 of spdListSelect receives the 1-based order number from subSelListDisp, and
        ''' column 2 the cached name; column 0 (key) is not filled.
        ''' </summary>
        code
        ''' <summary>名称</summary>
        name
    End Enum
#End Region

#Region "メソッド(Publicメソッド等)"
    ''' <summary>
    ''' Screen title, copied into pro_strGmnNm by the constructor; pro_strGmnNm is used as the
    ''' caption of the confirmation and error message boxes.
    ''' </summary>
    Private pri_strGmnNm As String = "出力アレルギー設定"
    ''' <summary>
    ''' Screen/report number whose settings are read and written. It is taken from the combo's
    ''' selected row in subOvrInitBefore and placed unquoted into the SQL of subOvrRead and
    ''' subOvrUpdate.
    ''' </summary>
    Private pri_intGmnPrtNo As Integer
    ''' <summary>
    ''' Maps an item code, as the value read from the master query, to the text "row&lt;TAB&gt;block
    ''' start column" of its grid cell. Only items placed by subOvrInitBefore are present, so saved
    ''' codes missing from it are skipped when loading.
    ''' </summary>
    Private key_to_pos As New System.Collections.Hashtable
    ''' <summary>
    ''' Checked state per item code, for indexes 0 to 100; a code above 100 raises an index error
    ''' wherever it is used as an index. subSelListDisp only looks at indexes 1 to 100.
    ''' </summary>
    Private pri_alr_chk(100) As Boolean
    ''' <summary>
    ''' Display text "symbol：name" per item code. It is filled once in subOvrInitBefore and never
    ''' cleared, so subSelListDisp can list names without querying again.
    ''' </summary>
    Private pri_alr_name(100) As String
    ''' <summary>
    ''' Combo source with the columns NO and 名称, built by subSetMeishouCmb.
    ''' </summary>
    Private pri_dt_cmb As New DataTable
    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Only sets the title; the grid layout and data loading happen later, in subOvrInitBefore.
        MyBase.New()

        'この呼び出しはデザイナーで必要です。
        InitializeComponent()

        '共通プロパティのセット
        pro_strGmnNm = pri_strGmnNm
    End Sub

    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 同名関数オーバーライド(イベントインスタンス追加)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrAddHandler()
        Try
            ' Each button click in spdList calls subEditChanged and ignores all four event
            ' arguments. The same event also reaches spdList_CheckBoxChanged through its Handles
            ' clause, which updates pri_alr_chk and the selection list.
            AddHandler spdList.evtButtonClicked, Sub(r, c, k, v) subEditChanged()
        Catch ue As clsShard.ThrowException
            ' A ThrowException raised deeper gets this class and method appended to its route and
            ' is rethrown unchanged; every Try block in this class follows this pattern.
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped once, keeping the original as the inner exception, so
            ' callers only ever receive ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 初期値に戻すボタンClickイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click
        Try
            ' Answering No leaves the grid and the selection list untouched.
            If clsShard.fncShowMessage(e_msg_no.any, pro_strGmnNm, "アレルギー項目マスタの設定を反映します。よろしいですか？", _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Return
            ' Replaces the current checks with the master items whose 表示フラグ is 1, discarding
            ' unsaved edits. Nothing is written to the database until an update runs.
            subInitRead()
            ' The selection list must be rebuilt here, because subInitRead only changes spdList
            ' and pri_alr_chk.
            subSelListDisp()
            ' Called here because the change came from code rather than from a checkbox click.
            subEditChanged()
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 単票入力一覧チェックボックスONOFFイベント
    ''' </summary>
    ''' <param name="prm_intRow">発生行</param>
    ''' <param name="prm_intCol">発生列</param>
    ''' <param name="prm_btn_kind">ボタンの種類</param>
    ''' <param name="prm_on">クリック判定</param>
    ''' <remarks></remarks>
    Private Sub spdList_CheckBoxChanged(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_btn_kind As clsEnum.e_spd_cell_type, ByVal prm_on As Boolean) Handles spdList.evtButtonClicked
        Try
            Dim tmp_key As Integer
            ' The key cell sits directly left of each checkbox (chk is offset 1 in the block, key
            ' is offset 0), so prm_intCol - 1 gives the item code. For example, a click in column
            ' 4 reads the code from column 3. That code then indexes pri_alr_chk, so it must lie
            ' in 0..100.
            tmp_key = CInt(spdList.fncGetValue(prm_intRow, prm_intCol - 1, True))
            ' Keeps the array in step with the grid. subOvrUpdate later reads the grid, while
            ' subSelListDisp reads this array.
            pri_alr_chk(tmp_key) = prm_on
            subSelListDisp()
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' セルの編集が終了したときに発生するイベント
    ''' </summary>
    ''' <param name="prm_intRow"></param>
    ''' <param name="prm_intCol"></param>
    ''' <param name="prm_edit_value"></param>
    ''' <remarks></remarks>
    Private Sub spdList_evtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object) Handles spdList.evtEditModeOff
        Try
            ' Only checkbox columns pass this test: col_set_cnt is 3 and chk is 1, so columns 1,
            ' 4, 7 and 10 match. For example, 7 Mod 3 = 1, whereas key column 6 gives 0 and name
            ' column 8 gives 2.
            If prm_intCol Mod CInt(e_col.col_set_cnt) = CInt(e_col.chk) Then
                ' The edited value is converted with CBool and forwarded as if the checkbox had
                ' been clicked. An edit that ends this way therefore still updates pri_alr_chk and
                ' the selection list.
                spdList_CheckBoxChanged(prm_intRow, prm_intCol, e_spd_cell_type.chk_box, CBool(prm_edit_value))
            End If
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' Unchecks every checkbox and clears pri_alr_chk, then rebuilds the now empty selection list.
    ''' Saved settings stay in the database until an update runs. This handler has no Try block, so
    ''' exceptions propagate as they are.
    ''' </summary>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        ' Declining the prompt leaves everything unchanged.
        If clsShard.fncShowMessage(e_msg_no.any, pro_strGmnNm, "現在の編集内容をクリアします。よろしいですか？", _
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Return
        subListClear()
        subSelListDisp()
        subEditChanged()
    End Sub

    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 初期処理(画面個別)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try
            '明細用スプレッドの設定
            subSetMeishouCmb()
            ' subSetMeishouCmb must run just before this line, because it fills pri_dt_cmb and
            ' selects index 0. The number fixed here is then used by every later read and by the
            ' update.
            pri_intGmnPrtNo = CInt(pri_dt_cmb.Rows(uscMeishouCmb.Prp_SelectedIndex).Item("NO"))
            With spdList
                'スプレッド全体の初期化
                spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, False, 0, True, False, -1, -1, 23, 0, 20, True, False, False, _
                                   Nothing, False, False, -1, True, False, True, True, False, 0, True, False, False, False)

                '列情報の設定（データプロパティに設定しているＤＢフィールドは、キャ プションと違えない）
                Dim tmp_col_set As Integer
                ' Adds max_col_cnt (4) blocks of three columns each (key, checkbox, name), giving
                ' 12 columns. The column of field f in block b is b * col_set_cnt + f.
                For tmp_col_set = 1 To CInt(e_col.max_col_cnt)
                    'ｷｰ項目
                    .subSetInfText(-1, -1, e_spd_inf_act.column_add, _
                                   "ｷｰ項目", _
                                   25, _
                                   True, False, Nothing, _
                                   e_alm_hzn.left, _
                                   e_alm_vcl.center, 0, "アレルギー項目コード", False, 0, False, Nothing, 100, False, _
                                   , Windows.Forms.ImeMode.On)
                    'チェックボックス
                    .subSetInfCheck(-1, -1, e_spd_inf_act.column_add, _
                    "", 30, True, True, Nothing, e_alm_hzn.right, e_alm_vcl.center, 0, "", False, 0, False, Nothing, False)
                    '名称
                    .subSetInfText(-1, -1, e_spd_inf_act.column_add, _
                               "", _
                               160, _
                               True, True, Color.Gainsboro, _
                               e_alm_hzn.left, _
                               e_alm_vcl.center, 0, "", False, 10, False, Color.Black, 100, False, _
                               , Windows.Forms.ImeMode.On)

                Next tmp_col_set
                ' Creates max_row_cnt (25) rows, so the grid holds 4 × 25 = 100 item cells.
                .subSetListDataInit(CInt(e_col.max_row_cnt))

                '登録状況を入れる
                Dim strKey As String
                Dim intCntBlk As Integer = 0
                Dim intRow As Integer = 0
                Dim dt As DataTable
                Dim strAlrKmkNm As String = ""
                Dim MeiNm As String = ""
                Dim i As Integer
                Dim clsDbSqlMst As New clsDbSqlMaster
                ' Loads the master items with a code above 0. They are placed in whatever order
                ' this generated SQL returns them.
                strKey = clsDbSqlMst.fncGetSqlString(e_data_kind.m_arlkmk, "", "アレルギー項目コード>0")


                ' When the database layer reports a table-name suffix, every occurrence of
                ' M_アレルギー項目 in the SQL is renamed to the suffixed table. subOvrRead and
                ' subInitRead repeat the same substitution.
                Dim tmp_str_table_name_suf As String = pro_clsDb.fncGetTableNmSufStr
                If tmp_str_table_name_suf <> "" Then
                    strKey = strKey.Replace("M_アレルギー項目", "M_アレルギー項目" & tmp_str_table_name_suf)
                End If

                dt = pro_clsDb.fncGetQueryData(strKey, pro_clsDb.fncGetConStr)
                Try
                    ' The count of master rows is shown as the number of selectable items.
                    lblSelMaxSu.Text = "選択可能項目数： " & dt.Rows.Count.ToString
                    For i = 0 To dt.Rows.Count - 1 Step 1

                        ' Items fill the grid one block at a time: the row counts up from 0, and
                        ' after 25 rows the block start column advances by 3. For example, the
                        ' 27th item (i = 26) lands at row 1 of the block starting at column 3 and
                        ' is stored as "1<TAB>3".
                        key_to_pos(dt.Rows(i).Item("アレルギー項目コード")) = intRow.ToString & vbTab & intCntBlk.ToString
                        .subSetText(intRow, intCntBlk, CStr(dt.Rows(i).Item("アレルギー項目コード")))
                        ' Only cells that receive an item have their checkbox unlocked here.
                        .subSetLock(intRow, intCntBlk + 1, intRow, intCntBlk + 1, False)
                        ' The display symbol is padded to width 2 with spaces by fncPadding, then
                        ' joined to the item name with a full-width colon.
                        MeiNm = pro_clsCom.fncPadding(CStr(dt.Rows(i).Item("表示記号")), 2, " ", True)
                        strAlrKmkNm = String.Format("{0}：{1}", MeiNm, dt.Rows(i).Item("アレルギー項目名"))
                        .subSetValue(intRow, intCntBlk + 2, strAlrKmkNm)
                        .subSetBackColor(intRow, intCntBlk + 2, intRow, intCntBlk + 2, Color.LemonChiffon)
                        intRow += 1

                        ' Caches the display text by code for subSelListDisp; the code must lie in
                        ' 0..100 to fit the array.
                        pri_alr_name(CInt(dt.Rows(i).Item("アレルギー項目コード"))) = strAlrKmkNm

                        ' After every 25th item, the next item starts a new block at row 0.
                        If intRow Mod CInt(e_col.max_row_cnt) = 0 Then
                            intCntBlk += CInt(e_col.col_set_cnt)
                            intRow = 0
                        End If
                    Next i
                Finally
                    ' The master table is released even if filling the grid fails.
                    If dt IsNot Nothing Then dt.Dispose()
                End Try

            End With

            ' The selection list gets a numeric key column, a No column and a name column, in the
            ' order of e_col_sel.
            With spdListSelect
                'スプレッド全体の初期化
                .subSetInit(clsEnum.e_spd_op_mode.row_single_row, True, 0, False, False, -1, -1, , , 20, False, True, True, _
                            Nothing, False, False, -1, True, False, True, True, False, 0, True, False, False, False)

                '列情報の設定（データプロパティに設定しているＤＢフィールドは、キャ プションと違えない）
                'キー項目
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                                 "ｷｰ項目", _
                                 25, _
                                 True, False, Nothing, _
                                 clsEnum.e_alm_hzn.right, _
                                 clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 0, 99)
                'No
                .subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                                   "No", _
                                   30, _
                                   True, True, Color.AntiqueWhite, _
                                   clsEnum.e_alm_hzn.center, _
                                   clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, _
                                   0, 100)
                .subSetScrollvarAlways(False, True)

                '名称
                .subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, _
                                "名  称", _
                                168, _
                                True, True, Nothing, _
                                 clsEnum.e_alm_hzn.left, _
                                 clsEnum.e_alm_vcl.center, 0, "", True, 0, False, Color.Black, 100, False, False, _
                                 Windows.Forms.ImeMode.On)
                .subSetEditStartColNo(CInt(e_col_sel.name))
            End With

            '初期読み込み
            subOvrRead()
            ' Loading the saved settings must follow the grid setup, because it looks up
            ' key_to_pos and uses pri_intGmnPrtNo. The selection list is then rebuilt from the
            ' pri_alr_chk state that loading sets.
            subSelListDisp()

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 編集モード時の読込処理（内容は画面ごとに異なる）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrRead()
        ' The grid and the array are cleared first, so only the saved items end up checked. The
        ' exec flag set below is reset in Finally.
        Try
            '一覧未編集
            spdList.subSetExecFlg(True)

            '一覧クリア
            subListClear()

            '読込用SQL作成
            Dim strSql As String = ""
            ' Selects the codes of master items that have a saved row for the current
            ' screen/report number. The suffix replacement below only renames M_アレルギー項目;
            ' M_出力アレルギー設定 does not contain that text, so it is always read under its plain name.
            strSql = "SELECT A.アレルギー項目コード " + System.Environment.NewLine
            strSql += "FROM M_アレルギー項目 A " + System.Environment.NewLine
            strSql += "INNER JOIN M_出力アレルギー設定 B ON  A.アレルギー項目コード=B.アレルギー項目コード " + System.Environment.NewLine
            strSql += String.Format("WHERE 画面帳票番号={0}", pri_intGmnPrtNo) + System.Environment.NewLine
            strSql += "ORDER BY A.アレルギー項目コード"


            Dim tmp_str_table_name_suf As String = pro_clsDb.fncGetTableNmSufStr
            If tmp_str_table_name_suf <> "" Then
                strSql = strSql.Replace("M_アレルギー項目", "M_アレルギー項目" & tmp_str_table_name_suf)
            End If
            'データテーブルに読込
            Using dt As DataTable = pro_clsDb.fncGetQueryData(strSql, pro_clsDb.fncGetConStr)

                With dt
                    If .Rows.Count > 0 Then
                        Dim intCntBlk As Integer = 0
                        Dim intRow As Integer = 0

                        Dim row As Integer = 0

                        Dim strKey(-1) As String
                        For row = 0 To .Rows.Count - 1 Step 1
                            ' Saved codes that are not in key_to_pos are ignored, so they are
                            ' neither shown nor counted as selected.
                            If Not IsNothing(key_to_pos(dt.Rows(row).Item("アレルギー項目コード"))) Then
                                Dim strkey_to_pos As String = key_to_pos(dt.Rows(row).Item("アレルギー項目コード")).ToString
                                strKey = strkey_to_pos.Split(CChar(vbTab))
                                intRow = Integer.Parse(strKey(0))
                                ' The stored block start column plus chk (1) gives the checkbox
                                ' column. For example, "1<TAB>3" checks row 1, column 4.
                                intCntBlk = CInt(CDbl(strKey(1)) + CInt(e_col.chk))

                                spdList.subSetValue(intRow, intCntBlk, True)
                                ' Mirrors the grid check in pri_alr_chk, which is what the
                                ' selection list reads.
                                pri_alr_chk(CInt(dt.Rows(row).Item("アレルギー項目コード"))) = True

                            End If

                        Next row

                    End If
                End With
            End Using
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Reset in Finally, so the flag is cleared even when the query fails.
            spdList.subSetExecFlg(False)
            ' After loading, the cursor is placed on the first checkbox cell.
            spdList.subSetActiveCell(0, CInt(e_col.chk), clsEnum.e_focus_set.fcs_none)
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 編集モード時の更新処理（内容は画面ごとに異なる）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrUpdate()
        Try
            '更新用SQL作成
            Dim tmp_max_row_no As Integer = -1
            ' One timestamp from the database layer is used for every inserted row.
            Dim strUpdTime As String = pro_clsDb.fncGetUpdTime
            Dim strSql() As String = Nothing

            'ﾃﾞｰﾀｸﾘｱを作る
            tmp_max_row_no += 1
            ReDim Preserve strSql(tmp_max_row_no)
            ' The first statement deletes all saved rows for this screen/report number, so the
            ' inserts that follow replace the set completely. If nothing is checked, only the
            ' delete remains.
            strSql(tmp_max_row_no) = "DELETE FROM M_出力アレルギー設定 "
            strSql(tmp_max_row_no) += String.Format("WHERE 画面帳票番号={0}", pri_intGmnPrtNo)

            Dim row As Integer = 0
            Dim col As Integer = 0
            ' Scans every cell block by block, rows 0 to 24, reading the checkbox at block start +
            ' 1 and the code text at block start. Inserts therefore follow grid order, not click
            ' order.
            For pic As Integer = 0 To CInt(e_col.max_col_cnt) - 1 Step 1
                For row = 0 To CInt(e_col.max_row_cnt) - 1 Step 1
                    row = CInt(row)
                    col = pic * CInt(e_col.col_set_cnt)
                    ' Reads the grid rather than pri_alr_chk, so the saved set is exactly what the
                    ' checkboxes show.
                    If CBool(spdList.fncGetValue(row, col + 1, True)) = True Then
                        tmp_max_row_no += 1
                        ReDim Preserve strSql(tmp_max_row_no)
                        strSql(tmp_max_row_no) = "INSERT INTO M_出力アレルギー設定 "
                        strSql(tmp_max_row_no) += "SELECT {0}, {1}, '{2}', '{3}'" + System.Environment.NewLine
                        ' The screen/report number and the code go in unquoted; the user name and
                        ' update time go in quoted. Single quotes in the user name are doubled so
                        ' the literal stays intact, for example a'b becomes 'a''b'.
                        strSql(tmp_max_row_no) = String.Format(strSql(tmp_max_row_no), pri_intGmnPrtNo, _
                                                      spdList.fncGetText(row, col, True), Replace(pro_srtPrmkey.user_nm, "'", "''"), strUpdTime)
                    End If
                Next row
            Next pic

            ' All statements are passed in one call, in array order: the delete first, then the
            ' inserts.
            pro_clsDb.fncDbExec(strSql)

            '挿入した値をキーセットする
            pro_srtPrmkey.subSetKey()

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 新規モード時の読込処理（内容は画面ごとに異なる）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subInitRead()
        Try
            '一覧未編集
            spdList.subSetExecFlg(True)

            '一覧クリア
            subListClear()

            '読込用SQL作成
            Dim strSql As String = ""
            ' Takes the master items flagged 表示フラグ=1 as the default selection, regardless of what
            ' is saved for the screen.
            strSql = "SELECT アレルギー項目コード " + System.Environment.NewLine
            strSql += "FROM M_アレルギー項目 " + System.Environment.NewLine
            strSql += "WHERE 表示フラグ=1 " + System.Environment.NewLine
            strSql += "ORDER BY アレルギー項目コード"


            Dim tmp_str_table_name_suf As String = pro_clsDb.fncGetTableNmSufStr
            If tmp_str_table_name_suf <> "" Then
                strSql = strSql.Replace("M_アレルギー項目", "M_アレルギー項目" & tmp_str_table_name_suf)
            End If
            'データテーブルに読込
            Using dt As DataTable = pro_clsDb.fncGetQueryData(strSql, pro_clsDb.fncGetConStr)

                With dt
                    If .Rows.Count > 0 Then
                        Dim intCntBlk As Integer = 0
                        Dim intRow As Integer = 0

                        Dim row As Integer = 0

                        Dim strKey(-1) As String
                        For row = 0 To .Rows.Count - 1 Step 1
                            ' Same lookup as in subOvrRead: items not placed in the grid are
                            ' skipped, and the checkbox sits at block start + 1.
                            If Not IsNothing(key_to_pos(dt.Rows(row).Item("アレルギー項目コード"))) Then
                                Dim strkey_to_pos As String = key_to_pos(dt.Rows(row).Item("アレルギー項目コード")).ToString
                                strKey = strkey_to_pos.Split(CChar(vbTab))
                                intRow = Integer.Parse(strKey(0))
                                intCntBlk = CInt(CDbl(strKey(1)) + CInt(e_col.chk))
                                spdList.subSetValue(intRow, intCntBlk, True)
                                pri_alr_chk(CInt(dt.Rows(row).Item("アレルギー項目コード"))) = True
                            End If
                        Next row

                    End If
                End With
            End Using
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Unlike subOvrRead, this method does not move the active cell.
            spdList.subSetExecFlg(False)
        End Try
    End Sub
    ''' <summary>
    ''' Unchecks all 100 checkbox cells (column pic * 3 + 1 in each of the 4 blocks), then clears
    ''' pri_alr_chk from 0 to 100. pri_alr_name and key_to_pos are kept, because the grid layout
    ''' does not change.
    ''' </summary>
    Private Sub subListClear()
        Try
            Dim row As Integer = 0
            Dim col As Integer = 0
            For pic As Integer = 0 To CInt(e_col.max_col_cnt) - 1 Step 1
                For row = 0 To CInt(e_col.max_row_cnt) - 1 Step 1
                    row = CInt(row)
                    col = pic * CInt(e_col.col_set_cnt) + CInt(e_col.chk)
                    spdList.subSetValue(row, col, False)
                Next row
            Next pic
            For i As Integer = 0 To 100 Step 1
                pri_alr_chk(i) = False
            Next

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 名称コンボ項目生成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetMeishouCmb()
        Try
            ' The incoming gmn_prt_no decides the combo's contents. A value of 500 or more gives
            ' just that number; exactly 100 gives every number from 100 to 499; anything else is
            ' rejected. For example, 520 lists only 520, while 250 is rejected.
            Dim tmp_perfect_values_to_qry As Integer = CInt(pro_srtPrmkey.gmn_prt_no)
            Dim tmp_qry_where As String
            If tmp_perfect_values_to_qry >= 500 Then
                tmp_qry_where = "画面帳票番号={0}"
                tmp_qry_where = String.Format(tmp_qry_where, CInt(pro_srtPrmkey.gmn_prt_no))
            ElseIf tmp_perfect_values_to_qry = 100 Then
                tmp_qry_where = "画面帳票番号>={0} AND 画面帳票番号<{1}"
                tmp_qry_where = String.Format(tmp_qry_where, 100, 500)
            Else
                Dim msgtxt As String = "画面帳票番号が不正です。" + System.Environment.NewLine + "処理を終了します。"
                MessageBox.Show(msgtxt, pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' The message is shown to the user before the exception aborts initialisation.
                Throw New UserException(msgtxt)
            End If

            ' Reads the screen/report master with the condition chosen above.
            Dim dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gamen_print, "", tmp_qry_where)
            Try
                ' If no master row matches, initialisation also aborts with a message, so
                ' pri_dt_cmb is never empty when index 0 is selected below.
                If dt.Rows.Count < 1 Then
                    Dim msgtxt As String = "画面帳票番号が画面帳票マスタに登録されていません。" + System.Environment.NewLine + "処理を終了します。"
                    MessageBox.Show(msgtxt, pro_strGmnNm, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Throw New UserException(msgtxt)
                End If
                ' Columns are added without any check, so this method can run only once per form;
                ' adding an existing column name a second time throws.
                pri_dt_cmb.Columns.Add("NO", GetType(Integer))
                pri_dt_cmb.Columns.Add("名称", GetType(String))

                Dim tmp_add_dr As DataRow

                For i As Integer = 0 To dt.Rows.Count - 1
                    tmp_add_dr = pri_dt_cmb.NewRow
                    tmp_add_dr.Item("NO") = CInt(dt.Rows(i).Item("画面帳票番号"))
                    tmp_add_dr.Item("名称") = dt.Rows(i).Item("画面帳票名")
                    pri_dt_cmb.Rows.Add(tmp_add_dr)
                Next
                uscMeishouCmb.subSetDataSource("NO", "名称", pri_dt_cmb)
                ' subOvrInitBefore reads index 0 right after this call to set pri_intGmnPrtNo.
                uscMeishouCmb.Prp_SelectedIndex = 0
                ' A single fixed number leaves the combo disabled; in the 100 case the combo stays
                ' enabled and may hold several entries.
                If tmp_perfect_values_to_qry >= 500 Then
                    uscMeishouCmb.Enabled = False
                End If
            Finally
                ' The master table is released even when an error is raised above.
                If dt IsNot Nothing Then dt.Dispose()
            End Try
        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds spdListSelect from pri_alr_chk: one row per checked code from 1 to 100, in
    ''' ascending code order, each with a 1-based No and the cached name.
    ''' </summary>
    Private Sub subSelListDisp()
        ' Row count before the rebuild; Finally uses it to decide whether to move the cursor.
        Dim tmp_row_cnt_sv As Integer = spdListSelect.Prp_RowCnt
        Dim tmp_sel_cnt As Integer

        Try
            With spdListSelect

                Dim tmp_sel_row As Integer = 0
                Dim tmp_blk_row As Integer = 0
                Dim tmp_all_row As Integer = 0


                .subSetExecFlg(True)

                ' A first pass counts the checked codes so the list can be sized before it is
                ' filled; index 0 is not counted.
                For i As Integer = 1 To 100 Step 1
                    If pri_alr_chk(i) Then
                        tmp_sel_cnt += 1
                    End If
                Next

                .subSetListDataInit(tmp_sel_cnt)


                tmp_all_row = 0
                For j As Integer = 1 To 100 Step 1
                    If pri_alr_chk(j) Then
                        ' For example, with codes 3 and 7 checked, row 0 gets No 1 and the name of
                        ' code 3, and row 1 gets No 2 and the name of code 7.
                        .subSetText(tmp_all_row, 1, CStr(tmp_all_row + 1))

                        .subSetText(tmp_all_row, 2, pri_alr_name(j))
                        tmp_all_row += 1
                    End If
                Next

            End With

            '処理終了
            Return

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            spdListSelect.subSetExecFlg(False)
            ' True only when the list was empty before and now has rows; only then is the cursor
            ' put on the first name. Refreshing a list that already had rows does not move it
            ' here.
            If Not (tmp_row_cnt_sv <> 0 OrElse spdListSelect.Prp_RowCnt <= 0) Then
                spdListSelect.subSetActiveCell(0, CInt(e_col_sel.name), clsEnum.e_focus_set.fcs_none)
            End If
        End Try


    End Sub

#End Region

    
End Class
