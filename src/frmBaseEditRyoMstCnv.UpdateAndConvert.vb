' Runs a list grid for converting product amounts: menu commands, editing of the B, unit and G
' columns, the unit pop-up list, replacing a row's product, and the conversion run that writes the
' ticked rows to the database. Converting goes from subOvrUpdateMain to fncOvrUpdErrChk, then
' fncSortMain, then subOvrUpdate for confirmation, and finally subHenkanMain, which builds SQL for
' each ticked row and executes it all in one call. Column 27 holds B, column 28 the unit (its tag
' is the unit code, 0 meaning g), and column 29 G in grams. Columns 8 to 10 of the same row hold
' the tab-separated unit names, conversion values and prices that the unit list and both
' conversion functions index. Editing these columns ticks column 19 and sets pro_blnEditFlg. Each
' method with a Try appends its own name to a clsShard.ThrowException through subAddKeiro and
' rethrows it, or wraps any other exception in one.
Imports FarPoint.Win.Spread
Imports System.Data.SqlServerCe
Partial Public Class frmBaseEditRyoMstCnv
    Inherits ComCalLib.frmBaseEditOrgTl

#Region "メンバー定数"

#End Region

#Region "イベント"

#Region "オーバーライド：その他の処理"
    ''' <summary>オーバーライド：その他の処理</summary>
    ''' <remarks>基底クラス / フォーム上のボタンの処理を記述する</remarks>
    Protected Overrides Sub subOvrMenuOther(ByVal strMenuId As String)
        ' The Finally resets the cursor after every command, including after a conversion run that
        ' fails.
        Try
            'メニューIDでの振り分け
            Select Case strMenuId

                ' Column 24 is set to the opposite of pri_blnRyoKanaShow and the flag is then
                ' flipped, so after each call the flag equals the column's new visibility.
                Case pri_menu_id.e_ryoKana_show
                    '量_日本語表示
                    spdList.subSetColVisible(
                        24,
                        24,
                        Not pri_blnRyoKanaShow
                    )
                    pri_blnRyoKanaShow = Not pri_blnRyoKanaShow

                Case pri_menu_id.e_shn_read
                    '商品検索

                    subReadRyoShn()

                Case pro_menu_id.e_copy
                    'ｺﾋﾟー

                    subCopyClick()

                Case pro_menu_id.e_paste
                    '貼付

                    subPasteClick()

                Case pro_menu_id.e_clr
                    'クリア

                    subClearClick()

                ' Conversion goes through the full update path, so the ticked-row check, the sort
                ' and the confirmation prompt all run before anything is written.
                Case pri_menu_id.e_henkan
                    '変換

                    subOvrUpdateMain(True)

            End Select
        Catch ex As clsShard.ThrowException
            ' Adds this method to the exception's route and rethrows the same object; the next
            ' handler wraps any other exception, so callers only ever receive
            ' clsShard.ThrowException.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "オーバーライド：登録処理"
    ''' <summary>オーバーライド：登録処理</summary>
    ''' <remarks>変換</remarks>
    Protected Overrides Sub subOvrUpdateMain(Optional ByVal blnMsg As Boolean = True, Optional ByRef prm_ret_err_chk As Boolean = True)

        Try

            Call subOvrUpdateBefore()

            'エラーチェック
            prm_ret_err_chk = fncOvrUpdErrChk()
            ' prm_ret_err_chk is ByRef, so the caller learns whether validation failed; when it
            ' did, neither sorting nor the update runs.
            If prm_ret_err_chk = False Then
                Exit Sub
            End If

            '登録
            If fncSortMain() Then
                ' The update runs only when fncSortMain returns True; a False result ends the call
                ' without a message from this method.
                Call subOvrUpdate()
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region

