' Drives the food-reuse screen: it copies food records from a source database into the current
' database in one of three modes chosen on the form. Opening a .calshn file sets the execution
' kind, fills the save-target label and decides whether the allergy reuse option may be offered.
' That decision depends on fncChkAlrKoumokuM and is stored in pri_blnAlrKoumokuM. Executing backs
' up the database file, then subOverExec builds an SQL list with fncGetMakeInsSql and appends unit
' and order updates and correction SQL. The backup is deleted only after every step succeeds.
' Checkbox and option handlers keep the enabled state and the labels consistent with the chosen
' mode.
Option Explicit On

Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Fills in the override hooks of frmBaseDkReclOrg, which supplies the shared connection, progress,
''' file and SQL-generation helpers used below.
''' </summary>
Public Class frmBaseDkReclShn
    Inherits frmBaseDkReclOrg

    ''' <summary>
    ''' Screen name handed to the base class in the constructor after InitializeComponent.
    ''' </summary>
    Dim pri_strGmnNm As String = "食品再利用"
    ''' <summary>
    ''' True when the allergy item masters of the source and destination match; it is reset on each
    ''' file open, forced True for a full reuse, and gates both the allergy checkbox and the allergy
    ''' food SQL in the partial modes.
    ''' </summary>
    Dim pri_blnAlrKoumokuM As Boolean = False

    'アレルギー項目マスタが一致している場合、変更可能に
    'アレルギー食品情報の更新対象に 2013/02/14
    '保存対象指定が「全て」の場合かつ、アレルギー項目マスタが一致している場合に表示 2013/03/05
    Public Sub New()
        'この呼び出しはデザイナーで必要です。
        InitializeComponent()
        '画面名称を保持
        MyBase.pro_strGmnNm = pri_strGmnNm
    End Sub

    '***************************************************************
    '   処理説明：発注単位の追加オプション 変更時 2013/01/18 var2.7.10
    '   　　　　：　単位設定を再利用するする場合に再利用可能と表示
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Private Sub uscUwagaki_evtCheckedChanged(prm_Index As Integer) Handles uscUwagaki.evtCheckedChanged

        ' The unit and order checkboxes are refreshed before the allergy checkbox, so selecting
        ' the nutrition-only mode (index 2) disables all three options.
        subShnOptEnableChange()
        subArlgyEnableChange() 'アレルギーオプション入り活性 型対応 2013/02/14 var2.8.4

    End Sub

    '***************************************************************
    '   処理説明：発注単位の追加オプション 変更時 2013/01/18 var2.7.10
    '   　　　　：　単位設定を再利用するする場合に再利用可能と表示
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Private Sub uscAlrgyChk_evtCheckedChanged(blnChecked As Boolean) Handles uscAlrgyChk.evtCheckedChanged
        ' lblInfo2 stays hidden unless the target is every food, because only the full reuse
        ' deletes and reloads the allergy item master.
        Dim blnVisible As Boolean = False

        '保存対象指定が「全ての食品」の場合表示 2013/03/05 var2.8.5
        If uscSaveObj.Prp_Text = "全ての食品" Then
            ' On a full reuse the label follows the checkbox, so unchecking hides it again.
            blnVisible = blnChecked
        End If

        ' subArlgyEnableChange also calls this handler directly, so the label is resynchronised
        ' whenever the allergy checkbox is force-cleared.
        lblInfo2.Visible = blnVisible

    End Sub

    '***************************************************************
    '   処理説明：発注単位の追加オプション 変更時 2013/01/18 var2.7.10
    '   　　　　：　単位設定を再利用するする場合に再利用可能と表示
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Private Sub uscChkUwagakiShnTani_evtCheckedChanged(blnChecked As Boolean) Handles uscChkUwagakiShnTani.evtCheckedChanged

        Try

            ' Evaluates the unit and order options together whenever either checkbox changes.
            subVisibleHacTaniLbl()

        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            ' Same wrapping pattern as every method here: a ThrowException gets this class and
            ' method appended to its call path and is rethrown, while any other exception is
            ' wrapped in a new ThrowException that records the same location.
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '***************************************************************
    '   処理説明：発注単位の追加オプション 変更時 2013/01/18 var2.7.10
    '   　　　　：　単位設定を再利用するする場合に再利用可能と表示
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Private Sub uscChkUwagakiShnHac_evtCheckedChanged(blnChecked As Boolean) Handles uscChkUwagakiShnHac.evtCheckedChanged

        Try

            subVisibleHacTaniLbl()

        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '***************************************************************
    '   処理説明：オーバーロード用初期化前処理
    '   　　　　：
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Protected Overrides Sub subOvrInitBefore()

        Try

            ' Adds nothing to the base initialisation beyond wrapping its exceptions.
            MyBase.subOvrInitBefore()

        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '***************************************************************
    '   処理説明：ファイルダイアログ 変更後のDB種類の選択 2013/01/18 var2.7.10
    '   　　　　：　OpenFileDialog関数のオーバーロード
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Protected Overrides Function subOverOpenFileDialog(prm_filter As String) As Boolean
        ' The base dialog is always called with the fixed .calshn filter, whatever prm_filter
        ' holds; when the base returns False the UI is left unchanged and the function still
        ' returns True.
        Try
            '食品群、食品コード、食品時の場合、スーパークラスのデータチェック
            If MyBase.subOverOpenFileDialog("食品 (*.calshn)|*.calshn") = True Then

                ' Cleared first so that a failed comment check leaves no stale save target, which
                ' the allergy label logic reads.
                uscSaveObj.Prp_Text = ""
                'SSNAV2コメントチェック処理追加 2013/02/13 var2.8.4
                'コメント内に指定食品コードで読み込もうとしている物が存在するか
                If fncOverDbKindCheckGetComment() = False Then
                    ' A False from the comment check clears the reuse text and is the only path
                    ' that returns False to the caller.
                    ucpRecl.Prp_Text = ""
                    Return False
                End If
                '各指定の場合、使用された指定を表示 2013/02/07 var2.8.3
                Dim intBufWid As Integer = 60
                Dim strBufFormat As String = ""
                ' pro_JikkouKind was set by fncOverDbKindCheck, so only the food-code and
                ' all-foods kinds can reach this block.
                Select Case pro_JikkouKind
                    '食品コード
                    Case clsEnum.e_save_kind.Kind_Kyodo
                        ' Shows the code range from elements 0,1 and 3,4 of the save conditions,
                        ' element 2 is not shown; for example elements 1, 10, x, 2, 20 give
                        ' "食品コード指定（ 1-10 ～ 2-20 ）".
                        uscSaveObj.Prp_Text = "食品コード指定（ " _
                                              & pro_strSaveJokenAry(0) _
                                              & "-" _
                                              & pro_strSaveJokenAry(1) _
                                              & " ～ " _
                                              & pro_strSaveJokenAry(3) _
                                              & "-" _
                                              & pro_strSaveJokenAry(4) _
                                              & " ）"
                        ' A range reuse allows all three write modes, so buttons 1 (add
                        ' unregistered) and 2 (nutrition only) are enabled.
                        uscUwagaki.subBntEnable(1, True)
                        uscUwagaki.subBntEnable(2, True)
                        lblInfo1.Visible = False
                        ' For a range reuse the allergy option is offered only when the two
                        ' allergy item masters are identical.
                        pri_blnAlrKoumokuM = fncChkAlrKoumokuM()
                        '全件
                    Case clsEnum.e_save_kind.Kind_All
                        ' This exact text is compared later in fncGetMakeInsSql and the allergy
                        ' handler, so changing it changes both behaviours.
                        uscSaveObj.Prp_Text = "全ての食品"
                        uscUwagaki.subBntEnable(1, False)
                        uscUwagaki.subBntEnable(2, False)
                        ' A full reuse may only overwrite, so the mode is forced to index 0 and
                        ' the other two buttons are disabled.
                        uscUwagaki.Prp_BtnSelectedIdx = 0
                        lblInfo1.Visible = True
                        ' A full reuse replaces the allergy item master as well, so a mismatch
                        ' does not matter and the option is always allowed.
                        pri_blnAlrKoumokuM = True
                End Select
                'アレルギーの再利用しない
                uscAlrgyChk.Prp_Checked = False
                'アレルギー項目マスタの更新オフション判断 型対応 2013/02/14 var2.8.4
                subArlgyEnableChange()

            End If
            ' Reached both after a successful load and when the base dialog returned False.
            Return True

        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function


    '***************************************************************
    '   処理説明：データ状態をチェックし、ファイル読み込みのチェックを行う
    '   　　　　：
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Protected Overrides Function fncOverDbKindCheck(prm_save_kind As Integer) As Boolean
        ' Any kind other than the two listed leaves this False and exits without changing
        ' pro_JikkouKind.
        fncOverDbKindCheck = False
        Try
            ' The two accepted cases have empty bodies and simply fall through to the assignment
            ' below.
            Select Case prm_save_kind
                '食品コード
                Case clsEnum.e_save_kind.Kind_Kyodo
                    '全て
                Case clsEnum.e_save_kind.Kind_All
                Case Else
                    Exit Function
            End Select
            ' Stored for subOverExec and for the label and button setup in subOverOpenFileDialog.
            pro_JikkouKind = prm_save_kind
            Return True
        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '***************************************************************
    '   処理説明：選択した情報を指定DBに保存する（各画面でオーバーライドする）
    '   　　　　：
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Protected Overrides Sub subOverExec()
        'バックアップファイル
        Dim strFileNameTo As String = fncGetBackFileNm()
        ' Set only as the last step of the Try, so the Finally deletes the backup only when every
        ' SQL batch ran without an exception.
        Dim blnKanryouFlg As Boolean = False


        Try
            ' Controls are disabled and the database file is copied to the backup name
            ' (overwriting) before any SQL runs, so a failure leaves a copy of the pre-reuse file.
            Cursor = Cursors.WaitCursor
            'プログレスバー開始
            subPrgrsBarStart(pro_conProgBarMsg, 0, 0)

            '全てのボタンコントロールを使用不可にする
            subCtrlAllDisabled()

            '再利用前にバックアップを取る
            subFileCopy(pro_DbFileNm, strFileNameTo, True)

            '各MakeInsertSQLリスト削除
            Dim strMakeSqlAry() As String = Nothing
            '2013/02/14 var2.8.4
            strMakeSqlAry = fncGetMakeInsSql(Me.pro_strRcyMotoDbConn)
            ' Last used index of the SQL array; it is passed on so the unit and order update
            ' statements are appended after the generated ones instead of replacing them.
            Dim lngCnt As Integer
            '単位の再利用をしない場合、「単位設定を再利用する」の再利用項目を追加する
            If IsNothing(strMakeSqlAry) = False Then

                ' For example, 12 generated statements give 11 here, and the update SQL continues
                ' from index 12.
                lngCnt = UBound(strMakeSqlAry, 1)
                '単位のUPDATE 発注のUPDATE
                subGetShnMstUpdSql(uscChkUwagakiShnTani.Prp_Checked, uscChkUwagakiShnHac.Prp_Checked, strMakeSqlAry, lngCnt)

            End If
            'MakeInsertSQL実行
            If IsNothing(strMakeSqlAry) = False Then
                ' Statements run against the current database with the progress bar; the extra
                ' arguments 1, 10 and the Normal kind are passed through unchanged.
                uscProgress.subPrgrsBarSetMaxValue(UBound(strMakeSqlAry, 1))
                pro_clsDb.fncDbExec(strMakeSqlAry, pro_strDbConn, uscProgress, 1, 10, clsEnum.e_db_kind.Normal)
            Else
                ' With no statements the bar is still given a maximum of 1 and advanced once, so
                ' it completes.
                uscProgress.subPrgrsBarSetMaxValue(1)
                '進捗バーを１進める
                subPrgrsbarCountUp()
            End If


            '補正SQLをセット
            Dim strH1HosToFood() As String = Nothing
            ' The correction SQL is built into a fresh array: the counter is reset to -1 just
            ' before, so its first statement lands at index 0.
            Dim strHosToFuku() As String = Nothing


            '順番変更　2013/02/04 var2.8.3
            lngCnt = -1

            '単位のUPDATE 発注のUPDATE
            subGetShnMstHoseiSql(uscChkUwagakiShnTani.Prp_Checked, uscChkUwagakiShnHac.Prp_Checked, strHosToFuku, lngCnt)

            '補正SQL実行 2013/02/14 var2.8.4
            If IsNothing(strHosToFuku) = False Then
                ' Correction statements run after the main batch with an empty connection string
                ' and no progress control.
                pro_clsDb.fncDbExec(strHosToFuku, "", Nothing, 1, 10, clsEnum.e_db_kind.Normal)
            End If

            blnKanryouFlg = True

        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' On an exception the backup file stays in place, and the Finally still re-enables the
            ' controls, ends the progress bar and restores the cursor.
            If blnKanryouFlg = True Then
                '保存完了した場合はバックアップファイル削除
                subFileDel(strFileNameTo)
            End If
            '全てのボタンコントロールを使用可能にする
            Call subCtrlAllEnabled()
            subPrgrsBarEnd()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '****************************************************************
    '処理説明：INSERT SQL文字列配列を作成する
    '　　　　：
    '引　数　：prm_strDbconnFrom　食品取得をする　データベースID
    '戻り値　：SQL文字列配列
    '****************************************************************
    Private Function fncGetMakeInsSql(ByVal prm_strDbConnFrom As String) As String()
        ' Stays Nothing when no statement is generated, for example in add mode with no missing
        ' foods; subOverExec then skips execution.
        Dim strReturn As String() = Nothing
        Try
            ' One update timestamp is fetched for the whole run, so every UPDATE in the
            ' nutrition-only mode carries the same 更新日付.
            Dim strUpdTime As String = pro_clsDb.fncGetUpdTime()
            Dim strSql() As String = Nothing
            Dim strSqlWhere As String = ""
            ' Food key filter; numbers are inserted raw and only the branch number is quoted,
            ' after escaping through fncEscSql.
            Dim strSqlWhere1 As String = "WHERE 食品群={0} AND 食品コード={1} AND 食品枝番='{2}'"
            ' Same key shape, but matching on the component-key columns.
            Dim strSqlWhere2 As String = "WHERE 食品成分群={0} AND 食品成分コード={1} AND 食品成分枝番='{2}'"
            Dim strPrmkyWhere As String = ""
            Dim intCnt As Integer = -1
            Dim intShnCnt As Integer = -1
            ' Table name and WHERE clause are filled in per statement; an empty WHERE deletes the
            ' whole table.
            Dim strSqlDelete As String = "DELETE FROM {0} {1} "

            '登録済の食品を上書きする
            If uscUwagaki.Prp_BtnSelectedIdx = 0 Then
                '全件の場合
                If uscSaveObj.Prp_Text = "全ての食品" Then
                    ' Five steps: one count-up after each of the food, work table, compound food
                    ' and component stages, and one after the allergy block whether or not it ran.
                    subPrgrsBarStart(pro_conProgBarMsgBef2, 5, 0)

                    '食品マスタデータ削除 'Ver2.8.4  2013/03/05
                    intCnt = intCnt + 1
                    ReDim Preserve strSql(intCnt)
                    ' Each DELETE is appended to the running list before that table's inserts, so
                    ' the table is emptied before the source rows are copied in.
                    strSql(intCnt) = "DELETE FROM M_食品"
                    ' Appends INSERT statements for every row of the source table (empty filter)
                    ' to the same strSql and intCnt list.
                    fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn, strSql, intCnt, "", False, "")
                    subPrgrsbarCountUp()

                    '食品マスタに必要な項目のみテーブルに入れる
                    subInsShnWkTblKeyInf(prm_strDbConnFrom, "")

                    subPrgrsbarCountUp()

                    '複合食品マスタデータ削除
                    intCnt = intCnt + 1
                    ReDim Preserve strSql(intCnt)
                    strSql(intCnt) = "DELETE FROM M_複合食品"
                    fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_fukugo, strSql, intCnt, "", False, "")
                    subPrgrsbarCountUp()

                    '食品成分マスタデータ削除
                    intCnt = intCnt + 1
                    ReDim Preserve strSql(intCnt)
                    strSql(intCnt) = "DELETE FROM M_食品成分"
                    fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_sei, strSql, intCnt, "", False, "")
                    subPrgrsbarCountUp()
                    ' On a full reuse only the checkbox decides, since pri_blnAlrKoumokuM is
                    ' always True here; both allergy tables are replaced together.
                    If uscAlrgyChk.Prp_Checked = True Then

                        'アレルギー食品マスタデータ削除
                        intCnt = intCnt + 1
                        ReDim Preserve strSql(intCnt)
                        strSql(intCnt) = "DELETE FROM M_アレルギー食品"
                        fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_ary_shn, strSql, intCnt, "", False, "")

                        'アレルギー項目マスタデータ削除
                        intCnt = intCnt + 1
                        ReDim Preserve strSql(intCnt)
                        strSql(intCnt) = "DELETE FROM M_アレルギー項目"
                        fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_ary_km, strSql, intCnt, "", False, "")
                    End If
                    ' Counted once here whether or not the allergy tables were included, keeping
                    ' the step total at five.
                    subPrgrsbarCountUp()
                Else
                    '全件以外の場合
                    subPrgrsBarStart(pro_conProgBarMsgBef2, 5, 0)

                    '食品マスタデータ削除
                    subGetDelSqlAnyTbl(prm_strDbConnFrom, clsEnum.e_tblId.m_shn, strSql, intCnt, "", clsEnum.e_tblId.ver)
                    ' Range reuse: subGetDelSqlAnyTbl adds a delete for the selected records, then
                    ' the inserts follow; the last argument names a related table id passed to
                    ' that helper.
                    fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn, strSql, intCnt, "", False, "")
                    subPrgrsbarCountUp()

                    '食品マスタに必要な項目のみテーブルに入れる
                    subInsShnWkTblKeyInf(prm_strDbConnFrom, "")

                    subPrgrsbarCountUp()

                    '複合食品マスタデータ削除
                    subGetDelSqlAnyTbl(prm_strDbConnFrom, clsEnum.e_tblId.m_shn_fukugo, strSql, intCnt, "", clsEnum.e_tblId.m_shn)
                    fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_fukugo, strSql, intCnt, "", False, "")
                    subPrgrsbarCountUp()

                    '食品成分マスタデータ削除
                    subGetDelSqlAnyTbl(prm_strDbConnFrom, clsEnum.e_tblId.m_shn_sei, strSql, intCnt, "", clsEnum.e_tblId.ver)
                    fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_sei, strSql, intCnt, "", False, "")
                    subPrgrsbarCountUp()
                    ' Only allergy food rows are replaced in range mode; the allergy item master
                    ' is left as is, which is why matching masters are required.
                    If pri_blnAlrKoumokuM = True And uscAlrgyChk.Prp_Checked = True Then

                        'アレルギー食品マスタデータ削除
                        subGetDelSqlAnyTbl(prm_strDbConnFrom, clsEnum.e_tblId.m_ary_shn, strSql, intCnt, "", clsEnum.e_tblId.m_shn)
                        fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_ary_shn, strSql, intCnt, "", False, "")

                    End If
                    subPrgrsbarCountUp()

                End If

                '未登録のみを追加する始め
            ElseIf uscUwagaki.Prp_BtnSelectedIdx = 1 Then
                ' Add-unregistered mode: only foods whose key is missing from the destination are
                ' copied.
                Dim strWhere As String
                Dim strAddSql As String
                Dim strWhereTmp As String
                Dim blnKeyChk As Boolean

                Dim dtShnSrc As DataTable = Nothing
                Dim dtShnDest As DataTable = Nothing

                '2013/03/14　var2.8.5 開始-------------------
                strWhere = "SELECT 食品群,食品コード,食品枝番,食品成分群,食品成分コード,食品成分枝番 FROM {0} {1} " & System.Environment.NewLine

                ' Key columns of every source food; the matching destination list comes from the
                ' empty connection string below.
                dtShnSrc = pro_clsDb.fncGetQueryData(String.Format(strWhere, "M_食品", ""), prm_strDbConnFrom, clsEnum.e_db_kind.Normal)

                Try

                    dtShnDest = pro_clsDb.fncGetQueryData(String.Format(strWhere, "M_食品", ""), "", clsEnum.e_db_kind.Normal)
                    blnKeyChk = False

                    subPrgrsBarStart(pro_conProgBarMsgBef1, dtShnSrc.Rows.Count, 0)

                    ' Each source row is compared with every destination row, so the cost grows as
                    ' source rows times destination rows; a match on 食品群, 食品コード and 食品枝番 marks it
                    ' as already registered.
                    For Each dt_rSrc As DataRow In dtShnSrc.Rows
                        blnKeyChk = False
                        ' The scan does not stop at the first match, and one match is enough to
                        ' skip the row.
                        For i As Integer = 0 To dtShnDest.Rows.Count - 1
                            If dt_rSrc("食品群") = dtShnDest.Rows(i).Item("食品群") _
                                AndAlso dt_rSrc("食品コード") = dtShnDest.Rows(i).Item("食品コード") _
                                AndAlso dt_rSrc("食品枝番") = dtShnDest.Rows(i).Item("食品枝番") Then
                                blnKeyChk = True
                            End If
                        Next
                        ' Missing foods are collected into w_shn, and intShnCnt holds the last
                        ' filled index.
                        If blnKeyChk = False Then
                            intShnCnt = intShnCnt + 1
                            ReDim Preserve w_shn(intShnCnt)
                            w_shn(intShnCnt).shnGun = CInt(dt_rSrc("食品群"))
                            w_shn(intShnCnt).shnCode = CInt(dt_rSrc("食品コード"))
                            w_shn(intShnCnt).shnEda = CStr(dt_rSrc("食品枝番"))
                            w_shn(intShnCnt).sbnGun = CInt(dt_rSrc("食品成分群"))
                            w_shn(intShnCnt).sbnCode = CInt(dt_rSrc("食品成分コード"))
                            w_shn(intShnCnt).sbnEda = CStr(dt_rSrc("食品成分枝番"))
                        End If
                        '再利用は　食品以下なので　テーブル削除は無し
                        subPrgrsbarCountUp()
                    Next
                    '2013/03/14　var2.8.5　ここまで----------------------

                    Dim intWarisuu As Integer = 100
                    ' Progress steps are one per 100 foods; integer division gives 249 \ 100 = 2
                    ' for 250 foods, and with none, -1 \ 100 = 0, so the max is clamped to 1.
                    Dim intShrVal As Integer = intShnCnt \ intWarisuu
                    Dim strWhereFukugou As String = ""
                    Dim strWhereShnSei As String = ""
                    subPrgrsBarEnd()
                    subPrgrsBarStart(pro_conProgBarMsgBef2, If(intShrVal < 1, 1, intShrVal), 0)

                    ' Turns the last index into a count, so the loop runs 1 to N over w_shn(0) to
                    ' w_shn(N-1), and not at all when N is 0.
                    intShnCnt = intShnCnt + 1
                    For intConCnt As Integer = 1 To intShnCnt
                        strWhereFukugou = String.Format(strSqlWhere1,
                                                        w_shn(intConCnt - 1).shnGun,
                                                        w_shn(intConCnt - 1).shnCode,
                                                        fncEscSql(w_shn(intConCnt - 1).shnEda))
                        strWhereShnSei = String.Format(strSqlWhere2,
                                                        w_shn(intConCnt - 1).sbnGun,
                                                        w_shn(intConCnt - 1).sbnCode,
                                                        fncEscSql(w_shn(intConCnt - 1).sbnEda))

                        ' Copies the M_食品 row and its work-table key data for this food only,
                        ' using the food-key filter.
                        fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn, strSql, intCnt, strWhereFukugou, False, "")
                        subInsShnWkTblKeyInf(prm_strDbConnFrom, strWhereFukugou)

                        intCnt = intCnt + 1
                        '食品成分マスタデータ削除
                        ReDim Preserve strSql(intCnt)
                        ' Existing component rows for the food's component key are deleted before
                        ' being reinserted from the source, so the component is replaced rather
                        ' than duplicated.
                        strSql(intCnt) = String.Format(strSqlDelete, "M_食品成分", strWhereShnSei)
                        fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_sei, strSql, intCnt, strWhereShnSei, False, "")
                        ' Compound food rows are filtered by the food key, not the component key.
                        fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_fukugo, strSql, intCnt, strWhereFukugou, False, "")

                        ' Allergy food rows are copied only when the allergy masters matched and
                        ' the user checked the option.
                        If pri_blnAlrKoumokuM = True And uscAlrgyChk.Prp_Checked = True Then
                            'アレルギー食品マスタデータ追加
                            fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_ary_shn, strSql, intCnt, strWhereFukugou, False, "")
                        End If
                        ' Advances the bar every 100th food, so 250 foods give 2 count-ups,
                        ' matching the maximum set above.
                        If (intConCnt Mod intWarisuu = 0) Then
                            subPrgrsbarCountUp()
                        End If
                    Next

                Finally
                    ' Only the source table is disposed here.
                    If IsNothing(dtShnSrc) = False Then
                        dtShnSrc.Dispose()
                    End If
                End Try

                '栄養価のみを上書きする
            Else
                Dim strWhere As String
                Dim strUpdSql As String
                Dim strWhereTmp As String
                Dim blnKeyChk As Boolean

                '2013/03/14　var2.8.5 開始------------------
                strWhere = "SELECT 食品群,食品コード,食品枝番,食品成分群,食品成分コード,食品成分枝番 FROM {0} {1} " & System.Environment.NewLine
                ' Nutrition-only mode: for foods present in both databases, only the component key
                ' columns of M_食品 are rewritten from the source, plus the update user and date.
                strUpdSql = "UPDATE M_食品 "
                strUpdSql = "UPDATE M_食品 "

                ' Placeholders 0 to 2 take the source component key, 3 the escaped user name, 4
                ' the update time, and 5 the full WHERE clause on the food key.
                strUpdSql += "SET 食品成分群={0}, 食品成分コード={1}, 食品成分枝番='{2}'"
                strUpdSql += "  , 更新ユーザー名='{3}', 更新日付='{4}' "
                strUpdSql += "{5}"
                Dim dtShnSrc As DataTable = Nothing
                ' Source key columns are loaded first; the progress maximum is the source row
                ' count, and each row advances it once.
                dtShnSrc = pro_clsDb.fncGetQueryData(String.Format(strWhere, "M_食品", ""), prm_strDbConnFrom, clsEnum.e_db_kind.Normal)
                Dim dtShnDest As DataTable = Nothing
                Try
                    subPrgrsBarStart(pro_conProgBarMsgBef1, dtShnSrc.Rows.Count, 0)
                    dtShnDest = pro_clsDb.fncGetQueryData(String.Format(strWhere, "M_食品", ""), "", clsEnum.e_db_kind.Normal)
                    blnKeyChk = False
                    strWhereTmp = ""

                    ' Same full scan as the add mode, but here only foods that already exist in
                    ' the destination are processed.
                    For Each dt_rSrc As DataRow In dtShnSrc.Rows
                        blnKeyChk = False
                        For i As Integer = 0 To dtShnDest.Rows.Count - 1
                            If dt_rSrc("食品群") = dtShnDest.Rows(i).Item("食品群") _
                                AndAlso dt_rSrc("食品コード") = dtShnDest.Rows(i).Item("食品コード") _
                                AndAlso dt_rSrc("食品枝番") = dtShnDest.Rows(i).Item("食品枝番") Then
                                blnKeyChk = True
                            End If
                        Next
                        If blnKeyChk = True Then
                            strWhereTmp = String.Format(strSqlWhere1, dt_rSrc("食品群"), dt_rSrc("食品コード"), fncEscSql(dt_rSrc("食品枝番")))

                            intCnt = intCnt + 1
                            ReDim Preserve strSql(intCnt)
                            ' Appends the UPDATE that points the destination food at the source's
                            ' component key.
                            strSql(intCnt) = String.Format(strUpdSql,
                                                            dt_rSrc("食品成分群"),
                                                            dt_rSrc("食品成分コード"),
                                                            fncEscSql(dt_rSrc("食品成分枝番")),
                                                        fncEscSql(pro_srtPrmkey.user_nm),
                                                        strUpdTime,
                                                        strWhereTmp
                                                        )

                            '食品成分ワークに食品と食品成分が別の物が入っている場合削除する
                            strSqlWhere = String.Format(strSqlWhere2, dt_rSrc("食品群"), dt_rSrc("食品コード"), fncEscSql(dt_rSrc("食品枝番")))


                            '食品成分マスタデータ削除
                            intCnt = intCnt + 1
                            ReDim Preserve strSql(intCnt)
                            ' Deletes destination component rows whose component key equals this
                            ' food's own key, whatever component key the source food uses.
                            strSql(intCnt) = String.Format(strSqlDelete, "M_食品成分", strSqlWhere)

                            ' Only foods that are their own component (all three key parts equal)
                            ' are queued for re-inserting their component rows; only the food-key
                            ' fields of w_shn are filled here.
                            If dt_rSrc("食品群") = dt_rSrc("食品成分群") _
                            AndAlso dt_rSrc("食品コード") = dt_rSrc("食品成分コード") _
                            AndAlso dt_rSrc("食品枝番") = dt_rSrc("食品成分枝番") Then


                                intShnCnt = intShnCnt + 1
                                ReDim Preserve w_shn(intShnCnt)
                                w_shn(intShnCnt).shnGun = CInt(dt_rSrc("食品群"))
                                w_shn(intShnCnt).shnCode = CInt(dt_rSrc("食品コード"))
                                w_shn(intShnCnt).shnEda = CStr(dt_rSrc("食品枝番"))
                            End If

                        End If

                        subPrgrsbarCountUp()
                    Next

                    '2013/03/14　var2.8.5　ここまで-------------------------------------
                    Dim intWarisuu As Integer = 100
                    ' Same divide-by-100 progress maximum as the add mode, clamped to at least 1.
                    Dim intShrVal As Integer = intShnCnt \ intWarisuu
                    subPrgrsBarEnd()

                    subPrgrsBarStart(pro_conProgBarMsgBef2, If(intShrVal < 1, 1, intShrVal), 0)


                    ' One OR term per queued food, matched on the component-key columns using the
                    ' food's own key values.
                    Dim strWhere1 As String = "(食品成分群={0} AND 食品成分コード={1} AND 食品成分枝番='{2}')"
                    Dim strWhereSub As New Text.StringBuilder
                    strWhereSub.Length = 0
                    strWhereSub.Clear()

                    intShnCnt = intShnCnt + 1
                    For i As Integer = 1 To intShnCnt
                        ' A batch is flushed before appending item i-1, so for 250 foods the
                        ' flushes carry 99, then 100, and the final flush after the loop carries
                        ' the remaining 50.
                        If i Mod intWarisuu = 0 Then
                            strSqlWhere = strWhereSub.ToString
                            fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_sei, strSql, intCnt, strSqlWhere, False, "")
                            strWhereSub.Length = 0
                            strWhereSub.Clear()
                            subPrgrsbarCountUp()
                        End If
                        With w_shn(i - 1)
                            ' The first term in a batch opens with WHERE and later ones are joined
                            ' with OR, so every flushed string is a complete WHERE clause.
                            If strWhereSub.Length = 0 Then
                                strWhereSub.Append("WHERE ")
                            Else
                                strWhereSub.Append(" OR ")
                            End If
                            strWhereSub.Append(String.Format(strWhere1, .shnGun, .shnCode, fncEscSql(.shnEda)))
                        End With
                    Next
                    ' The remainder is flushed only when non-empty, so no query is built when no
                    ' food was queued.
                    strSqlWhere = strWhereSub.ToString
                    If strSqlWhere.Length > 0 Then
                        fncGetInsSqlAnyTbl(prm_strDbConnFrom, Me.pro_strDbConn, clsEnum.e_tblId.m_shn_sei, strSql, intCnt, strSqlWhere, False, "")
                        subPrgrsbarCountUp()
                    End If
                Finally
                    If IsNothing(dtShnSrc) = False Then
                        dtShnSrc.Dispose()
                    End If
                End Try


            End If
            ' Ends this stage's bar and restarts it with the main message, so subOverExec can set
            ' the maximum for execution.
            subPrgrsBarEnd()
            subPrgrsBarStart(pro_conProgBarMsg, 0, 0)
            ' Returns the running list built by every branch; it stays Nothing when no branch
            ' appended a statement.
            strReturn = strSql

        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
        Return strReturn
    End Function

    '***************************************************************
    '   処理説明：SQL文字列リテラル用に単一引用符をエスケープする
    '   　　　　：戻り値　エスケープ後の文字列
    '***************************************************************
    Private Function fncEscSql(ByVal prm_objVal As Object) As String
        ' Doubles each single quote so the value can sit inside a '...' SQL literal; for a null
        ' reference Convert.ToString gives an empty string.
        Return Convert.ToString(prm_objVal).Replace("'", "''")
    End Function


    ''' <summary>
    ''' Enables the allergy option only outside the nutrition-only mode and when the masters
    ''' matched; otherwise it is unchecked before being disabled, so fncGetMakeInsSql never sees a
    ''' checked but disabled box.
    ''' </summary>
    Private Sub subArlgyEnableChange()
        Try
            '栄養価のみを上書きする場合以外はチェックボタン可能 型変更 2013/02/14 var2.8.4
            If uscUwagaki.Prp_BtnSelectedIdx <> 2 And pri_blnAlrKoumokuM = True Then
                uscAlrgyChk.Enabled = True
            Else
                '不能 アレルギーの再利用しないチェック外す
                uscAlrgyChk.Prp_Checked = False
                uscAlrgyChk.Enabled = False
            End If
            ' Calls the handler directly so lblInfo2 follows the state set above.
            uscAlrgyChk_evtCheckedChanged(uscAlrgyChk.Prp_Checked)
        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub


    '***************************************************************
    '   処理説明：発注単位の追加オプション 変更時 2013/01/18 var2.7.10
    '   　　　　：　単位設定を再利用するする場合に再利用可能と表示
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Private Sub subShnOptEnableChange()

        Try

            Dim blnEnable As Boolean
            ' In the nutrition-only mode (index 2) the unit and order options are disabled; the
            ' other modes enable them.
            If uscUwagaki.Prp_BtnSelectedIdx = 2 Then
                blnEnable = False

            Else
                blnEnable = True
            End If

            uscChkUwagakiShnTani.Enabled = blnEnable
            uscChkUwagakiShnHac.Enabled = blnEnable


        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '***************************************************************
    '   処理説明：発注単位の追加オプション 変更時 2013/01/18 var2.7.10
    '   　　　　：　単位設定を再利用するする場合に再利用可能と表示
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Private Sub subVisibleHacTaniLbl()

        Try

            ' True only when both the unit and order options are checked.
            Dim blnVal As Boolean = False

            If uscChkUwagakiShnTani.Prp_Checked = True And uscChkUwagakiShnHac.Prp_Checked = True Then
                blnVal = True
            End If

        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
    '***************************************************************
    '   【追加】
    '   処理説明：アレルギー項目マスタが全て一致しているかチェック返す
    '   　　　　：単品アレルギー項目マスタが一致している場合のみチェックボックス変更可能 2013/02/14 var2.8.4
    '   　　　　：SQL文字列
    '   　　　　：戻り値　TRUE:問題無し  False:問題あり
    '***************************************************************
    Private Function fncChkAlrKoumokuM() As Boolean
        Try
            ' Starts as True, so two empty allergy item masters count as a match.
            Dim blnRet As Boolean = True
            Dim strKey As String = ""
            strKey = " アレルギー項目コード = {0}" & System.Environment.NewLine

            ' The source master is read from the reuse-source connection and the destination
            ' master from the current connection.
            Dim dtAryKmSrc As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_arlkmk, "", "", "", "", Me.pro_strRcyMotoDbConn, clsEnum.e_db_kind.Normal)
            Try
                Dim dtAryKmDes As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_arlkmk, "", "", "", "", Me.pro_strDbConn, clsEnum.e_db_kind.Normal)
                Try

                    ' Differing row counts end the check, and the destination table is disposed
                    ' before the content comparison.
                    If dtAryKmSrc.Rows.Count <> dtAryKmDes.Rows.Count Then
                        blnRet = False
                    End If
                Finally
                    If IsNothing(dtAryKmDes) = False Then
                        dtAryKmDes.Dispose()
                    End If
                End Try
                '件数が一致している場合　内容が一致しているかチェック
                If blnRet = True Then
                    ' Each source item is looked up in the destination by code; for example,
                    ' source codes 1 and 2 against destination codes 1 and 3 pass the count check
                    ' but fail when code 2 returns no row.
                    If dtAryKmSrc.Rows.Count > 0 Then
                        For i As Integer = 0 To dtAryKmSrc.Rows.Count - 1
                            Dim dtr As DataRow = dtAryKmSrc.Rows(i)
                            ' The code is parsed as an integer before formatting, so a non-numeric
                            ' code throws and is wrapped by the catch below.
                            Dim strSql As String = String.Format(strKey, Integer.Parse(CStr(dtr("アレルギー項目コード"))))
                            Dim dtAry As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_arlkmk, "", strSql, "", "", Me.pro_strDbConn, clsEnum.e_db_kind.Normal)
                            Try
                                ' A missing code or a different name stops the loop at the first
                                ' mismatch.
                                If dtAry.Rows.Count = 0 Then
                                    blnRet = False
                                    Exit For
                                End If
                                ' Only the item name is compared, as text; other columns are not
                                ' checked.
                                If dtr("アレルギー項目名").ToString <> dtAry.Rows(0).Item("アレルギー項目名").ToString Then
                                    blnRet = False
                                    Exit For
                                End If

                            Finally
                                If IsNothing(dtAry) = False Then
                                    dtAry.Dispose()
                                End If
                            End Try

                        Next

                    End If

                End If

            Finally
                If IsNothing(dtAryKmSrc) = False Then
                    dtAryKmSrc.Dispose()
                End If
            End Try

            ' Every temporary table has been disposed by the nested Finally blocks before the
            ' result is returned.
            Return blnRet

        Catch ex As clsShard.ThrowException
            'キャッチした例外をスロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try
    End Function
End Class
