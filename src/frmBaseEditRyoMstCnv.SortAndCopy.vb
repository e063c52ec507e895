' Provides the dish-rename workflow, row sorting, per-row UPDATE statement building, clearing of
' food-change cells, clipboard key forwarding and food-master lookups for the conversion grid
' spdList. In rename mode, fncSortMain sorts the grid and groups the selected rows by dish name
' and kana. It fills pri_srtRyoRename (one entry per group, from index 1) and pri_ryo_reno (group
' number per grid row, 0 for none). subRyoriRenameShowNext then walks those groups and writes the
' names back once the last group is passed. subMakeSqlCnvRyoMst, fncGetShnKeyHashTbl and
' subGetShnInfoSqlMatome append statements to a caller-owned SQL array whose index they raise
' before each write. The food keys they handle are comma-joined "group,code,branch" strings taken
' from cell tags.
Option Explicit On

Partial Public Class frmBaseEditRyoMstCnv
    Inherits ComCalLib.frmBaseEditOrgTl

    '********************************************************************************
    '  機能　料理リネーム用構造体定義
    '********************************************************************************

    '********************************************************************************
    '  機能　リネーム用料理名表示位置
    '********************************************************************************

    '********************************************************************************
    '  機能　現在処理済件数
    '********************************************************************************

    '********************************************************************************
    '  機能　料理名でソートする
    '  引数　なし
    '  戻値  なし
    '********************************************************************************
    Private Function fncSortMain() As Boolean

        ' Rename mode rebuilds the group tables, opens the rename panel and shows group 1.
        ' Otherwise it only sorts by the selection column. Grid event handling is suspended for
        ' the whole run and released in Finally.
        Const subname As String = "Private Function fncSortMain() As Boolean"

        ' The result stays True when only the plain sort ran and becomes False once rename mode
        ' has started.
        fncSortMain = True

        Try
            'Spread上のイベント要因によらない処理を抑止します
            spdList.subSetExecFlg(True)

            If uscChkRyoNmEdit.Prp_Checked = True Then

                'ソート開始
                Erase pri_srtRyoRename
                Erase pri_ryo_reno

                ' A fresh ReDim leaves RowCnt+1 zeroed slots, so rows that are never selected keep
                ' group number 0, which subRyoriRenameShowNext treats as "leave unchanged".
                ReDim pri_ryo_reno(spdList.Prp_RowCnt)
                pri_ryo_now_cnt = 0
                pri_ryo_ttl_cnt = 0

                ' The sort puts equal name/kana pairs next to each other, which the grouping loop
                ' below needs because it compares each row only with the latest group.
                Call spdList.subSortRow(New Integer() {frmBaseEditRyoMstCnv.e_col_no.selsect _
                                                       , frmBaseEditRyoMstCnv.e_col_no.ryonm _
                                                       , frmBaseEditRyoMstCnv.e_col_no.ryokana}, _
                                        New Boolean() {False, True, True})

                Dim strRyoriNm As String
                Dim strRyoriKana As String
                strRyoriNm = ""
                strRyoriKana = ""
                ' Example: selected rows A/a, A/a, B/b followed by an unselected row give
                ' pri_ryo_reno = {1, 1, 2, 0}, pri_ryo_ttl_cnt = 2, and entries 1 = A/a and 2 =
                ' B/b.
                For ii As Integer = 0 To spdList.Prp_RowCnt - 1
                    If spdList.fncGetCheck(ii, frmBaseEditRyoMstCnv.e_col_no.selsect) = clsEnum.e_RtnCode.SELECT_TRUE Then
                        ' The name is compared as cell text, but the kana is compared as the
                        ' ryokana cell's tag converted to a string.
                        If (strRyoriNm = spdList.fncGetText(ii, frmBaseEditRyoMstCnv.e_col_no.ryonm, True)) AndAlso _
                           (strRyoriKana = Convert.ToString(spdList.fncGetTag(ii, frmBaseEditRyoMstCnv.e_col_no.ryokana))) Then
                            '料理名とかなが共に変わっていなければ同じ料理
                        Else
                            ' Group numbers start at 1 and slot 0 of pri_srtRyoRename is never
                            ' filled; each new group grows the array by exactly one slot.
                            pri_ryo_ttl_cnt = pri_ryo_ttl_cnt + 1
                            ReDim Preserve pri_srtRyoRename(pri_ryo_ttl_cnt)
                            strRyoriNm = spdList.fncGetText(ii, frmBaseEditRyoMstCnv.e_col_no.ryonm, True)
                            strRyoriKana = Convert.ToString(spdList.fncGetTag(ii, frmBaseEditRyoMstCnv.e_col_no.ryokana))
                            pri_srtRyoRename(pri_ryo_ttl_cnt).strRyoNm = strRyoriNm
                            pri_srtRyoRename(pri_ryo_ttl_cnt).strRyoKana = strRyoriKana
                        End If
                        ' Every selected row records the group it belongs to, including rows that
                        ' did not start a new group.
                        pri_ryo_reno(ii) = pri_ryo_ttl_cnt
                    End If
                Next ii

                spdList.subSetExecFlg(False)

                ' The whole screen is switched with subOvrSetGmnPtn(all_lock), and the read button
                ' is disabled while the rename panel is open. The panel's vertical position is
                ' taken from pri_conShnReadMatome.
                Call subOvrSetGmnPtn(clsEnum.e_gmn_ptn.all_lock)
                '名称変更用パネル位置指定
                pnlRename.Location = New System.Drawing.Point(300, pri_conShnReadMatome)
                pnlRename.Visible = True
                btnRead.Enabled = False

                ' When no row is selected, pri_ryo_ttl_cnt is 0, so this call goes straight to the
                ' apply branch: it hides the panel, writes nothing and runs subOvrUpdate.
                Call subRyoriRenameShowNext(1)

                fncSortMain = False

            Else
                ' With rename mode off, subSortCheck sorts with the selection column as the first
                ' key.
                Call subSortCheck(frmBaseEditRyoMstCnv.e_col_no.selsect)
            End If

        Catch ex As clsShard.ThrowException

            ' Known exceptions get this class and method appended to their route and are rethrown
            ' unchanged.
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                            , System.Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException carrying this class and method,
            ' with the original kept as the inner exception.
            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            'Spread上のイベント要因によらない処理の抑止を解除します
            spdList.subSetExecFlg(False)
        End Try

        Return fncSortMain

    End Function
    '********************************************************************************
    '  機能　料理、料理かな、焼菓子フラグをキーにしてソート
    '        主に DELETEFLG='' の行を上に持ってくる
    '         単独で名称変更のチェックを入れたときにつかう
    '  引数　ソートキー
    '  戻値  なし
    '********************************************************************************
    '社内改善対応 2010.08.12 start900
    '                        2010.08.30 start904
    '新規追加
    Private Sub subSortCheck(ByVal prm_sort_key_col As Integer)

        ' Sorts on six keys in order: selection, the caller's column, then kanago, kanaed, kanaed2
        ' and kanaed3.
        Const subname As String = "Private Sub subSortCheck(prm_sort_key_col As Integer)"

        Try
            Dim itmSortKey() As Integer = New Integer() {frmBaseEditRyoMstCnv.e_col_no.selsect, _
                                                         prm_sort_key_col, _
                                                         frmBaseEditRyoMstCnv.e_col_no.kanago, _
                                                         frmBaseEditRyoMstCnv.e_col_no.kanaed, _
                                                         frmBaseEditRyoMstCnv.e_col_no.kanaed2, _
                                                         frmBaseEditRyoMstCnv.e_col_no.kanaed3}
            ' Each flag pairs with the key at the same position: False for the selection column
            ' and True for the other five.
            Dim blnDesc() As Boolean = New Boolean() {False, True, True, True, True, True}
            'ソート開始
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The wait cursor stays up only for the sort and is reset in Finally even if the sort
            ' throws.
            Call spdList.subSortRow(itmSortKey, blnDesc)

        Catch ex As clsShard.ThrowException

            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                            , System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try


    End Sub

    '********************************************************************************
    '  機能　次のデータを表示
    '        ヘッダの料理名を変更する
    '  引数　内部処理カウンタ
    '  戻値  なし
    '********************************************************************************

    Private Sub subRyoriRenameShowNext(ByVal intNowCnt As Integer)

        ' Past the last group, every selected row gets its group's name and kana written to the display
        ' columns from pri_srtRyoRename, and then subOvrUpdate runs.
        If intNowCnt > pri_ryo_ttl_cnt Then

            ' Unselected rows (group 0) are skipped. Every other row receives the name and kana of
            ' its group's entry, so all rows in one group end up identical.
            pnlRename.Visible = False
            For rr As Integer = 0 To spdList.Prp_RowCnt - 1
                If pri_ryo_reno(rr) > 0 Then
                    spdList.subSetText(rr, frmBaseEditRyoMstCnv.e_col_no.ryonm_dsp, pri_srtRyoRename(pri_ryo_reno(rr)).strRyoNm)
                    spdList.subSetText(rr, frmBaseEditRyoMstCnv.e_col_no.ryokana_dsp, pri_srtRyoRename(pri_ryo_reno(rr)).strRyoKana)
                End If
            Next rr

            Call subOvrUpdate()
        Else
            ' Shows progress as current/total; for example, the second of five groups reads
            ' "2/5件".
            lblRyoriCnt.Text = String.Format("{0}/{1}件", intNowCnt, pri_ryo_ttl_cnt)
            lblRyoriNmBef.Text = pri_srtRyoRename(intNowCnt).strRyoNm
            lblRyoKanaBef.Text = pri_srtRyoRename(intNowCnt).strRyoKana
            ' The before-labels and the edit boxes start with the same stored values, so an
            ' unedited group keeps its current name and kana.
            uscRyoKana.Prp_Text = pri_srtRyoRename(intNowCnt).strRyoKana
            With uscRyoName
                '結果表示
                .Prp_Text = pri_srtRyoRename(intNowCnt).strRyoNm
                .Focus()
            End With
        End If

    End Sub

    '********************************************************************************
    '  機能　調理形態コンバート用料理マスタ生成処理
    '        または料理名称のみを更新するUPDATE文を作る
    '  引数　SQL文格納用領域, SQL文INDEX数, Spreadの明細行番号, 料理呼び名, 料理名かな
    '  戻値  なし
    '********************************************************************************

    '社内改善対応 2010.08.13 start900
    Private Sub subMakeSqlCnvRyoMst(ByRef prm_sql() As String, ByRef prm_sql_idx As Integer _
                                    , ByVal prm_intRow As Integer _
                                    , ByVal prm_strRyoriNm As String _
                                    , ByVal prm_strRyoriKana As String _
                                    , ByVal prm_upd_time As String)

        ' Appends one or two statements to prm_sql. When rename mode is on and a non-blank name is
        ' given, a dish-level UPDATE is added first. A detail-level UPDATE is always added. The
        ' keys for both come from the row's bunruicode text.
        Const subname As String = "Private Sub subMakeSQL(ByRef prm_sql() As String, ByRef prm_sql_idx As Integer)"

        Try

            Dim strUserUpd As String
            Dim strSql As String
            Dim strSqlKey As String

            'ユーザーによる更新情報作成
            strUserUpd = String.Format(",更新ユーザー名='{0}',更新日付='{1}' ", pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), prm_upd_time)

            ' {0} and {1} receive the escaped name and kana; the WHERE clause is concatenated
            ' later from strSqlKojin.
            strSql = "UPDATE M_料理 SET 料理名 = '{0}', 料理名かな='{1}'" & vbNewLine
            strSql &= strUserUpd

            Dim strSqlUpd1 As String
            Dim strSqlUpd2 As String

            strSqlUpd1 = "UPDATE M_料理明細" & vbNewLine
            strSqlUpd1 &= " SET 一人分量単位={0}, 一人分量1={1} ,一人分量g1={2} , 単価=0 "
            ' The usage unit follows the per-person unit unless that unit is 0. For example, a
            ' unit code of 0 stores 1, and a unit code of 3 stores 3.
            strSqlUpd1 &= ", 使用量単位=CASE WHEN {0}=0 THEN 1 ELSE {0} END " & vbCrLf

            ' strSqlUpd2 is copied from strSqlUpd1 before the user/date fragment is appended to
            ' either, so each template ends up with that fragment exactly once.
            strSqlUpd2 = strSqlUpd1 & vbNewLine
            strSqlUpd2 &= ", 食品群 ={3} , 食品コード={4} , 食品枝番='{5}' " & vbCrLf
            strSqlUpd2 &= ", 熱損耗フラグ= -1 , 切り方コード= 0 " & vbCrLf

            strSqlUpd1 &= strUserUpd
            strSqlUpd2 &= strUserUpd

            ' Five of the key fields are shared by both tables; the detail table adds 明細番号 and
            ' 個付番号 as {5} and {6}.
            strSqlKey = "WHERE 調理形態大分類={0} AND 調理形態小分類={1} AND 食種区分={2} AND 代替番号={3} AND 料理番号={4} "

            'SQL更新項目用sql文作成
            Dim strSqlRyo As String = ""  'M_料理テーブルSQL文
            Dim strSqlRyoMeisai As String = ""  'M_料理明細テーブルSQL文
            Dim strSqlRyoMeisaiKojin As String = "" 'M_料理明細テーブル条件文
            Dim strSqlKojin As String = ""  'M_料理テーブル条件文

            Dim intGun As Integer
            Dim itmKeyInfo() As String = Nothing
            Dim itmRyoInfo() As String = Nothing
            Dim strCol11 As String = ""
            Dim strShnInfo() As String = Nothing
            Dim itmShnInfo() As String

            ' The bunruicode text must split on commas into at least seven fields. The first five
            ' form the dish key and all seven form the detail key; values are inserted unquoted.
            strCol11 = spdList.fncGetText(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.bunruicode, True)
            itmRyoInfo = strCol11.Split(",")
            itmKeyInfo = strCol11.Split(",")

            strSqlRyoMeisaiKojin = String.Format(strSqlKey & "AND 明細番号={5} AND 個付番号={6} " _
                                                 , itmKeyInfo(0), itmKeyInfo(1), itmKeyInfo(2), itmKeyInfo(3), itmKeyInfo(4), itmKeyInfo(5), itmKeyInfo(6))

            strSqlKojin = String.Format(strSqlKey, itmRyoInfo(0), itmRyoInfo(1), itmRyoInfo(2), itmRyoInfo(3), itmRyoInfo(4))
            '2010.04.16 商品改善要望№73 start 
            If uscChkRyoNmEdit.Prp_Checked = True AndAlso prm_strRyoriNm.Trim.Length > 0 Then
                '2010.04.16 商品改善要望№73 end 
                strSqlRyo = String.Format(strSql, pro_clsDb.fncStzSql(prm_strRyoriNm), pro_clsDb.fncStzSql(prm_strRyoriKana))

                ' The index is raised before the write, so a caller starting at -1 gets its first
                ' statement in slot 0.
                prm_sql_idx = prm_sql_idx + 1
                ReDim Preserve prm_sql(prm_sql_idx)
                prm_sql(prm_sql_idx) = strSqlRyo & strSqlKojin

            End If

            ' The chgnm tag holds "group,code,branch" for the replacement food; the branch is
            ' escaped and quoted when it is inserted.
            If Not IsNothing(spdList.fncGetTag(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.chgnm)) Then
                strShnInfo = spdList.fncGetTag(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.chgnm).Split(",")
            End If

            itmShnInfo = spdList.fncGetText(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.shndsp, True).Split(Chr(9))
            intGun = CInt(spdList.fncGetTag(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.tani_code))
            intGun = If(intGun = 0, 1, intGun)

            ' Empty chgnm text means no food was swapped, so only the quantity fields are updated.
            ' Otherwise strSqlUpd2 also rewrites the food key, sets 熱損耗フラグ to -1 and 切り方コード to 0.
            If spdList.fncGetText(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.chgnm, True).Length = 0 Then
                strSqlRyoMeisai = String.Format(strSqlUpd1 _
                                              , spdList.fncGetTag(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.tani_code) _
                                              , spdList.fncGetValue(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.suu, True) _
                                              , spdList.fncGetValue(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.gun_jud, True))
            Else
                ' This path indexes strShnInfo(0..2), so a row with chgnm text must also carry the
                ' comma-joined tag.
                strSqlRyoMeisai = String.Format(strSqlUpd2, spdList.fncGetTag(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.tani_code) _
                                                             , spdList.fncGetValue(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.suu, True) _
                                                             , spdList.fncGetValue(prm_intRow, frmBaseEditRyoMstCnv.e_col_no.gun_jud, True) _
                                                             , strShnInfo(0), strShnInfo(1), pro_clsDb.fncStzSql(strShnInfo(2)))
            End If
            ' Example: entering with prm_sql_idx = 3 in rename mode with a name fills slots 4
            ' (dish) and 5 (detail) and returns 5.
            prm_sql_idx = prm_sql_idx + 1
            ReDim Preserve prm_sql(prm_sql_idx)
            prm_sql(prm_sql_idx) = strSqlRyoMeisai & strSqlRyoMeisaiKojin

        Catch ex As clsShard.ThrowException

            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                , System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex _
                         , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                         , System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Clears the food-change column only where the current selection covers it, whether the
    ''' selection is one block or several. Other selected columns are ignored.
    ''' </summary>
    Private Sub subListClear()

        Const subname As String = "Private Sub subListClear()"

        Try
            '単位コンボ解放
            If spdTani.Visible = True Then
                spdTani.Visible = False
            End If

            '選択範囲を取得します
            Dim sel() As clsShard.srtListSelection = spdList.fncGetSelection(False)

            For ss As Integer = 0 To sel.Length - 1
                ' Walks every column of each selected block so that a block that merely includes
                ' chgnm among other columns is still handled.
                For cc As Integer = sel(ss).col_no To sel(ss).col_no + sel(ss).col_cnt - 1
                    '2010.12.24 コピー・カット・ペーストの追加による条件変更
                    If cc = e_col_no.chgnm Then

                        'クリア処理
                        spdList.subSetClear(sel(ss).row_no, e_col_no.chgnm _
                                            , (sel(ss).row_no + sel(ss).row_cnt - 1), e_col_no.chgnm, False)
                        ' Rows whose gun value is not 0 keep their food and unit data; only their
                        ' chgnm cells were blanked above.
                        For rr As Integer = sel(ss).row_no To sel(ss).row_no + sel(ss).row_cnt - 1
                            '群が0のときのみクリアする
                            If spdList.fncGetValue(rr, e_col_no.gun, True) = 0 Then


                                ' Each cell's tag is copied back into its text, restoring the food
                                ' shown before any change.
                                spdList.subSetText(rr, e_col_no.shokurui, spdList.fncGetTag(rr, e_col_no.shokurui))
                                spdList.subSetText(rr, e_col_no.shncd, spdList.fncGetTag(rr, e_col_no.shncd))
                                spdList.subSetText(rr, e_col_no.shndsp, spdList.fncGetTag(rr, e_col_no.shndsp))
                                '新規追加分 #10_2011.12.16_ADD_START
                                If spdList.fncGetText(rr, e_col_no.tani_code, True).Trim = "" _
                                    AndAlso spdList.fncGetText(rr, e_col_no.suu, True).Trim = "" Then

                                Else
                                    ' The edit flag is set only when a unit code or quantity was
                                    ' present to lose; rows already blank leave it unchanged.
                                    pro_blnEditFlg = True
                                End If
                                '新規追加分 #10_2011.12.16_ADD_END

                                Call subHitoriTaniSelect(rr, e_col_no.tani_code, 0, "", False, False)
                                ' Removing the chgnm tag also drops this row from
                                ' fncGetShnKeyHashTbl's second pass and sends subMakeSqlCnvRyoMst
                                ' down the quantity-only path.
                                spdList.subSetText(rr, e_col_no.suu, "")
                                '添字待避項目クリア
                                spdList.subSetTag(rr, e_col_no.chgnm, Nothing)

                            End If
                        Next rr

                    End If
                Next cc
            Next ss

        Catch ex As clsShard.ThrowException

            ' Unlike the other handlers in this file, this rethrow adds no route entry.
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the food-change picker through subSetCngName, but only when the active cell is in
    ''' chgnm and the row's gun value is 0.
    ''' </summary>
    Private Sub subReadRyoShn()
        '社内改善対応 2010.08.13 start900
        '                        2010.08.30 start904
        Const subname As String = "Private Sub subGmnReadRyo()"

        Try
            Dim row_idx As Integer = 0
            Dim col_idx As Integer = 0

            '単位コンボ解放
            If spdTani.Visible = True Then
                spdTani.Visible = False
            End If

            row_idx = spdList.fncGetActiveRowIndex()
            col_idx = spdList.fncGetActiveColIndex()

            '食品名変更列でなければ処理しない
            If col_idx <> e_col_no.chgnm Then
                ' Leaving through Exit Try still runs Finally, so the exec flag is reset and focus
                ' returns to the grid.
                Exit Try
            End If

            '群が 0　でなければ食品は選択されない
            If spdList.fncGetValue(row_idx, e_col_no.gun, True) = 0 Then

                Call subSetCngName(row_idx, col_idx)

            End If

        Catch ex As clsShard.ThrowException

            ' Errors are shown to the user here instead of being rethrown, so nothing escapes this
            ' method.
            Call ex.subErrMsgDisp(ex.strClassName _
                                    , ex.strMethodName _
                                    , pro_strGmnNm, ex.Message _
                                    , MessageBoxIcon.Error _
                                    , ex.strBiko)

        Catch ex As Exception
            Dim excpp As New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)
            excpp.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                              , System.Reflection.MethodBase.GetCurrentMethod.Name _
                              , pro_strGmnNm _
                              , ex.Message _
                              , MessageBoxIcon.Error _
                              , "なし")

        Finally
            spdList.subSetExecFlg(False)
            spdList.Focus()
        End Try

    End Sub

    '新規追加分 #15_2011.12.27_ADD_START
    '********************************************************************************
    '  機能　コピー
    '  引数　なし
    '  戻値  なし
    '********************************************************************************
    Private Sub subCopyClick()

        ' Focuses the grid and then sends Ctrl+C, so the grid's own copy handling does the work.
        ' SendWait blocks until the keystroke has been processed.
        Const subname As String = "private sub subCopyClick()"

        Try
            spdList.Focus()
            SendKeys.SendWait("^{c}")
        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally


        End Try

    End Sub

    '********************************************************************************
    '  機能　貼り付け
    '  引数　なし
    '  戻値  なし
    '********************************************************************************
    Private Sub subPasteClick()

        Const subname As String = "Private sub subPasteClick()"

        Try
            spdList.Focus()
            ' The paste goes through the grid's keyboard handling just like a typed Ctrl+V;
            ' Finally then re-enables grid event handling.
            SendKeys.SendWait("^{v}")
        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            spdList.subSetExecFlg(False)
        End Try

    End Sub

    '********************************************************************************
    '  機能　クリア
    '  引数　なし
    '  戻値  なし
    '********************************************************************************
    Private Sub subClearClick()

        Const subname As String = "Private sub subClearClick()"

        Try

            spdList.Focus()
            ' Sending Delete reaches the grid's own key handling rather than clearing any cells
            ' directly.
            SendKeys.SendWait("{DEL}")

        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            spdList.subSetExecFlg(False)
        End Try

    End Sub
    '新規追加分 #15_2011.12.27_ADD_END

    '********************************************************************************
    '  機能　食品マスタ情報の読込
    '  引数　  prm_intGun        :対象の群コード
    '          prm_intcode       :対象の食品コード
    '          prm_strEda        :対象の食品枝番
    '  戻値  食品マスタ情報
    '********************************************************************************
    Private Function fncGetShnMstInfo(ByVal prm_intGun As Integer, ByVal prm_intCode As Integer _
                                     , ByVal prm_strEda As String) As String()

        ' Looks up one food by group, code and branch and returns a five-element array in the
        ' layout written by subSetShnInfoAry.
        Const subname As String = "Private Function fncGetShnMstInfo() As String()"

        Dim strShnInfo(4) As String
        Dim strSql As String
        Try

            strSql = String.Format("食品群={0} AND 食品コード={1} AND 食品枝番='{2}'", prm_intGun, prm_intCode, pro_clsDb.fncStzSql(prm_strEda))

            Using dtRows As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shokuhin _
                                                               , "", strSql _
                                                               , "", "", "", clsEnum.e_db_kind.sql_new)

                ' With a Nothing table, all five elements stay Nothing. An empty table makes
                ' Rows(0) throw, which surfaces as a ThrowException.
                If Not IsNothing(dtRows) Then
                    Call subSetShnInfoAry(dtRows.Rows(0), strShnInfo)
                End If
            End Using

        Catch ex As clsShard.ThrowException

            Throw


        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        ' The array was replaced by subSetShnInfoAry through its ByRef parameter, so the returned
        ' reference is the filled one.
        Return strShnInfo

    End Function
    '********************************************************************************
    '  機能　食品マスタ情報を配列に設定
    '  引数　
    '  戻値  なし
    '********************************************************************************
    Private Sub subSetShnInfoAry(ByVal prm_dtRows As DataRow, ByRef prm_strAry() As String)

        ' Elements 1 to 3 each pack four per-unit columns into one tab-separated string.
        Const subname As String = "Private Function subSetShnInfoAry() As String()"
        Dim strFormat As String

        Try

            strFormat = "{0}" & vbTab & "{1}" & vbTab & "{2}" & vbTab & "{3}"
            ' ReDim without Preserve creates a new five-slot array. Because the parameter is
            ' ByRef, the caller's variable now points to that new array.
            ReDim prm_strAry(4)
            Dim dtRows As DataRow = prm_dtRows
            prm_strAry(0) = dtRows("呼び名")
            ' Example: units g, 個, empty and empty become "g<TAB>個<TAB><TAB>", so splitting on tab
            ' always yields four fields.
            prm_strAry(1) = String.Format(strFormat, dtRows("単位1"), dtRows("単位2"), dtRows("単位3"), dtRows("単位4"))
            prm_strAry(2) = String.Format(strFormat, dtRows("換算1"), dtRows("換算2"), dtRows("換算3"), dtRows("換算4"))
            prm_strAry(3) = String.Format(strFormat, dtRows("単価1"), dtRows("単価2"), dtRows("単価3"), dtRows("単価4"))
            prm_strAry(4) = dtRows("発注業者コード")

            '開放
            dtRows = Nothing

        Catch ex As clsShard.ThrowException

            Throw


        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Gathers the distinct food keys in use: every row's shnnm tag, plus the chgnm tag of each row
    ''' that has one. Values are left Nothing because only the keys matter to
    ''' subGetShnInfoSqlMatome.
    ''' </summary>
    Private Function fncGetShnKeyHashTbl() As Collections.Hashtable

        Const subname As String = "Private Sub fncGetShnKeyHashTbl(prm_htShnKey As Collections.Hashtable)"
        Dim intGun As Integer
        Dim strKey As String

        Dim htShnKey As New Collections.Hashtable
        Try
            intGun = 0
            strKey = ""

            htShnKey.Clear()

            With spdList
                For ii As Integer = 0 To 1
                    ' The loop variable holds a column number: the first pass reads shnnm and the
                    ' second pass reads chgnm.
                    intGun = IIf(ii = 0, frmBaseEditRyoMstCnv.e_col_no.shnnm, frmBaseEditRyoMstCnv.e_col_no.chgnm)
                    For rr As Integer = 0 To .Prp_RowCnt - 1
                        ' Only the chgnm pass checks for a missing tag; a shnnm tag is read on
                        ' every row.
                        If intGun = e_col_no.shnnm OrElse _
                           (intGun = e_col_no.chgnm AndAlso Not IsNothing(.fncGetTag(rr, e_col_no.chgnm))) Then
                            strKey = .fncGetTag(rr, intGun).ToString
                            If htShnKey.ContainsKey(strKey) = False Then
                                ' The ContainsKey check prevents the duplicate-key error that
                                ' Hashtable.Add would raise, so a food shared by many rows appears
                                ' once.
                                htShnKey.Add(strKey, Nothing)
                            End If
                        End If
                    Next rr
                Next ii
            End With


        Catch ex As clsShard.ThrowException

            Throw


        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return htShnKey

    End Function


    Private Sub subGetShnInfoSqlMatome(ByVal prm_htShnKey As Collections.Hashtable, ByRef prm_strSql() As String, ByRef prm_intSqlIdx As Integer)

        Dim enumKey As Collections.IEnumerator 'HaschTable用

        ' Turns the key set into SELECT statements on M_食品, placing up to pri_conShnReadMatome
        ' OR-joined conditions in each statement. Statements are appended after prm_intSqlIdx, and
        ' an empty table adds none.
        Const subname As String = "Private Function subGetShnInfoSqlMatome(prm_htShnName As Collections.Hashtable) As String()"
        Dim strKey As String
        Dim strSqlFormat As String
        Dim intSqlFormatCol As Integer
        Dim strKeyAry() As String = Nothing

        Try

            strSqlFormat = "(食品群={0} AND 食品コード={1} AND 食品枝番='{2}')"
            intSqlFormatCol = 0
            Try
                enumKey = prm_htShnKey.Keys.GetEnumerator()

                Do Until (Not enumKey.MoveNext)
                    strKey = enumKey.Current

                    strKeyAry = strKey.Split(",")

                    ' A counter of 0 means a new statement is needed; otherwise the condition is
                    ' OR-joined onto the current one.
                    If intSqlFormatCol = 0 Then
                        prm_intSqlIdx = prm_intSqlIdx + 1
                        ReDim Preserve prm_strSql(prm_intSqlIdx)
                        prm_strSql(prm_intSqlIdx) = "SELECT * FROM M_食品 WHERE "
                    Else
                        prm_strSql(prm_intSqlIdx) &= " OR " & vbCrLf
                    End If

                    prm_strSql(prm_intSqlIdx) &= String.Format(strSqlFormat, strKeyAry(0), strKeyAry(1), pro_clsDb.fncStzSql(strKeyAry(2)))
                    intSqlFormatCol = intSqlFormatCol + 1
                    ' Example: with a limit of 3, seven keys give three statements holding 3, 3
                    ' and 1 conditions, and prm_intSqlIdx rises by 3. Hashtable order is
                    ' unspecified, so which keys share a statement is not fixed.
                    If intSqlFormatCol >= pri_conShnReadMatome Then
                        intSqlFormatCol = 0
                    End If

                Loop
            Finally
                '列挙子のリソースを解放
                If TypeOf enumKey Is IDisposable Then
                    ' The inner Finally releases the enumerator even when building a statement
                    ' throws, before the outer handlers wrap or rethrow the error.
                    DirectCast(enumKey, IDisposable).Dispose()
                End If
            End Try

        Catch ex As clsShard.ThrowException

            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex _
                     , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                     , System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

End Class