#Region "オーバーライド：エラーチェック処理"
    ''' <summary>オーバーライド：エラーチェック処理</summary>
    Protected Overrides Function fncOvrUpdErrChk() As Boolean
        ' The result stays False unless a ticked row is found, so the early Exit Function below
        ' returns False.
        fncOvrUpdErrChk = False

        'データ添付整合チェック
        Try

            '①チェックONの商品が無いか
            Dim item_check As Boolean = False
            ' Stops at the first row whose column 19 check is 1, since one ticked row is enough;
            ' with zero rows the loop does not run and the warning is shown.
            For ii As Integer = 0 To spdList.Prp_RowCnt - 1
                If spdList.fncGetCheck(ii, 19) = 1 Then
                    item_check = True
                    Exit For
                End If
            Next
            If item_check = False Then
                ' Returning False here stops subOvrUpdateMain before fncSortMain is called.
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_selected, pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "処理対象", False)
                Exit Function
            End If

            fncOvrUpdErrChk = True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region

#Region "オーバーライド：更新処理(スレッド)"
    ''' <summary>オーバーライド：更新処理(スレッド)</summary>
    ''' <remarks>変換UPDATE処理</remarks>
    Protected Overrides Sub subOvrUpdate()
        Try
            ' Scrolls the list back to its first row before asking; answering No puts the screen
            ' back in edit pattern and writes nothing.
            spdList.subSetTopRow(0)
            If clsShard.fncShowMessage(clsEnum.e_msg_no.q_conv, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False) = System.Windows.Forms.DialogResult.No Then
                subOvrSetGmnPtn(clsEnum.e_gmn_ptn.edit)
                Exit Sub
            End If
            subHenkanMain()
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region
#End Region

#Region " 一覧 編集 "

    ''' <summary>一人用単位選択による設定</summary>
    ''' <param name="prm_intRow">設定する行</param>
    ''' <param name="prm_intCol">設定する列</param>
    ''' <param name="prm_intSelValue">確定した値</param>
    ''' <param name="prm_selected_tani_name">選択した単位名称</param>
    ''' <remarks></remarks>
    Private Sub subHitoriTaniSelect(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_intSelValue As Integer, ByVal prm_selected_tani_name As String, Optional ByVal prm_focus_set As Boolean = True, Optional ByVal prm_bun_set As Boolean = True)
        Dim C_INPLACECLR As Color = clsShard.fncGetColor(clsEnum.e_color.list_lock)
        Dim decGvalue As Decimal
        Dim decBvalue As Decimal

        'Tagｾｯﾄ
        spdList.subSetTag(prm_intRow, prm_intCol, prm_intSelValue)

        ' The tag written just above is the unit code that fncGetGtoB reads from this column, so
        ' it must be set before the recomputation below. For code 0 (g) the unit cell shows a
        ' full-width space, the last argument is True for B and False for G. Any other code shows
        ' the chosen name and swaps those two flags.
        If prm_intSelValue = 0 Then

            spdList.subSetCellText(prm_intRow, prm_intCol, "　", Nothing, 0, 99, 99, Nothing, Nothing, "", True)

            'B項目を入力可能にする
            spdList.subSetCellText(prm_intRow, prm_intCol - 1, "　", Nothing, 0, 99, 99, Nothing, Nothing, "", True)

            'G項目を入力不可にする
            spdList.subSetCellText(prm_intRow, prm_intCol + 1, Nothing, Nothing, 0, 99, 99, Nothing, Nothing, "", False)

        Else

            spdList.subSetCellText(prm_intRow, prm_intCol, prm_selected_tani_name, Color.Black, 0, 99, 99, Nothing, Nothing, "", True)

            'B項目を入力不可にする
            spdList.subSetCellText(prm_intRow, prm_intCol - 1, "　", Nothing, 0, 99, 99, Nothing, Nothing, "", False)

            'G項目を入力可能にする
            spdList.subSetCellText(prm_intRow, prm_intCol + 1, Nothing, Nothing, 0, 99, 99, Nothing, Nothing, "", True)

            ' G is kept and B is derived from it through fncGetGtoB. For example, G 200.00 with a
            ' conversion value of 80.000 gives B 2.50. The code is nonzero in this branch, which
            ' fncGetGtoB needs because it reads the list at code − 1.
            If prm_bun_set Then
                '計算式 値は保持
                'b = a / c
                decGvalue = spdList.fncGetValue(prm_intRow, prm_intCol + 1, True)
                decBvalue = Me.fncGetGtoB(decGvalue, prm_intRow, prm_intCol - 1)
                spdList.subSetValue(prm_intRow, prm_intCol - 1, decBvalue)
            End If

        End If

        ' Focus goes to the G cell (col + 1) for code 0 and to the B cell (col − 1) otherwise.
        ' Callers that set focus themselves pass False.
        If prm_focus_set Then
            spdList.subSetActiveCell(prm_intRow, prm_intCol + If(prm_intSelValue = 0, 1, -1), clsEnum.e_focus_set.fcs_none)
        End If

    End Sub
#End Region

#Region "一覧件数の表示制御"
    ''' <summary>一覧件数の表示制御</summary>
    ''' <remarks></remarks>
    Private Sub subSetListKensu(ByVal intKensu As Integer)
        Try

            ' For example, 12 is shown as "12 件".
            lblKensu.Text = intKensu.ToString & " 件"

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

#Region "フォーム表示(変更名)"
    ''' <summary>フォーム表示(変更名)</summary>
    ''' <remarks></remarks>
    Private Sub subSetCngName(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
        Try
            Dim strFrmNm As String = ""
            Dim sei_shn_cd_nm As String = ""
            Dim sei_shn_tag As String = ""
            Dim blnRetBtn As Boolean = False

            'フォーム名設定
            strFrmNm = "frmListSelShn"
            '商品検索画面を表示
            Call pro_clsCom.subShowNextForm(Me, strFrmNm, pro_srtPrmkey, False, True, True, True)

            '商品検索画面の戻り値を設定（更新背景色にしないようにする）
            Call spdList.subSetExecFlg(True)

            ' The search form hands back its choice in pro_srtPrmkey, and nothing changes when
            ' selected is False. The cell shows select_inf(3) and keeps select_inf(0) to (2)
            ' joined by commas as its tag. The same three values look up the product master. The
            ' exec flag set before this step is kept on for every cell write that follows.
            If pro_srtPrmkey.selected Then
                sei_shn_cd_nm = pro_srtPrmkey.select_inf(3)
                sei_shn_tag = String.Format("{0},{1},{2}",
                                        pro_srtPrmkey.select_inf(0),
                                        pro_srtPrmkey.select_inf(1),
                                        pro_srtPrmkey.select_inf(2)
                                    )

                spdList.subSetText(prm_intRow, prm_intCol, sei_shn_cd_nm)
                spdList.subSetTag(prm_intRow, prm_intCol, sei_shn_tag)


                '商品マスタの参照
                Dim arrShnmstData As String() = fncGetShnMstInfo(pro_srtPrmkey.select_inf(0),
                                                             pro_srtPrmkey.select_inf(1),
                                                             pro_srtPrmkey.select_inf(2))

                '商品名称への代入
                spdList.subSetText(prm_intRow, 8, arrShnmstData(1))
                ' Columns 8, 9 and 10 now hold the new product's tab-separated unit names,
                ' conversion values and prices. The unit is reset to code 0 (g) and B takes the
                ' gram amount, so an old unit code never indexes the new lists.
                spdList.subSetText(prm_intRow, 9, arrShnmstData(2))
                spdList.subSetText(prm_intRow, 10, arrShnmstData(3))

                '単位をクリア
                subHitoriTaniSelect(prm_intRow, 28, 0, "", False, False)
                '一人分量はg相当量のまま
                spdList.subSetValue(prm_intRow, 27, spdList.fncGetValue(prm_intRow, 29, True))
                '編集チェックオン
                spdList.subSetValue(prm_intRow, 19, True)
                '処理変更フラグ
                pro_blnEditFlg = True

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' The exec flag is cleared here even if the master lookup or a cell write throws.
            Call spdList.subSetExecFlg(False)
        End Try
    End Sub
#End Region

#Region "チェック状態での背景色変換"
    ''' <summary>チェック状態での背景色変換</summary>
    ''' <remarks></remarks>
    Private Sub subListChkOnOff(ByVal prm_blnOnOff As Boolean)
        Try
            Dim blnConv As Boolean = False

            '更新中フラグON
            spdList.subSetExecFlg(True)

            ' Only rows whose column 14 value is 0 are changed; all other rows keep their tick.
            ' pro_blnEditFlg is set only when at least one tick actually changed, so applying the
            ' current state again leaves the screen unedited.
            For ii As Integer = 0 To spdList.Prp_RowCnt - 1
                '料理検索外のデータ
                If spdList.fncGetValue(ii, 14, True) = 0 Then
                    If spdList.fncGetValue(ii, 19, True) <> prm_blnOnOff Then
                        spdList.subSetValue(ii, 19, prm_blnOnOff)
                        '編集チェック変更で更新フラグON
                        blnConv = True
                    End If
                End If
            Next

            If blnConv Then
                '更新フラグON
                pro_blnEditFlg = True
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            Call spdList.subSetExecFlg(False)
        End Try
    End Sub
#End Region

#Region "変換対象データのupdate/insert"
    ''' <summary>変換対象データのupdate/insert</summary>
    ''' <remarks></remarks>
    Private Sub subHenkanMain()
        'Box作成中制御
        pro_blnExecFlg = True
        ' The Finally resets both pro_blnExecFlg and the wait cursor, so a failed run does not
        ' leave them set.
        Me.Cursor = Cursors.WaitCursor

        Try
            Dim arrSql() As String = Nothing
            ' arrSql starts as Nothing and ryo_seq_no as -1, and both are passed to
            ' subMakeSqlCnvRyoMst for each ticked row. u_time is read once, so every statement in
            ' one run gets the same update time.
            Dim ryo_seq_no As Integer = -1
            Dim ryo_shn_cd_nm As String = ""
            Dim ryo_shn_cd As String = ""
            Dim ryo_shn_knr As String = ""
            Dim u_time As String

            '更新日時
            u_time = pro_clsDb.fncGetUpdTime()

            ' pri_del_chk starts True and is tested after the write; the finish message is shown
            ' only if it is still True at that point.
            pri_del_chk = True 'メッセージ制御フラグ

            '----------------------------
            '商品単位マスタへのupdate/insert
            '----------------------------
            For ii As Integer = 0 To spdList.Prp_RowCnt - 1
                '処理の対象
                If spdList.fncGetCheck(ii, 19) = 1 Then
                    '商品名称
                    ryo_shn_cd_nm = spdList.fncGetText(ii, 26, True)

                    ' With the name-edit option checked, the values in columns 12 and 13 are
                    ' passed on; otherwise both are passed as empty strings.
                    If uscChkRyoNmEdit.Prp_Checked Then
                        ryo_shn_cd = spdList.fncGetText(ii, 12, True)
                        ryo_shn_knr = spdList.fncGetText(ii, 13, True)
                    Else
                        ryo_shn_cd = ""
                        ryo_shn_knr = ""
                    End If

                    subMakeSqlCnvRyoMst(arrSql, ryo_seq_no, ii, ryo_shn_cd, ryo_shn_knr, u_time)
                End If
            Next

            ' If no ticked row added a statement, arrSql is still Nothing and the database is not
            ' called. Otherwise all statements go to fncDbExec in a single call.
            If Not IsNothing(arrSql) Then
                '登録処理実行
                Call pro_clsDb.fncDbExec(arrSql, "", Nothing, 1, 10)
            End If

            '画面パターン設定
            subOvrSetGmnPtnMain(clsEnum.e_gmn_ptn.read_only)
            ' After a run the screen is read-only, both edit flags are cleared, and saved is set
            ' on pro_srtPrmkey.
            pro_blnEditFlg = False
            pro_blnEditFlg_2 = False

            '登録ﾌﾗｸﾞ
            pro_srtPrmkey.saved = True

            If pri_del_chk Then clsShard.fncShowMessage(clsEnum.e_msg_no.i_finish, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            'Box作成中制御
            pro_blnExecFlg = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "一覧 Cell_Click"
    ''' <summary>一覧 Cell_Click</summary>
    ''' <remarks></remarks>
    Private Sub subCellClickTani(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_SpdPos As Point, Optional ByVal prm_hitori_flg As Boolean = True, Optional ByVal prm_leftpos As Integer = 0)

        Dim X As Integer
        Dim Y As Integer
        Dim Rect As Rectangle
        Dim s_tani_name As String
        Dim s_tani_kanzan As String
        Dim s_tani_tanka As String

        ' Columns 8, 9 and 10 of the clicked row supply the unit names, conversion values and
        ' prices that subSetTaniList lays out.
        Try
            '表示する単位の一覧を取得する
            s_tani_name = spdList.fncGetText(prm_intRow, 8, True)
            s_tani_kanzan = spdList.fncGetText(prm_intRow, 9, True)
            s_tani_tanka = spdList.fncGetText(prm_intRow, 10, True)

            '一覧を設定
            Call subSetTaniList(prm_intRow, prm_intCol, s_tani_name, s_tani_kanzan, s_tani_tanka, prm_hitori_flg)

            'Spreadの位置を元に座標を設定
            Rect = spdList.fncGetCellRectangle(prm_intRow, prm_intCol)

            'カーソルのX座標をセット
            If prm_leftpos > 0 Then
                ' A positive prm_leftpos fixes X. Otherwise the list ends 3 px to the right of the
                ' cell's left edge. For example, grid X 10, cell X 300 and list width 231 give X
                ' 82.
                X = prm_leftpos
            Else
                X = prm_SpdPos.X + Rect.X - spdTani.Width + 3
            End If

            'カーソルのY座標をセット
            Y = prm_SpdPos.Y + Rect.Y + 2

            'フォームからはみ出す場合は上に表示
            If Y > 345 Then ' 画面下限
                ' Y is the cell's top plus 2, and a value past 345 lifts the list by 80. For
                ' example, 362 becomes 282.
                Y = Y - 80
            End If

            '単位一覧の表示位置を指定
            spdTani.Location = New Point(X, Y)


            '単位一覧を前面へ表示
            If spdTani.Visible Then
                spdTani.Visible = False
            End If
            spdTani.Visible = True
            spdTani.BringToFront()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub
#End Region

#Region "単位選択一覧を設定する"
    ''' <summary>単位一覧</summary>
    ''' <remarks>単位選択一覧を設定する</remarks>
    Private Sub subSetTaniList(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_s_tani_name As String, ByVal prm_s_tani_kanzan As String, ByVal prm_s_tani_tanka As String, Optional ByVal prm_hitori_flg As Boolean = True)
        Dim intI As Integer = 0
        Dim arrTaniName() As String
        Dim arrTaniKanzanValue() As String
        Dim arrTaniTankaValue() As String
        Dim strTaniName As String = ""
        Dim strTaniKanzanDisp As String = ""
        Dim strTaniTankaDisp As String = ""
        Dim intColumnNumMoji As Integer = 11
        Dim intHanKakuLen As Integer = 0
        Dim intTaniMax As Integer = 4
        Dim intTaniAll As Integer
        Dim intListHeigh As Integer

        Try
            '単位名をタブ区切でバラす
            arrTaniName = prm_s_tani_name.Split(vbTab)
            ' Each string is split on tabs. A list with fewer entries than rows shows blank cells
            ' for the missing ones and does not fail.
            arrTaniKanzanValue = prm_s_tani_kanzan.Split(vbTab)
            arrTaniTankaValue = prm_s_tani_tanka.Split(vbTab)

            '単位+ひとり用
            intTaniAll = If(prm_hitori_flg, 1, 0) + intTaniMax

            '１行目：ひとり用レコード -----------------------------------------

            '一人用単位をセット
            Call spdTani.subSetListDataInit(intTaniAll, -1, 0, 0, 0)

            ' intTaniAll is 5 with the g row and 4 without, and the list is reset to that many
            ' rows. The g row has value 0, conversion 1.000 and no price. The unit rows that
            ' follow get values 1 to 4, which are the codes that fncGetBtoG and fncGetGtoB turn
            ' into list index code − 1.
            If prm_hitori_flg Then

                spdTani.subSetValue(intI, 0, 0)
                spdTani.subSetText(intI, 1, " g ")
                spdTani.subSetText(intI, 2, "1.000".PadLeft(intColumnNumMoji) & "g")
                spdTani.subSetText(intI, 3, "-.--".PadLeft(intColumnNumMoji))

                intI = intI + 1
            End If

            '２行目以降：単位マスタ ------------------------------------------------------
            For ii As Integer = 0 To intTaniMax - 1
                ' Four unit rows are always written, even when fewer names exist. A name whose
                ' fncGetLenB is 2 is shown as it is; any other name gets one half-width space in
                ' front.
                If (arrTaniName.Length > ii) Then
                    intHanKakuLen = pro_clsCom.fncGetLenB(arrTaniName(ii))

                    '半角文字が１バイトの場合は半角スペースを連結する
                    strTaniName = If(intHanKakuLen = 2, "", " ") & arrTaniName(ii)
                Else
                    strTaniName = ""
                End If

                ' Like the names, missing or empty conversion and price entries are shown
                ' blank. 1234.5 shows as "1,234.500".
                strTaniKanzanDisp = fncGetTaniValueDisp(arrTaniKanzanValue, ii, "###,##0.000")
                strTaniTankaDisp = fncGetTaniValueDisp(arrTaniTankaValue, ii, "###,##0.00")

                '単位数量をひとり用単位を含めてセットする ------------------------------
                spdTani.subSetValue(intI, 0, ii + 1)
                spdTani.subSetText(intI, 1, strTaniName)
                spdTani.subSetText(intI, 2, strTaniKanzanDisp.PadLeft(intColumnNumMoji) & "g")
                spdTani.subSetText(intI, 3, strTaniTankaDisp.PadLeft(intColumnNumMoji) & "円")

                intI = intI + 1
            Next

            '高さを設定
            Select Case intTaniAll
                Case 1
                    intListHeigh = 24
                Case 2
                    intListHeigh = 44
                Case 3
                    intListHeigh = 64
                Case 4
                    intListHeigh = 84
                Case 5
                    intListHeigh = 104
            End Select

            ' intTaniAll is 4 or 5 on every path above, so the height is 84 or 104 pixels (20 per
            ' row plus 4). The width stays at 231.
            spdTani.Size = New Size(231, intListHeigh)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            '更新中フラグOFF
            spdTani.subSetExecFlg(False)
        End Try

    End Sub

    ''' <summary>
    ''' The entry at prm_intIdx formatted with prm_strFmt, or "" when the list is shorter or the
    ''' entry is empty.
    ''' </summary>
    Private Function fncGetTaniValueDisp(ByVal prm_arrValue() As String, ByVal prm_intIdx As Integer, ByVal prm_strFmt As String) As String
        ' Decimal.Parse uses the current culture, so an entry that is present but not a number
        ' throws, and the caller's handler wraps the exception.
        If prm_arrValue.Length > prm_intIdx AndAlso prm_arrValue(prm_intIdx).Trim.Length > 0 Then
            Return Decimal.Parse(prm_arrValue(prm_intIdx)).ToString(prm_strFmt)
        End If
        Return ""
    End Function
#End Region

#Region "単位選択一覧のセルクリック"
    '''<summary>単位選択一覧のセルクリック</summary>
    '''<param name="prm_intRow">対象行</param>
    '''<param name="prm_intCol">対象列</param>
    '''<remarks></remarks>
    Private Sub subEvtTaniListCellClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)
        Dim intKakuteiValue As Integer
        Dim kensaka_tani_name As String
        Dim cur_row As Integer
        Dim cur_col As Integer

        Try
            '確定値
            intKakuteiValue = CInt(spdTani.fncGetValue(prm_intRow, 0, True))

            'セルに表示する文字列
            kensaka_tani_name = CStr(IIf(IsNothing(spdTani.fncGetValue(prm_intRow, 1, True)), "", spdTani.fncGetValue(prm_intRow, 1, True)))

            ' A click on the list carries no grid position, so the grid's active cell is taken as
            ' the target. Column 0 of the list row gives the unit code (0 for g) and column 1 the
            ' displayed name, with Nothing used as an empty name. subEvtEditModeOff is told not to
            ' move focus, so focus is set only here: right for g, left otherwise.
            cur_row = spdList.fncGetActiveRowIndex
            cur_col = spdList.fncGetActiveColIndex

            'EditModeOff相当
            Call subEvtEditModeOff(cur_row, cur_col, intKakuteiValue, kensaka_tani_name)

            'テキストボックスのカーソルを移動する
            '一人用単位を選択した場合は右のセルへ移る
            spdList.subSetActiveCell(cur_row, cur_col + If(intKakuteiValue = 0, 1, -1), clsEnum.e_focus_set.fcs_none)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

#Region "グリッド上でのイベント処理"
    ''' <summary>EditModeに入る時のイベント処理</summary>
    ''' <remarks></remarks>
    Private Sub subEvtEditModeStarting(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer)

        Try

            ' While a cell is being edited, B gets a limit of 9.99 and G gets 999.99 through
            ' subSetKeta. subEvtEditModeOff sets both back to 999999999999.99 when editing ends.
            Select Case prm_intCol
                Case 27
                    'B項目
                    spdList.subSetKeta(prm_intRow, prm_intCol, 9.99, 0)

                Case 29
                    'G項目
                    spdList.subSetKeta(prm_intRow, prm_intCol, 999.99, 0)
            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>EditModeを抜ける時のイベント処理</summary>
    ''' <remarks>クリック単位が変わった時(新しいセルに入る時)にも発火するので、
    ''' 他のセル移動時の処理もこの中に追加する</remarks>
    Private Sub subEvtEditModeOff(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object, Optional ByVal prm_tani_name As String = "")
        Dim decTaniKanzang As Decimal
        Dim intTaniCd As Integer
        Dim strTaniName As String

        Try

            ' Without a conversion list in column 9 the row has no units. The edited cell is
            ' cleared and nothing else happens: no recalculation, no tick and no edit flag.
            If spdList.fncGetText(prm_intRow, 9, True).Trim.Length = 0 Then
                spdList.subSetText(prm_intRow, prm_intCol, "")
                Exit Sub
            End If

            ' The column number selects the case. Any other column goes straight to the tick and
            ' the edit flag.
            intTaniCd = prm_intCol
            decTaniKanzang = 0
            strTaniName = ""

            Select Case intTaniCd
                ' A unit choice keeps G and recomputes B from it through subHitoriTaniSelect, then
                ' hides the unit list and gives focus back to the grid.
                Case 28
                    '単位
                    If prm_intCol = 28 Then
                        '一人あたりの量の単位選択
                        Call subHitoriTaniSelect(prm_intRow, prm_intCol, CInt(prm_edit_value), prm_tani_name, False)
                    End If
                    '基本量の値の取得
                    decTaniKanzang = CDec(spdList.fncGetValue(prm_intRow, 27, True))

                    '単位選択リストの非表示
                    spdTani.Visible = False
                    spdList.Focus()

                ' Editing B recomputes G in column 29 as B times the unit's conversion value. CDec
                ' turns Nothing into 0, so a cleared B gives G 0, and B itself is then stored as
                ' 0.
                Case 27
                    'B項目

                    spdList.subSetKeta(prm_intRow, prm_intCol, 999999999999.99, 0)

                    decTaniKanzang = fncGetBtoG(CDec(prm_edit_value), prm_intRow, prm_intCol)

                    'G項目(計算式)設定
                    spdList.subSetValue(prm_intRow, prm_intCol + 2, decTaniKanzang)

                    If IsNothing(prm_edit_value) Then
                        spdList.subSetValue(prm_intRow, prm_intCol, 0)
                    End If

                ' Editing G only stores 0 in place of a cleared value; B is not recomputed from a
                ' new G here.
                Case 29
                    'G項目

                    spdList.subSetKeta(prm_intRow, prm_intCol, 999999999999.99, 0)

                    If IsNothing(prm_edit_value) Then
                        spdList.subSetValue(prm_intRow, prm_intCol, 0)
                    End If
                    decTaniKanzang = CDec(spdList.fncGetValue(prm_intRow, prm_intCol, True))

            End Select

            ' Any edit ticks the row in column 19, so the conversion run includes it; an edit in
            ' column 19 itself is left as entered.
            If prm_intCol <> 19 Then
                spdList.subSetValue(prm_intRow, 19, True)
            End If

            '編集チェックフラグOn
            pro_blnEditFlg = True


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
#End Region

#Region "単位変換計算　B項目からG項目へ"
    ''' <summary>
    ''' Converts B to grams as B times the conversion value of the unit code tagged on column
    ''' prm_intCol + 1. For example, B 2.5 with a conversion of 80.000 gives 200.00. Code 0 is g
    ''' (conversion 1); other codes index the column 9 list from 1.
    ''' </summary>
    Private Function fncGetBtoG(
        ByVal prm_bun As Decimal,
        ByVal prm_intRow As Integer,
        ByVal prm_intCol As Integer
    ) As Decimal

        Dim arrTaniKanzan() As String
        Dim intTaniCd As Integer
        Dim decTani As Decimal

        Dim ret_val As Decimal

        ret_val = 0
        decTani = 0

        '換算値をタブ区切でバラす
        arrTaniKanzan = spdList.fncGetText(prm_intRow, 9, True).Split(vbTab)

        '単位コードの引き出し
        intTaniCd = CInt(spdList.fncGetTag(prm_intRow, prm_intCol + 1))

        '単位コード（0 は g）
        decTani = If(intTaniCd = 0, 1D, Decimal.Parse(arrTaniKanzan(intTaniCd - 1)))

        'G項目
        ret_val = prm_bun * decTani

        '四捨五入
        ret_val = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, ret_val, 2)

        ' The result is the product rounded to 2 decimals by fncHasuShori in mode sisyagonyu;
        ' subEvtEditModeOff writes it to column 29.
        Return ret_val

    End Function
#End Region

#Region "単位変換計算　G項目からB項目へ"
    ''' <summary>
    ''' Inverse of fncGetBtoG: divides G by the conversion value of the unit code tagged on column
    ''' prm_intCol + 1 and rounds to 2 decimals. For example, G 200.00 over 80.000 gives 2.50. It
    ''' returns 0 when G is zero or negative, or when the conversion value is not positive. There is
    ''' no g branch: code n reads entry n − 1, so it is only called for a nonzero code, as
    ''' subHitoriTaniSelect does.
    ''' </summary>
    Private Function fncGetGtoB(
        ByVal prm_g As Decimal,
        ByVal prm_intRow As Integer,
        ByVal prm_intCol As Integer
    ) As Decimal

        Dim ret_val As Decimal
        ret_val = 0
        If prm_g > 0 Then

            Dim arrTaniKanzan() As String
            Dim intTaniCd As Integer
            Dim decTani As Decimal

            '換算値をタブ区切でバラす
            arrTaniKanzan = spdList.fncGetText(prm_intRow, 9, True).Split(vbTab)

            '単位コードの引き出し
            intTaniCd = CInt(spdList.fncGetTag(prm_intRow, prm_intCol + 1))

            '単位コード
            decTani = Decimal.Parse(arrTaniKanzan(intTaniCd - 1))

            ' A zero or negative conversion value leaves the result at 0, so no division by zero
            ' takes place.
            If decTani > 0 Then

                'B項目
                ret_val = prm_g / decTani

                '四捨五入
                ret_val = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, ret_val, 2)

            End If

        End If

        Return ret_val

    End Function
#End Region

End Class
